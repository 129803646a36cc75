<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioEditor
    Inherits ZMaestroApp.EditorBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuSelection = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TrimToSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SilenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RefreshSpectrumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectAllToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelection.SuspendLayout()
        Me.mnuPart.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuSelection
        '
        Me.mnuSelection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.ToolStripSeparator2, Me.DeleteToolStripMenuItem, Me.TrimToSelectionToolStripMenuItem, Me.SilenceToolStripMenuItem, Me.ToolStripSeparator1, Me.SelectAllToolStripMenuItem})
        Me.mnuSelection.Name = "mnuSelection"
        Me.mnuSelection.Size = New System.Drawing.Size(165, 148)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.cut_16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.copy_16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(161, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.DeleteToolStripMenuItem.Text = "&Delete"
        '
        'TrimToSelectionToolStripMenuItem
        '
        Me.TrimToSelectionToolStripMenuItem.Image = My.Resources.Resources.trash_16
        Me.TrimToSelectionToolStripMenuItem.Name = "TrimToSelectionToolStripMenuItem"
        Me.TrimToSelectionToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.TrimToSelectionToolStripMenuItem.Text = "T&rim to Selection"
        '
        'SilenceToolStripMenuItem
        '
        Me.SilenceToolStripMenuItem.Name = "SilenceToolStripMenuItem"
        Me.SilenceToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SilenceToolStripMenuItem.Text = "&Silence"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(161, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'mnuPart
        '
        Me.mnuPart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshSpectrumToolStripMenuItem, Me.ToolStripSeparator3, Me.PasteToolStripMenuItem, Me.SelectAllToolStripMenuItem1})
        Me.mnuPart.Name = "mnuPart"
        Me.mnuPart.Size = New System.Drawing.Size(172, 120)
        '
        'RefreshSpectrumToolStripMenuItem
        '
        Me.RefreshSpectrumToolStripMenuItem.Name = "RefreshSpectrumToolStripMenuItem"
        Me.RefreshSpectrumToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.RefreshSpectrumToolStripMenuItem.Text = "&Refresh Spectrum"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(168, 6)
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.paste_16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste"
        '
        'SelectAllToolStripMenuItem1
        '
        Me.SelectAllToolStripMenuItem1.Name = "SelectAllToolStripMenuItem1"
        Me.SelectAllToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.SelectAllToolStripMenuItem1.Text = "Select &All"
        '
        'AudioEditor
        '
        Me.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mnuSelection.ResumeLayout(False)
        Me.mnuPart.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuSelection As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TrimToSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SilenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshSpectrumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents spectrumWorker As New System.ComponentModel.BackgroundWorker With {.WorkerSupportsCancellation = True}
    Private WithEvents logZoomWorker As New System.ComponentModel.BackgroundWorker With {.WorkerSupportsCancellation = True}
    Private WithEvents waveformWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents tips As New System.Windows.Forms.ToolTip
End Class
