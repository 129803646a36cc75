<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrumSetForm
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
        Me.flpPads = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flpPads
        '
        Me.flpPads.AutoScroll = True
        Me.flpPads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpPads.Location = New System.Drawing.Point(0, 0)
        Me.flpPads.Name = "flpPads"
        Me.flpPads.Size = New System.Drawing.Size(436, 300)
        Me.flpPads.TabIndex = 0
        '
        'DrumSetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 300)
        Me.Controls.Add(Me.flpPads)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "DrumSetForm"
        Me.ShowInTaskbar = False
        Me.Text = "Drum Set"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpPads As System.Windows.Forms.FlowLayoutPanel
End Class
