<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartLibraryExportForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    'Form overrides dispose to clean up the component list.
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
        Me.lblName = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblAuthor = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.lblKey = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbKey = New System.Windows.Forms.ComboBox()
        Me.lblInstrument = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbInstrument = New System.Windows.Forms.ComboBox()
        Me.lblCategories = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lstCategories = New System.Windows.Forms.CheckedListBox()
        Me.lblComments = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(80, 18)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(98, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(250, 20)
        Me.txtName.TabIndex = 1
        '
        'lblAuthor
        '
        Me.lblAuthor.Location = New System.Drawing.Point(12, 41)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(80, 18)
        Me.lblAuthor.TabIndex = 2
        Me.lblAuthor.Text = "Author:"
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(98, 38)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(250, 20)
        Me.txtAuthor.TabIndex = 3
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(12, 67)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(80, 18)
        Me.lblKey.TabIndex = 4
        Me.lblKey.Text = "Key:"
        '
        'cmbKey
        '
        Me.cmbKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKey.Location = New System.Drawing.Point(98, 64)
        Me.cmbKey.Name = "cmbKey"
        Me.cmbKey.Size = New System.Drawing.Size(70, 21)
        Me.cmbKey.TabIndex = 5
        '
        'lblInstrument
        '
        Me.lblInstrument.Location = New System.Drawing.Point(12, 94)
        Me.lblInstrument.Name = "lblInstrument"
        Me.lblInstrument.Size = New System.Drawing.Size(80, 18)
        Me.lblInstrument.TabIndex = 6
        Me.lblInstrument.Text = "Instrument:"
        '
        'cmbInstrument
        '
        Me.cmbInstrument.DisplayMember = "Name"
        Me.cmbInstrument.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInstrument.Location = New System.Drawing.Point(98, 91)
        Me.cmbInstrument.Name = "cmbInstrument"
        Me.cmbInstrument.Size = New System.Drawing.Size(250, 21)
        Me.cmbInstrument.TabIndex = 7
        '
        'lblCategories
        '
        Me.lblCategories.Location = New System.Drawing.Point(12, 121)
        Me.lblCategories.Name = "lblCategories"
        Me.lblCategories.Size = New System.Drawing.Size(80, 18)
        Me.lblCategories.TabIndex = 8
        Me.lblCategories.Text = "Categories:"
        '
        'lstCategories
        '
        Me.lstCategories.CheckOnClick = True
        Me.lstCategories.Location = New System.Drawing.Point(98, 118)
        Me.lstCategories.MultiColumn = True
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.Size = New System.Drawing.Size(250, 68)
        Me.lstCategories.TabIndex = 9
        '
        'lblComments
        '
        Me.lblComments.Location = New System.Drawing.Point(12, 195)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(80, 18)
        Me.lblComments.TabIndex = 10
        Me.lblComments.Text = "Comments:"
        '
        'txtComments
        '
        Me.txtComments.AcceptsReturn = True
        Me.txtComments.Location = New System.Drawing.Point(98, 192)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(250, 60)
        Me.txtComments.TabIndex = 11
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(192, 264)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "Export"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(273, 264)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'PartLibraryExportForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(360, 299)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.lblComments)
        Me.Controls.Add(Me.lstCategories)
        Me.Controls.Add(Me.lblCategories)
        Me.Controls.Add(Me.cmbInstrument)
        Me.Controls.Add(Me.lblInstrument)
        Me.Controls.Add(Me.cmbKey)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.lblAuthor)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PartLibraryExportForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export to Part Library"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthor As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents lblKey As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbKey As System.Windows.Forms.ComboBox
    Friend WithEvents lblInstrument As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbInstrument As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategories As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lstCategories As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblComments As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
