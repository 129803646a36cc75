<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioEffectsForm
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
        Me.lstEffects = New System.Windows.Forms.ListBox()
        Me.cboEffect = New System.Windows.Forms.ComboBox()
        Me.btnAdd = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnRemove = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.effectProps = New ZMaestroApp.AudioEffectPropSheet()
        Me.btnClose = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.SuspendLayout()
        '
        'lstEffects
        '
        Me.lstEffects.FormattingEnabled = True
        Me.lstEffects.IntegralHeight = False
        Me.lstEffects.Location = New System.Drawing.Point(12, 12)
        Me.lstEffects.Name = "lstEffects"
        Me.lstEffects.Size = New System.Drawing.Size(180, 250)
        Me.lstEffects.TabIndex = 0
        '
        'cboEffect
        '
        Me.cboEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEffect.FormattingEnabled = True
        Me.cboEffect.Location = New System.Drawing.Point(12, 270)
        Me.cboEffect.Name = "cboEffect"
        Me.cboEffect.Size = New System.Drawing.Size(180, 21)
        Me.cboEffect.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(12, 297)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(87, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "&Add"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(105, 297)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(87, 23)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "&Remove"
        '
        'effectProps
        '
        Me.effectProps.Location = New System.Drawing.Point(204, 12)
        Me.effectProps.Name = "effectProps"
        Me.effectProps.Size = New System.Drawing.Size(336, 285)
        Me.effectProps.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(465, 303)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'AudioEffectsForm
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(552, 338)
        Me.Controls.Add(Me.lstEffects)
        Me.Controls.Add(Me.cboEffect)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.effectProps)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AudioEffectsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audio Effects"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstEffects As System.Windows.Forms.ListBox
    Friend WithEvents cboEffect As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnRemove As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents effectProps As ZMaestroApp.AudioEffectPropSheet
    Friend WithEvents btnClose As GalneRia.GraphiteStyle.GraphiteButton
End Class
