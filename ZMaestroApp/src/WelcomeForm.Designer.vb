<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WelcomeForm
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
        Me.picWelcome = New System.Windows.Forms.PictureBox()
        Me.btnNew = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnOpen = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnImportMIDI = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnImportAudio = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.btnImportCD = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.lblRecent = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lstRecent = New System.Windows.Forms.ListBox()
        Me.btnOpenRecent = New GalneRia.GraphiteStyle.GraphiteButton()
        CType(Me.picWelcome, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picWelcome
        '
        Me.picWelcome.Image = My.Resources.Resources.Welcome
        Me.picWelcome.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picWelcome.TabStop = False
        Me.picWelcome.Location = New System.Drawing.Point(12, 12)
        Me.picWelcome.Name = "picWelcome"
        Me.picWelcome.Size = New System.Drawing.Size(440, 90)
        Me.picWelcome.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(12, 114)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(200, 28)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "&New Project"
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(12, 148)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(200, 28)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "&Open a Project..."
        '
        'btnImportMIDI
        '
        Me.btnImportMIDI.Location = New System.Drawing.Point(12, 182)
        Me.btnImportMIDI.Name = "btnImportMIDI"
        Me.btnImportMIDI.Size = New System.Drawing.Size(200, 28)
        Me.btnImportMIDI.TabIndex = 3
        Me.btnImportMIDI.Text = "Import a &MIDI File..."
        '
        'btnImportAudio
        '
        Me.btnImportAudio.Location = New System.Drawing.Point(12, 216)
        Me.btnImportAudio.Name = "btnImportAudio"
        Me.btnImportAudio.Size = New System.Drawing.Size(200, 28)
        Me.btnImportAudio.TabIndex = 4
        Me.btnImportAudio.Text = "Import an &Audio File..."
        '
        'btnImportCD
        '
        Me.btnImportCD.Location = New System.Drawing.Point(12, 250)
        Me.btnImportCD.Name = "btnImportCD"
        Me.btnImportCD.Size = New System.Drawing.Size(200, 28)
        Me.btnImportCD.TabIndex = 5
        Me.btnImportCD.Text = "Import from an Audio &CD..."
        '
        'lblRecent
        '
        Me.lblRecent.Location = New System.Drawing.Point(224, 114)
        Me.lblRecent.Name = "lblRecent"
        Me.lblRecent.Size = New System.Drawing.Size(228, 18)
        Me.lblRecent.TabIndex = 6
        Me.lblRecent.Text = "Recent projects:"
        '
        'lstRecent
        '
        Me.lstRecent.FormattingEnabled = True
        Me.lstRecent.HorizontalScrollbar = True
        Me.lstRecent.IntegralHeight = False
        Me.lstRecent.Location = New System.Drawing.Point(224, 134)
        Me.lstRecent.Name = "lstRecent"
        Me.lstRecent.Size = New System.Drawing.Size(228, 110)
        Me.lstRecent.TabIndex = 7
        '
        'btnOpenRecent
        '
        Me.btnOpenRecent.Location = New System.Drawing.Point(224, 250)
        Me.btnOpenRecent.Name = "btnOpenRecent"
        Me.btnOpenRecent.Size = New System.Drawing.Size(228, 28)
        Me.btnOpenRecent.TabIndex = 8
        Me.btnOpenRecent.Text = "Open &Recent Project"
        '
        'WelcomeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 290)
        Me.Controls.Add(Me.picWelcome)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnImportMIDI)
        Me.Controls.Add(Me.btnImportAudio)
        Me.Controls.Add(Me.btnImportCD)
        Me.Controls.Add(Me.lblRecent)
        Me.Controls.Add(Me.lstRecent)
        Me.Controls.Add(Me.btnOpenRecent)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WelcomeForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Welcome to Z-Maestro"
        CType(Me.picWelcome, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picWelcome As System.Windows.Forms.PictureBox
    Friend WithEvents btnNew As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnOpen As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnImportMIDI As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnImportAudio As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnImportCD As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents lblRecent As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lstRecent As System.Windows.Forms.ListBox
    Friend WithEvents btnOpenRecent As GalneRia.GraphiteStyle.GraphiteButton
End Class
