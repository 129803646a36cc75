<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitPartDialog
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
        Me.lblQuestion = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.rdoSplit = New System.Windows.Forms.RadioButton()
        Me.rdoCutoff = New System.Windows.Forms.RadioButton()
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.SuspendLayout()
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(12, 12)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(296, 18)
        Me.lblQuestion.TabIndex = 0
        Me.lblQuestion.Text = "Some notes cross the split point. What should happen to them?"
        '
        'rdoSplit
        '
        Me.rdoSplit.Checked = True
        Me.rdoSplit.Location = New System.Drawing.Point(15, 36)
        Me.rdoSplit.Name = "rdoSplit"
        Me.rdoSplit.Size = New System.Drawing.Size(293, 20)
        Me.rdoSplit.TabIndex = 1
        Me.rdoSplit.TabStop = True
        Me.rdoSplit.Text = "Split them: the rest of each note goes to the new part"
        '
        'rdoCutoff
        '
        Me.rdoCutoff.Location = New System.Drawing.Point(15, 60)
        Me.rdoCutoff.Name = "rdoCutoff"
        Me.rdoCutoff.Size = New System.Drawing.Size(293, 20)
        Me.rdoCutoff.TabIndex = 2
        Me.rdoCutoff.Text = "Cut them off at the split point"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(152, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(233, 92)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'SplitPartDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(320, 127)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.rdoCutoff)
        Me.Controls.Add(Me.rdoSplit)
        Me.Controls.Add(Me.lblQuestion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplitPartDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Split Part"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblQuestion As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents rdoSplit As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCutoff As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton

End Class
