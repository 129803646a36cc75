<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpectrumExportForm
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
        Me.lblChannel = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbChannel = New System.Windows.Forms.ComboBox()
        Me.lblWidth = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblHeight = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.lblPalette = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbPalette = New System.Windows.Forms.ComboBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblChannel
        '
        Me.lblChannel.Location = New System.Drawing.Point(12, 15)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(100, 18)
        Me.lblChannel.TabIndex = 0
        Me.lblChannel.Text = "Channel:"
        '
        'cmbChannel
        '
        Me.cmbChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChannel.Location = New System.Drawing.Point(118, 12)
        Me.cmbChannel.Name = "cmbChannel"
        Me.cmbChannel.Size = New System.Drawing.Size(150, 21)
        Me.cmbChannel.TabIndex = 1
        '
        'lblWidth
        '
        Me.lblWidth.Location = New System.Drawing.Point(12, 42)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(100, 18)
        Me.lblWidth.TabIndex = 2
        Me.lblWidth.Text = "Width (pixels):"
        '
        'numWidth
        '
        Me.numWidth.Location = New System.Drawing.Point(118, 39)
        Me.numWidth.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(70, 20)
        Me.numWidth.TabIndex = 3
        Me.numWidth.Value = New Decimal(New Integer() {1024, 0, 0, 0})
        '
        'lblHeight
        '
        Me.lblHeight.Location = New System.Drawing.Point(12, 68)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(100, 18)
        Me.lblHeight.TabIndex = 4
        Me.lblHeight.Text = "Height (pixels):"
        '
        'numHeight
        '
        Me.numHeight.Location = New System.Drawing.Point(118, 65)
        Me.numHeight.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(70, 20)
        Me.numHeight.TabIndex = 5
        Me.numHeight.Value = New Decimal(New Integer() {512, 0, 0, 0})
        '
        'lblPalette
        '
        Me.lblPalette.Location = New System.Drawing.Point(12, 94)
        Me.lblPalette.Name = "lblPalette"
        Me.lblPalette.Size = New System.Drawing.Size(100, 18)
        Me.lblPalette.TabIndex = 6
        Me.lblPalette.Text = "Colours:"
        '
        'cmbPalette
        '
        Me.cmbPalette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPalette.Location = New System.Drawing.Point(118, 91)
        Me.cmbPalette.Name = "cmbPalette"
        Me.cmbPalette.Size = New System.Drawing.Size(150, 21)
        Me.cmbPalette.TabIndex = 7
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(112, 124)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "Export"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(193, 124)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'SpectrumExportForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(280, 159)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbPalette)
        Me.Controls.Add(Me.lblPalette)
        Me.Controls.Add(Me.numHeight)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.numWidth)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.cmbChannel)
        Me.Controls.Add(Me.lblChannel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpectrumExportForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export Spectrogram"
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblChannel As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbChannel As System.Windows.Forms.ComboBox
    Friend WithEvents lblWidth As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHeight As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPalette As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbPalette As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
