<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartBrowser
    Inherits System.Windows.Forms.UserControl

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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lstCategories = New System.Windows.Forms.ListBox()
        Me.lstParts = New GalneRia.GraphiteStyle.GraphiteListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colType = New System.Windows.Forms.ColumnHeader()
        Me.colLength = New System.Windows.Forms.ColumnHeader()
        Me.colAuthor = New System.Windows.Forms.ColumnHeader()
        Me.colPackage = New System.Windows.Forms.ColumnHeader()
        Me.colComments = New System.Windows.Forms.ColumnHeader()
        Me.tlsBrowser = New System.Windows.Forms.ToolStrip()
        Me.PreviewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HintToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tlsBrowser.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstCategories)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstParts)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 125)
        Me.SplitContainer1.SplitterDistance = 150
        Me.SplitContainer1.TabIndex = 1
        '
        'lstCategories
        '
        Me.lstCategories.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCategories.IntegralHeight = False
        Me.lstCategories.Location = New System.Drawing.Point(0, 0)
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(150, 125)
        Me.lstCategories.TabIndex = 0
        '
        'lstParts
        '
        Me.lstParts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colType, Me.colLength, Me.colAuthor, Me.colPackage, Me.colComments})
        Me.lstParts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstParts.HideSelection = False
        Me.lstParts.Location = New System.Drawing.Point(0, 0)
        Me.lstParts.MultiSelect = False
        Me.lstParts.Name = "lstParts"
        Me.lstParts.Size = New System.Drawing.Size(618, 125)
        Me.lstParts.TabIndex = 0
        Me.lstParts.UseCompatibleStateImageBehavior = False
        Me.lstParts.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 160
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 80
        '
        'colLength
        '
        Me.colLength.Text = "Measures"
        Me.colLength.Width = 70
        '
        'colAuthor
        '
        Me.colAuthor.Text = "Author"
        Me.colAuthor.Width = 100
        '
        'colPackage
        '
        Me.colPackage.Text = "Package"
        Me.colPackage.Width = 100
        '
        'colComments
        '
        Me.colComments.Text = "Comments"
        Me.colComments.Width = 200
        '
        'tlsBrowser
        '
        Me.tlsBrowser.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlsBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreviewToolStripButton, Me.HintToolStripLabel})
        Me.tlsBrowser.Location = New System.Drawing.Point(0, 0)
        Me.tlsBrowser.Name = "tlsBrowser"
        Me.tlsBrowser.Size = New System.Drawing.Size(772, 25)
        Me.tlsBrowser.TabIndex = 0
        '
        'PreviewToolStripButton
        '
        Me.PreviewToolStripButton.CheckOnClick = True
        Me.PreviewToolStripButton.Enabled = False
        Me.PreviewToolStripButton.Name = "PreviewToolStripButton"
        Me.PreviewToolStripButton.Size = New System.Drawing.Size(52, 22)
        Me.PreviewToolStripButton.Text = "&Preview"
        '
        'HintToolStripLabel
        '
        Me.HintToolStripLabel.Name = "HintToolStripLabel"
        Me.HintToolStripLabel.Size = New System.Drawing.Size(300, 22)
        Me.HintToolStripLabel.Text = "Drag a part onto a track, or below the tracks for a new track."
        '
        'PartBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.tlsBrowser)
        Me.Name = "PartBrowser"
        Me.Size = New System.Drawing.Size(772, 150)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.tlsBrowser.ResumeLayout(False)
        Me.tlsBrowser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstCategories As System.Windows.Forms.ListBox
    Friend WithEvents lstParts As GalneRia.GraphiteStyle.GraphiteListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAuthor As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPackage As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComments As System.Windows.Forms.ColumnHeader
    Friend WithEvents tlsBrowser As System.Windows.Forms.ToolStrip
    Friend WithEvents PreviewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HintToolStripLabel As System.Windows.Forms.ToolStripLabel

End Class
