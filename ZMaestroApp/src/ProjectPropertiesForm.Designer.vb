<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectPropertiesForm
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
        Me.lblNameCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblAuthorCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.lblTempoCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numTempo = New System.Windows.Forms.NumericUpDown()
        Me.lblKeyCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbKey = New System.Windows.Forms.ComboBox()
        Me.lblCommentsCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.lblFileCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblFile = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        CType(Me.numTempo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNameCaption
        '
        Me.lblNameCaption.Location = New System.Drawing.Point(12, 15)
        Me.lblNameCaption.Name = "lblNameCaption"
        Me.lblNameCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblNameCaption.TabIndex = 0
        Me.lblNameCaption.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(98, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(270, 20)
        Me.txtName.TabIndex = 1
        '
        'lblAuthorCaption
        '
        Me.lblAuthorCaption.Location = New System.Drawing.Point(12, 41)
        Me.lblAuthorCaption.Name = "lblAuthorCaption"
        Me.lblAuthorCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblAuthorCaption.TabIndex = 2
        Me.lblAuthorCaption.Text = "Author:"
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(98, 38)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(270, 20)
        Me.txtAuthor.TabIndex = 3
        '
        'lblTempoCaption
        '
        Me.lblTempoCaption.Location = New System.Drawing.Point(12, 67)
        Me.lblTempoCaption.Name = "lblTempoCaption"
        Me.lblTempoCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblTempoCaption.TabIndex = 4
        Me.lblTempoCaption.Text = "Tempo (BPM):"
        '
        'numTempo
        '
        Me.numTempo.Location = New System.Drawing.Point(98, 64)
        Me.numTempo.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.numTempo.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numTempo.Name = "numTempo"
        Me.numTempo.Size = New System.Drawing.Size(70, 20)
        Me.numTempo.TabIndex = 5
        Me.numTempo.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'lblKeyCaption
        '
        Me.lblKeyCaption.Location = New System.Drawing.Point(190, 67)
        Me.lblKeyCaption.Name = "lblKeyCaption"
        Me.lblKeyCaption.Size = New System.Drawing.Size(40, 18)
        Me.lblKeyCaption.TabIndex = 6
        Me.lblKeyCaption.Text = "Key:"
        '
        'cmbKey
        '
        Me.cmbKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKey.Location = New System.Drawing.Point(236, 64)
        Me.cmbKey.Name = "cmbKey"
        Me.cmbKey.Size = New System.Drawing.Size(70, 21)
        Me.cmbKey.TabIndex = 7
        '
        'lblCommentsCaption
        '
        Me.lblCommentsCaption.Location = New System.Drawing.Point(12, 93)
        Me.lblCommentsCaption.Name = "lblCommentsCaption"
        Me.lblCommentsCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblCommentsCaption.TabIndex = 8
        Me.lblCommentsCaption.Text = "Comments:"
        '
        'txtComments
        '
        Me.txtComments.AcceptsReturn = True
        Me.txtComments.Location = New System.Drawing.Point(98, 90)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(270, 80)
        Me.txtComments.TabIndex = 9
        '
        'lblFileCaption
        '
        Me.lblFileCaption.Location = New System.Drawing.Point(12, 180)
        Me.lblFileCaption.Name = "lblFileCaption"
        Me.lblFileCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblFileCaption.TabIndex = 10
        Me.lblFileCaption.Text = "File:"
        '
        'lblFile
        '
        Me.lblFile.AutoEllipsis = True
        Me.lblFile.Location = New System.Drawing.Point(98, 180)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(270, 18)
        Me.lblFile.TabIndex = 11
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(212, 208)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(293, 208)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'ProjectPropertiesForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(380, 243)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblFileCaption)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.lblCommentsCaption)
        Me.Controls.Add(Me.cmbKey)
        Me.Controls.Add(Me.lblKeyCaption)
        Me.Controls.Add(Me.numTempo)
        Me.Controls.Add(Me.lblTempoCaption)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.lblAuthorCaption)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblNameCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProjectPropertiesForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Project Properties"
        CType(Me.numTempo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNameCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthorCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents lblTempoCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numTempo As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblKeyCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbKey As System.Windows.Forms.ComboBox
    Friend WithEvents lblCommentsCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblFileCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblFile As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
