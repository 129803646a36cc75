<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioEffectProperty
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.lblName = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.trkValue = New GalneRia.GraphiteStyle.GraphiteTrackBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(200, 16)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Property"
        '
        'trkValue
        '
        Me.trkValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trkValue.Location = New System.Drawing.Point(0, 16)
        Me.trkValue.Maximum = 100
        Me.trkValue.Minimum = 0
        Me.trkValue.Name = "trkValue"
        Me.trkValue.Size = New System.Drawing.Size(200, 20)
        Me.trkValue.TabIndex = 1
        Me.trkValue.Value = 0
        '
        'AudioEffectProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.trkValue)
        Me.Controls.Add(Me.lblName)
        Me.Name = "AudioEffectProperty"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.Size = New System.Drawing.Size(200, 40)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblName As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents trkValue As GalneRia.GraphiteStyle.GraphiteTrackBar
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
