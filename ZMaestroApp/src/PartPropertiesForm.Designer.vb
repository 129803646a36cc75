<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartPropertiesForm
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
        Me.lblTypeCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblType = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblStartCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblStart = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblLengthCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblLength = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblRepeatsCaption = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblRepeats = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.chkOneShot = New System.Windows.Forms.CheckBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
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
        Me.txtName.Size = New System.Drawing.Size(200, 20)
        Me.txtName.TabIndex = 1
        '
        'lblTypeCaption
        '
        Me.lblTypeCaption.Location = New System.Drawing.Point(12, 41)
        Me.lblTypeCaption.Name = "lblTypeCaption"
        Me.lblTypeCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblTypeCaption.TabIndex = 2
        Me.lblTypeCaption.Text = "Type:"
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(98, 41)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(200, 18)
        Me.lblType.TabIndex = 3
        '
        'lblStartCaption
        '
        Me.lblStartCaption.Location = New System.Drawing.Point(12, 62)
        Me.lblStartCaption.Name = "lblStartCaption"
        Me.lblStartCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblStartCaption.TabIndex = 4
        Me.lblStartCaption.Text = "Start:"
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(98, 62)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(200, 18)
        Me.lblStart.TabIndex = 5
        '
        'lblLengthCaption
        '
        Me.lblLengthCaption.Location = New System.Drawing.Point(12, 83)
        Me.lblLengthCaption.Name = "lblLengthCaption"
        Me.lblLengthCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblLengthCaption.TabIndex = 6
        Me.lblLengthCaption.Text = "Length:"
        '
        'lblLength
        '
        Me.lblLength.Location = New System.Drawing.Point(98, 83)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(200, 18)
        Me.lblLength.TabIndex = 7
        '
        'lblRepeatsCaption
        '
        Me.lblRepeatsCaption.Location = New System.Drawing.Point(12, 104)
        Me.lblRepeatsCaption.Name = "lblRepeatsCaption"
        Me.lblRepeatsCaption.Size = New System.Drawing.Size(80, 18)
        Me.lblRepeatsCaption.TabIndex = 8
        Me.lblRepeatsCaption.Text = "Repeats:"
        '
        'lblRepeats
        '
        Me.lblRepeats.Location = New System.Drawing.Point(98, 104)
        Me.lblRepeats.Name = "lblRepeats"
        Me.lblRepeats.Size = New System.Drawing.Size(200, 18)
        Me.lblRepeats.TabIndex = 9
        '
        'chkOneShot
        '
        Me.chkOneShot.Location = New System.Drawing.Point(15, 128)
        Me.chkOneShot.Name = "chkOneShot"
        Me.chkOneShot.Size = New System.Drawing.Size(283, 20)
        Me.chkOneShot.TabIndex = 10
        Me.chkOneShot.Text = "One-shot (do not follow the project tempo)"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(142, 158)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(223, 158)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'PartPropertiesForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(310, 193)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkOneShot)
        Me.Controls.Add(Me.lblRepeats)
        Me.Controls.Add(Me.lblRepeatsCaption)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.lblLengthCaption)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.lblStartCaption)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.lblTypeCaption)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblNameCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PartPropertiesForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Part Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNameCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblTypeCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblType As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblStartCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblStart As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblLengthCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblLength As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblRepeatsCaption As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblRepeats As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents chkOneShot As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
