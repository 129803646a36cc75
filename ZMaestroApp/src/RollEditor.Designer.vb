<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RollEditor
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
        Me.components = New System.ComponentModel.Container()
        Me.NoteMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NotePropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoteMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'NoteMenu
        '
        Me.NoteMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator1, Me.NotePropertiesToolStripMenuItem})
        Me.NoteMenu.Name = "NoteMenu"
        Me.NoteMenu.Size = New System.Drawing.Size(165, 76)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.DeleteToolStripMenuItem.Text = "&Delete"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(161, 6)
        '
        'NotePropertiesToolStripMenuItem
        '
        Me.NotePropertiesToolStripMenuItem.Image = My.Resources.Resources.applications_16
        Me.NotePropertiesToolStripMenuItem.Name = "NotePropertiesToolStripMenuItem"
        Me.NotePropertiesToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.NotePropertiesToolStripMenuItem.Text = "Note &Properties..."
        '
        'RollEditor
        '
        Me.Name = "RollEditor"
        Me.Size = New System.Drawing.Size(772, 150)
        Me.NoteMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NoteMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NotePropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
