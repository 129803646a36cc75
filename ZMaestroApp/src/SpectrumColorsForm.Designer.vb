<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpectrumColorsForm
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
        Me.lstPalettes = New System.Windows.Forms.ListBox()
        Me.lblName = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.grdEditor = New ZMaestroApp.SpectrumGradientEditor()
        Me.lblHint = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.btnColor = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnNew = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnDelete = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.cdColor = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'lstPalettes
        '
        Me.lstPalettes.FormattingEnabled = True
        Me.lstPalettes.IntegralHeight = False
        Me.lstPalettes.Location = New System.Drawing.Point(12, 12)
        Me.lstPalettes.Name = "lstPalettes"
        Me.lstPalettes.Size = New System.Drawing.Size(150, 200)
        Me.lstPalettes.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(174, 12)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(44, 20)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(220, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(200, 20)
        Me.txtName.TabIndex = 2
        '
        'grdEditor
        '
        Me.grdEditor.Location = New System.Drawing.Point(174, 40)
        Me.grdEditor.Name = "grdEditor"
        Me.grdEditor.Size = New System.Drawing.Size(246, 60)
        Me.grdEditor.TabIndex = 3
        '
        'lblHint
        '
        Me.lblHint.Location = New System.Drawing.Point(174, 106)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(246, 30)
        Me.lblHint.TabIndex = 4
        Me.lblHint.Text = "Click to add a colour, drag it to move it, right-click it to remove it."
        '
        'btnColor
        '
        Me.btnColor.Location = New System.Drawing.Point(174, 142)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(75, 23)
        Me.btnColor.TabIndex = 5
        Me.btnColor.Text = "&Color..."
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(12, 218)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 6
        Me.btnNew.Text = "&New"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(93, 218)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(69, 23)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "&Delete"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(264, 252)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(345, 252)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'cdColor
        '
        Me.cdColor.FullOpen = True
        '
        'SpectrumColorsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(432, 287)
        Me.Controls.Add(Me.lstPalettes)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.grdEditor)
        Me.Controls.Add(Me.lblHint)
        Me.Controls.Add(Me.btnColor)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpectrumColorsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Spectrogram Colors"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstPalettes As System.Windows.Forms.ListBox
    Friend WithEvents lblName As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents grdEditor As ZMaestroApp.SpectrumGradientEditor
    Friend WithEvents lblHint As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents btnColor As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnNew As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnDelete As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents cdColor As System.Windows.Forms.ColorDialog
End Class
