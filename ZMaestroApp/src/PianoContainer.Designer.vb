<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PianoContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnoMain = New ZMaestroApp.Piano()
        Me.SuspendLayout()
        '
        'pnoMain
        '
        Me.pnoMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnoMain.Keys = 128
        Me.pnoMain.Location = New System.Drawing.Point(0, 0)
        Me.pnoMain.Name = "pnoMain"
        Me.pnoMain.ShowNames = True
        Me.pnoMain.Size = New System.Drawing.Size(962, 116)
        Me.pnoMain.TabIndex = 0
        '
        'PianoContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnoMain)
        Me.Name = "PianoContainer"
        Me.Size = New System.Drawing.Size(334, 116)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnoMain As Piano
End Class
