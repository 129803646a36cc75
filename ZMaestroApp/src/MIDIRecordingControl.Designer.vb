<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MIDIRecordingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
                ' A recording still running stops listening to the MIDI input.
                DetachMidiIn()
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
        Me.HeadingControl1 = New HeadingControl()
        Me.lblStatus = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.SuspendLayout()
        '
        'HeadingControl1
        '
        Me.HeadingControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeadingControl1.Location = New System.Drawing.Point(0, 0)
        Me.HeadingControl1.Name = "HeadingControl1"
        Me.HeadingControl1.Size = New System.Drawing.Size(180, 25)
        Me.HeadingControl1.TabIndex = 0
        Me.HeadingControl1.Text = "Instrument"
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.Location = New System.Drawing.Point(0, 25)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(3)
        Me.lblStatus.Size = New System.Drawing.Size(180, 100)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Ready to record from the MIDI input."
        '
        'MIDIRecordingControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.HeadingControl1)
        Me.Name = "MIDIRecordingControl"
        Me.Size = New System.Drawing.Size(180, 125)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeadingControl1 As HeadingControl
    Friend WithEvents lblStatus As GalneRia.GraphiteStyle.GraphiteLabel

End Class
