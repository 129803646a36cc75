<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioRecordingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
                ' A recording still running is ended without keeping its audio.
                If _capture IsNot Nothing Then
                    _capture.Dispose()
                    _capture = Nothing
                End If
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
        Me.HeadingControl1 = New HeadingControl()
        Me.lblStatus = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.mtrLeft = New AudioMeter()
        Me.mtrRight = New AudioMeter()
        Me.levelTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'HeadingControl1
        '
        Me.HeadingControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingControl1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingControl1.Name = "HeadingControl1"
        Me.HeadingControl1.Size = New System.Drawing.Size(180, 25)
        Me.HeadingControl1.TabIndex = 0
        Me.HeadingControl1.Text = "Audio"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(3, 30)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(120, 80)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Ready to record."
        '
        'mtrLeft
        '
        Me.mtrLeft.Location = New System.Drawing.Point(135, 30)
        Me.mtrLeft.Name = "mtrLeft"
        Me.mtrLeft.Size = New System.Drawing.Size(16, 90)
        Me.mtrLeft.TabIndex = 2
        '
        'mtrRight
        '
        Me.mtrRight.Location = New System.Drawing.Point(155, 30)
        Me.mtrRight.Name = "mtrRight"
        Me.mtrRight.Size = New System.Drawing.Size(16, 90)
        Me.mtrRight.TabIndex = 3
        '
        'levelTimer
        '
        Me.levelTimer.Interval = 50
        '
        'AudioRecordingControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mtrRight)
        Me.Controls.Add(Me.mtrLeft)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.HeadingControl1)
        Me.Name = "AudioRecordingControl"
        Me.Size = New System.Drawing.Size(180, 125)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeadingControl1 As HeadingControl
    Friend WithEvents lblStatus As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents mtrLeft As AudioMeter
    Friend WithEvents mtrRight As AudioMeter
    Friend WithEvents levelTimer As System.Windows.Forms.Timer

End Class
