<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TempoControl
    Inherits FastDrawControl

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
        Me.components = New System.ComponentModel.Container()
        Me.numTempo = New System.Windows.Forms.NumericUpDown()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.numTempo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'numTempo
        '
        Me.numTempo.Location = New System.Drawing.Point(52, 4)
        Me.numTempo.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.numTempo.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numTempo.Name = "numTempo"
        Me.numTempo.Size = New System.Drawing.Size(82, 20)
        Me.numTempo.TabIndex = 0
        Me.numTempo.Visible = False
        Me.numTempo.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'TempoControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.numTempo)
        Me.Name = "TempoControl"
        Me.Size = New System.Drawing.Size(274, 56)
        CType(Me.numTempo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents numTempo As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
