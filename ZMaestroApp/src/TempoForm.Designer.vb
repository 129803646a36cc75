<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TempoForm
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
        Me.TrackBar1 = New GalneRia.GraphiteStyle.GraphiteTrackBar()
        Me.lblTempo = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.SuspendLayout()
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(4, 4)
        Me.TrackBar1.Maximum = 300
        Me.TrackBar1.Minimum = 50
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(112, 20)
        Me.TrackBar1.TabIndex = 0
        Me.TrackBar1.Value = 120
        '
        'lblTempo
        '
        Me.lblTempo.Location = New System.Drawing.Point(120, 4)
        Me.lblTempo.Name = "lblTempo"
        Me.lblTempo.Size = New System.Drawing.Size(60, 20)
        Me.lblTempo.TabIndex = 1
        Me.lblTempo.Text = "120 BPM"
        Me.lblTempo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TempoForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(184, 28)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTempo)
        Me.Controls.Add(Me.TrackBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TempoForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Tempo"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TrackBar1 As GalneRia.GraphiteStyle.GraphiteTrackBar
    Friend WithEvents lblTempo As GalneRia.GraphiteStyle.GraphiteLabel

End Class
