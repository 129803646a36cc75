<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.chkDoubleClick = New System.Windows.Forms.CheckBox()
        Me.chkProjectProps = New System.Windows.Forms.CheckBox()
        Me.chkPartProps = New System.Windows.Forms.CheckBox()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.chkCUDA = New System.Windows.Forms.CheckBox()
        Me.lblCUDA = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblUndos = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numUndos = New System.Windows.Forms.NumericUpDown()
        Me.lblQuality = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cboQuality = New System.Windows.Forms.ComboBox()
        Me.lblColor = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.trkColor = New System.Windows.Forms.TrackBar()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblMIDIIn = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cboMIDIIn = New System.Windows.Forms.ComboBox()
        Me.lblAudioIn = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cboAudioIn = New System.Windows.Forms.ComboBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.numUndos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(400, 320)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkAutoUpdate)
        Me.TabPage1.Controls.Add(Me.chkDoubleClick)
        Me.TabPage1.Controls.Add(Me.chkProjectProps)
        Me.TabPage1.Controls.Add(Me.chkPartProps)
        Me.TabPage1.Controls.Add(Me.chkPreview)
        Me.TabPage1.Controls.Add(Me.chkCUDA)
        Me.TabPage1.Controls.Add(Me.lblCUDA)
        Me.TabPage1.Controls.Add(Me.lblUndos)
        Me.TabPage1.Controls.Add(Me.numUndos)
        Me.TabPage1.Controls.Add(Me.lblQuality)
        Me.TabPage1.Controls.Add(Me.cboQuality)
        Me.TabPage1.Controls.Add(Me.lblColor)
        Me.TabPage1.Controls.Add(Me.trkColor)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(392, 294)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = False
        '
        'chkAutoUpdate
        '
        Me.chkAutoUpdate.AutoSize = True
        Me.chkAutoUpdate.Location = New System.Drawing.Point(8, 8)
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.Size = New System.Drawing.Size(300, 17)
        Me.chkAutoUpdate.TabIndex = 0
        Me.chkAutoUpdate.Text = "Check for updates when Z-Maestro starts"
        '
        'chkDoubleClick
        '
        Me.chkDoubleClick.AutoSize = True
        Me.chkDoubleClick.Location = New System.Drawing.Point(8, 31)
        Me.chkDoubleClick.Name = "chkDoubleClick"
        Me.chkDoubleClick.Size = New System.Drawing.Size(300, 17)
        Me.chkDoubleClick.TabIndex = 1
        Me.chkDoubleClick.Text = "Create a part by double-clicking in the track view"
        '
        'chkProjectProps
        '
        Me.chkProjectProps.AutoSize = True
        Me.chkProjectProps.Location = New System.Drawing.Point(8, 54)
        Me.chkProjectProps.Name = "chkProjectProps"
        Me.chkProjectProps.Size = New System.Drawing.Size(300, 17)
        Me.chkProjectProps.TabIndex = 2
        Me.chkProjectProps.Text = "Show the properties of new projects"
        '
        'chkPartProps
        '
        Me.chkPartProps.AutoSize = True
        Me.chkPartProps.Location = New System.Drawing.Point(8, 77)
        Me.chkPartProps.Name = "chkPartProps"
        Me.chkPartProps.Size = New System.Drawing.Size(300, 17)
        Me.chkPartProps.TabIndex = 3
        Me.chkPartProps.Text = "Show the properties of new parts"
        '
        'chkPreview
        '
        Me.chkPreview.AutoSize = True
        Me.chkPreview.Location = New System.Drawing.Point(8, 100)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(300, 17)
        Me.chkPreview.TabIndex = 4
        Me.chkPreview.Text = "Play instruments while choosing them"
        '
        'chkCUDA
        '
        Me.chkCUDA.AutoSize = True
        Me.chkCUDA.Location = New System.Drawing.Point(8, 123)
        Me.chkCUDA.Name = "chkCUDA"
        Me.chkCUDA.Size = New System.Drawing.Size(300, 17)
        Me.chkCUDA.TabIndex = 5
        Me.chkCUDA.Text = "Use the graphics card (CUDA) for spectrograms"
        '
        'lblCUDA
        '
        Me.lblCUDA.Location = New System.Drawing.Point(24, 143)
        Me.lblCUDA.Name = "lblCUDA"
        Me.lblCUDA.Size = New System.Drawing.Size(360, 28)
        Me.lblCUDA.TabIndex = 6
        Me.lblCUDA.Text = "CUDA"
        '
        'lblUndos
        '
        Me.lblUndos.Location = New System.Drawing.Point(8, 182)
        Me.lblUndos.Name = "lblUndos"
        Me.lblUndos.Size = New System.Drawing.Size(136, 20)
        Me.lblUndos.TabIndex = 7
        Me.lblUndos.Text = "Undo steps:"
        '
        'numUndos
        '
        Me.numUndos.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numUndos.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numUndos.Location = New System.Drawing.Point(150, 180)
        Me.numUndos.Name = "numUndos"
        Me.numUndos.Size = New System.Drawing.Size(60, 20)
        Me.numUndos.TabIndex = 8
        Me.numUndos.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblQuality
        '
        Me.lblQuality.Location = New System.Drawing.Point(8, 210)
        Me.lblQuality.Name = "lblQuality"
        Me.lblQuality.Size = New System.Drawing.Size(136, 20)
        Me.lblQuality.TabIndex = 9
        Me.lblQuality.Text = "Spectrogram quality:"
        '
        'cboQuality
        '
        Me.cboQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuality.FormattingEnabled = True
        Me.cboQuality.Items.AddRange(New Object() {"NearestNeighbor", "Bilinear", "HighQualityBilinear", "Bicubic", "HighQualityBicubic"})
        Me.cboQuality.Location = New System.Drawing.Point(150, 207)
        Me.cboQuality.Name = "cboQuality"
        Me.cboQuality.Size = New System.Drawing.Size(160, 21)
        Me.cboQuality.TabIndex = 10
        '
        'lblColor
        '
        Me.lblColor.Location = New System.Drawing.Point(8, 240)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(136, 20)
        Me.lblColor.TabIndex = 11
        Me.lblColor.Text = "Interface shade:"
        '
        'trkColor
        '
        Me.trkColor.Maximum = 100
        Me.trkColor.TickFrequency = 10
        Me.trkColor.Location = New System.Drawing.Point(150, 236)
        Me.trkColor.Name = "trkColor"
        Me.trkColor.Size = New System.Drawing.Size(220, 45)
        Me.trkColor.TabIndex = 12
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblMIDIIn)
        Me.TabPage2.Controls.Add(Me.cboMIDIIn)
        Me.TabPage2.Controls.Add(Me.lblAudioIn)
        Me.TabPage2.Controls.Add(Me.cboAudioIn)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(392, 294)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Devices"
        Me.TabPage2.UseVisualStyleBackColor = False
        '
        'lblMIDIIn
        '
        Me.lblMIDIIn.Location = New System.Drawing.Point(8, 11)
        Me.lblMIDIIn.Name = "lblMIDIIn"
        Me.lblMIDIIn.Size = New System.Drawing.Size(136, 20)
        Me.lblMIDIIn.TabIndex = 0
        Me.lblMIDIIn.Text = "MIDI input device:"
        '
        'cboMIDIIn
        '
        Me.cboMIDIIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMIDIIn.FormattingEnabled = True
        Me.cboMIDIIn.Location = New System.Drawing.Point(150, 8)
        Me.cboMIDIIn.Name = "cboMIDIIn"
        Me.cboMIDIIn.Size = New System.Drawing.Size(230, 21)
        Me.cboMIDIIn.TabIndex = 1
        '
        'lblAudioIn
        '
        Me.lblAudioIn.Location = New System.Drawing.Point(8, 39)
        Me.lblAudioIn.Name = "lblAudioIn"
        Me.lblAudioIn.Size = New System.Drawing.Size(136, 20)
        Me.lblAudioIn.TabIndex = 2
        Me.lblAudioIn.Text = "Audio input device:"
        '
        'cboAudioIn
        '
        Me.cboAudioIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAudioIn.FormattingEnabled = True
        Me.cboAudioIn.Items.AddRange(New Object() {"Default device"})
        Me.cboAudioIn.Location = New System.Drawing.Point(150, 36)
        Me.cboAudioIn.Name = "cboAudioIn"
        Me.cboAudioIn.Size = New System.Drawing.Size(230, 21)
        Me.cboAudioIn.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(256, 340)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(337, 340)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'OptionsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 375)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        CType(Me.numUndos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoubleClick As System.Windows.Forms.CheckBox
    Friend WithEvents chkProjectProps As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartProps As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreview As System.Windows.Forms.CheckBox
    Friend WithEvents chkCUDA As System.Windows.Forms.CheckBox
    Friend WithEvents lblCUDA As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblUndos As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numUndos As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblQuality As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cboQuality As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents trkColor As System.Windows.Forms.TrackBar
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblMIDIIn As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cboMIDIIn As System.Windows.Forms.ComboBox
    Friend WithEvents lblAudioIn As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cboAudioIn As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton
End Class
