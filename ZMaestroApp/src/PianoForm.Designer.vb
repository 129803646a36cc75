<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PianoForm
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
        Me.pnoContainer = New ZMaestroApp.PianoContainer()
        Me.SuspendLayout()
        '
        'pnoContainer
        '
        Me.pnoContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnoContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnoContainer.Name = "pnoContainer"
        Me.pnoContainer.Size = New System.Drawing.Size(640, 116)
        Me.pnoContainer.TabIndex = 0
        '
        'PianoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 116)
        Me.Controls.Add(Me.pnoContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "PianoForm"
        Me.ShowInTaskbar = False
        Me.Text = "Piano"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnoContainer As ZMaestroApp.PianoContainer
End Class
