<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstrumentSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then StopPreview()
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
        Me.lblSoundFont = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbSoundFont = New System.Windows.Forms.ComboBox()
        Me.lblBank = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numBank = New System.Windows.Forms.NumericUpDown()
        Me.lblGroups = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lstGroups = New System.Windows.Forms.ListBox()
        Me.lblInstruments = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lstInstruments = New System.Windows.Forms.ListBox()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.tmrPreview = New System.Windows.Forms.Timer(Me.components)
        CType(Me.numBank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSoundFont
        '
        Me.lblSoundFont.Location = New System.Drawing.Point(0, 3)
        Me.lblSoundFont.Name = "lblSoundFont"
        Me.lblSoundFont.Size = New System.Drawing.Size(70, 18)
        Me.lblSoundFont.TabIndex = 0
        Me.lblSoundFont.Text = "SoundFont:"
        '
        'cmbSoundFont
        '
        Me.cmbSoundFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSoundFont.Location = New System.Drawing.Point(76, 0)
        Me.cmbSoundFont.Name = "cmbSoundFont"
        Me.cmbSoundFont.Size = New System.Drawing.Size(324, 21)
        Me.cmbSoundFont.TabIndex = 1
        '
        'lblBank
        '
        Me.lblBank.Location = New System.Drawing.Point(0, 30)
        Me.lblBank.Name = "lblBank"
        Me.lblBank.Size = New System.Drawing.Size(70, 18)
        Me.lblBank.TabIndex = 2
        Me.lblBank.Text = "Bank:"
        '
        'numBank
        '
        Me.numBank.Location = New System.Drawing.Point(76, 27)
        Me.numBank.Maximum = New Decimal(New Integer() {128, 0, 0, 0})
        Me.numBank.Name = "numBank"
        Me.numBank.Size = New System.Drawing.Size(60, 20)
        Me.numBank.TabIndex = 3
        '
        'lblGroups
        '
        Me.lblGroups.Location = New System.Drawing.Point(0, 56)
        Me.lblGroups.Name = "lblGroups"
        Me.lblGroups.Size = New System.Drawing.Size(150, 18)
        Me.lblGroups.TabIndex = 4
        Me.lblGroups.Text = "Group:"
        '
        'lstGroups
        '
        Me.lstGroups.IntegralHeight = False
        Me.lstGroups.Location = New System.Drawing.Point(0, 74)
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.Size = New System.Drawing.Size(150, 150)
        Me.lstGroups.TabIndex = 5
        '
        'lblInstruments
        '
        Me.lblInstruments.Location = New System.Drawing.Point(160, 56)
        Me.lblInstruments.Name = "lblInstruments"
        Me.lblInstruments.Size = New System.Drawing.Size(240, 18)
        Me.lblInstruments.TabIndex = 6
        Me.lblInstruments.Text = "Instrument:"
        '
        'lstInstruments
        '
        Me.lstInstruments.DisplayMember = "Name"
        Me.lstInstruments.IntegralHeight = False
        Me.lstInstruments.Location = New System.Drawing.Point(160, 74)
        Me.lstInstruments.Name = "lstInstruments"
        Me.lstInstruments.Size = New System.Drawing.Size(240, 150)
        Me.lstInstruments.TabIndex = 7
        '
        'chkPreview
        '
        Me.chkPreview.Location = New System.Drawing.Point(0, 230)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(400, 20)
        Me.chkPreview.TabIndex = 8
        Me.chkPreview.Text = "Play the instrument when it is chosen"
        '
        'tmrPreview
        '
        Me.tmrPreview.Interval = 500
        '
        'InstrumentSelector
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkPreview)
        Me.Controls.Add(Me.lstInstruments)
        Me.Controls.Add(Me.lblInstruments)
        Me.Controls.Add(Me.lstGroups)
        Me.Controls.Add(Me.lblGroups)
        Me.Controls.Add(Me.numBank)
        Me.Controls.Add(Me.lblBank)
        Me.Controls.Add(Me.cmbSoundFont)
        Me.Controls.Add(Me.lblSoundFont)
        Me.Name = "InstrumentSelector"
        Me.Size = New System.Drawing.Size(400, 250)
        CType(Me.numBank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSoundFont As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbSoundFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblBank As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numBank As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblGroups As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lstGroups As System.Windows.Forms.ListBox
    Friend WithEvents lblInstruments As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lstInstruments As System.Windows.Forms.ListBox
    Friend WithEvents chkPreview As System.Windows.Forms.CheckBox
    Friend WithEvents tmrPreview As System.Windows.Forms.Timer

End Class
