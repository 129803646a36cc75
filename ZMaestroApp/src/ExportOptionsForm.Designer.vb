<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsForm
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
        Me.pnlEncoder = New System.Windows.Forms.Panel()
        Me.lblRate = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.cmbRate = New System.Windows.Forms.ComboBox()
        Me.lblExtraSeconds = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.numExtraSeconds = New System.Windows.Forms.NumericUpDown()
        Me.chkRespectLooping = New System.Windows.Forms.CheckBox()
        Me.chkRespectSolo = New System.Windows.Forms.CheckBox()
        Me.chkPostLaunch = New System.Windows.Forms.CheckBox()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.pnlEncoder.SuspendLayout()
        CType(Me.numExtraSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlEncoder
        '
        Me.pnlEncoder.Controls.Add(Me.cmbRate)
        Me.pnlEncoder.Controls.Add(Me.lblRate)
        Me.pnlEncoder.Location = New System.Drawing.Point(12, 12)
        Me.pnlEncoder.Name = "pnlEncoder"
        Me.pnlEncoder.Size = New System.Drawing.Size(296, 60)
        Me.pnlEncoder.TabIndex = 0
        '
        'lblRate
        '
        Me.lblRate.Location = New System.Drawing.Point(0, 3)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(150, 18)
        Me.lblRate.TabIndex = 0
        Me.lblRate.Text = "Sample rate (Hz):"
        '
        'cmbRate
        '
        Me.cmbRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRate.Items.AddRange(New Object() {"22050", "32000", "44100", "48000", "96000"})
        Me.cmbRate.Location = New System.Drawing.Point(156, 0)
        Me.cmbRate.Name = "cmbRate"
        Me.cmbRate.Size = New System.Drawing.Size(80, 21)
        Me.cmbRate.TabIndex = 1
        '
        'lblExtraSeconds
        '
        Me.lblExtraSeconds.Location = New System.Drawing.Point(12, 83)
        Me.lblExtraSeconds.Name = "lblExtraSeconds"
        Me.lblExtraSeconds.Size = New System.Drawing.Size(150, 18)
        Me.lblExtraSeconds.TabIndex = 1
        Me.lblExtraSeconds.Text = "Extra seconds at the end:"
        '
        'numExtraSeconds
        '
        Me.numExtraSeconds.DecimalPlaces = 1
        Me.numExtraSeconds.Location = New System.Drawing.Point(168, 80)
        Me.numExtraSeconds.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numExtraSeconds.Name = "numExtraSeconds"
        Me.numExtraSeconds.Size = New System.Drawing.Size(60, 20)
        Me.numExtraSeconds.TabIndex = 2
        Me.numExtraSeconds.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'chkRespectLooping
        '
        Me.chkRespectLooping.Location = New System.Drawing.Point(15, 108)
        Me.chkRespectLooping.Name = "chkRespectLooping"
        Me.chkRespectLooping.Size = New System.Drawing.Size(293, 20)
        Me.chkRespectLooping.TabIndex = 3
        Me.chkRespectLooping.Text = "Export only the loop section when looping is on"
        '
        'chkRespectSolo
        '
        Me.chkRespectSolo.Location = New System.Drawing.Point(15, 132)
        Me.chkRespectSolo.Name = "chkRespectSolo"
        Me.chkRespectSolo.Size = New System.Drawing.Size(293, 20)
        Me.chkRespectSolo.TabIndex = 4
        Me.chkRespectSolo.Text = "Export only the solo tracks when any track is solo"
        '
        'chkPostLaunch
        '
        Me.chkPostLaunch.Location = New System.Drawing.Point(15, 156)
        Me.chkPostLaunch.Name = "chkPostLaunch"
        Me.chkPostLaunch.Size = New System.Drawing.Size(293, 20)
        Me.chkPostLaunch.TabIndex = 5
        Me.chkPostLaunch.Text = "Open the file when the export is done"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(152, 188)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Export"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(233, 188)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'ExportOptionsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(320, 223)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkPostLaunch)
        Me.Controls.Add(Me.chkRespectSolo)
        Me.Controls.Add(Me.chkRespectLooping)
        Me.Controls.Add(Me.numExtraSeconds)
        Me.Controls.Add(Me.lblExtraSeconds)
        Me.Controls.Add(Me.pnlEncoder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportOptionsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export Options"
        Me.pnlEncoder.ResumeLayout(False)
        CType(Me.numExtraSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEncoder As System.Windows.Forms.Panel
    Friend WithEvents lblRate As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents cmbRate As System.Windows.Forms.ComboBox
    Friend WithEvents lblExtraSeconds As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numExtraSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRespectLooping As System.Windows.Forms.CheckBox
    Friend WithEvents chkRespectSolo As System.Windows.Forms.CheckBox
    Friend WithEvents chkPostLaunch As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
