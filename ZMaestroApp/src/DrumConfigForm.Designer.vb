<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrumConfigForm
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
        Me.lblKit = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numKit = New System.Windows.Forms.NumericUpDown()
        Me.lblBank = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numBank = New System.Windows.Forms.NumericUpDown()
        Me.lblSoundFont = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cboSoundFont = New System.Windows.Forms.ComboBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        CType(Me.numKit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblKit
        '
        Me.lblKit.Location = New System.Drawing.Point(12, 15)
        Me.lblKit.Name = "lblKit"
        Me.lblKit.Size = New System.Drawing.Size(80, 20)
        Me.lblKit.TabIndex = 0
        Me.lblKit.Text = "Kit (program):"
        '
        'numKit
        '
        Me.numKit.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.numKit.Location = New System.Drawing.Point(98, 12)
        Me.numKit.Name = "numKit"
        Me.numKit.Size = New System.Drawing.Size(60, 20)
        Me.numKit.TabIndex = 1
        '
        'lblBank
        '
        Me.lblBank.Location = New System.Drawing.Point(12, 43)
        Me.lblBank.Name = "lblBank"
        Me.lblBank.Size = New System.Drawing.Size(80, 20)
        Me.lblBank.TabIndex = 2
        Me.lblBank.Text = "Bank:"
        '
        'numBank
        '
        Me.numBank.Maximum = New Decimal(New Integer() {16383, 0, 0, 0})
        Me.numBank.Location = New System.Drawing.Point(98, 40)
        Me.numBank.Name = "numBank"
        Me.numBank.Size = New System.Drawing.Size(60, 20)
        Me.numBank.TabIndex = 3
        Me.numBank.Value = New Decimal(New Integer() {128, 0, 0, 0})
        '
        'lblSoundFont
        '
        Me.lblSoundFont.Location = New System.Drawing.Point(12, 71)
        Me.lblSoundFont.Name = "lblSoundFont"
        Me.lblSoundFont.Size = New System.Drawing.Size(80, 20)
        Me.lblSoundFont.TabIndex = 4
        Me.lblSoundFont.Text = "SoundFont:"
        '
        'cboSoundFont
        '
        Me.cboSoundFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSoundFont.FormattingEnabled = True
        Me.cboSoundFont.Location = New System.Drawing.Point(98, 68)
        Me.cboSoundFont.Name = "cboSoundFont"
        Me.cboSoundFont.Size = New System.Drawing.Size(200, 21)
        Me.cboSoundFont.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(142, 104)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(223, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'DrumConfigForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(310, 139)
        Me.Controls.Add(Me.lblKit)
        Me.Controls.Add(Me.numKit)
        Me.Controls.Add(Me.lblBank)
        Me.Controls.Add(Me.numBank)
        Me.Controls.Add(Me.lblSoundFont)
        Me.Controls.Add(Me.cboSoundFont)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrumConfigForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drum Kit"
        CType(Me.numKit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblKit As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numKit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblBank As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numBank As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSoundFont As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cboSoundFont As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton
End Class
