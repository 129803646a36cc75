<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlayControlStrip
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
        Me.components = New System.ComponentModel.Container
        Me.PlayControlStripToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.EditButton = New ZMaestroApp.ControlButton
        Me.LoopButton = New ZMaestroApp.ControlButton
        Me.LibraryButton = New ZMaestroApp.ControlButton
        Me.ForwardButton = New ZMaestroApp.ControlButton
        Me.BeginningButton = New ZMaestroApp.ControlButton
        Me.PlayButton = New ZMaestroApp.ControlButton
        Me.BackwardButton = New ZMaestroApp.ControlButton
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.tmpo = New ZMaestroApp.TempoControl
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditButton
        '
        Me.EditButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EditButton.BackColor = System.Drawing.Color.Transparent
        Me.EditButton.Checked = True
        Me.EditButton.CheckOnClick = True
        Me.EditButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Left
        Me.EditButton.Image = My.Resources.Resources.Edit
        Me.EditButton.Location = New System.Drawing.Point(60, 13)
        Me.EditButton.Margin = New System.Windows.Forms.Padding(0)
        Me.EditButton.Monochrome = True
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(40, 30)
        Me.EditButton.TabIndex = 1
        Me.EditButton.Text = "Editor"
        Me.PlayControlStripToolTip.SetToolTip(Me.EditButton, "Editor")
        '
        'LoopButton
        '
        Me.LoopButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LoopButton.BackColor = System.Drawing.Color.Transparent
        Me.LoopButton.Checked = False
        Me.LoopButton.CheckOnClick = True
        Me.LoopButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Left
        Me.LoopButton.Image = My.Resources.Resources.LoopSection
        Me.LoopButton.Location = New System.Drawing.Point(544, 14)
        Me.LoopButton.Margin = New System.Windows.Forms.Padding(0)
        Me.LoopButton.Monochrome = True
        Me.LoopButton.Name = "LoopButton"
        Me.LoopButton.Size = New System.Drawing.Size(46, 28)
        Me.LoopButton.TabIndex = 6
        Me.LoopButton.Text = "Toggle Loop Section"
        Me.PlayControlStripToolTip.SetToolTip(Me.LoopButton, "Toggle Looping Section")
        '
        'LibraryButton
        '
        Me.LibraryButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LibraryButton.BackColor = System.Drawing.Color.Transparent
        Me.LibraryButton.Checked = False
        Me.LibraryButton.CheckOnClick = True
        Me.LibraryButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Right
        Me.LibraryButton.Image = My.Resources.Resources.Books
        Me.LibraryButton.Location = New System.Drawing.Point(20, 13)
        Me.LibraryButton.Margin = New System.Windows.Forms.Padding(0)
        Me.LibraryButton.Monochrome = True
        Me.LibraryButton.Name = "LibraryButton"
        Me.LibraryButton.Size = New System.Drawing.Size(40, 30)
        Me.LibraryButton.TabIndex = 0
        Me.LibraryButton.Text = "Library"
        Me.PlayControlStripToolTip.SetToolTip(Me.LibraryButton, "Library")
        '
        'ForwardButton
        '
        Me.ForwardButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ForwardButton.BackColor = System.Drawing.Color.Transparent
        Me.ForwardButton.Checked = False
        Me.ForwardButton.CheckOnClick = False
        Me.ForwardButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Middle
        Me.ForwardButton.Image = My.Resources.Resources.FastForward
        Me.ForwardButton.Location = New System.Drawing.Point(498, 14)
        Me.ForwardButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ForwardButton.Monochrome = True
        Me.ForwardButton.Name = "ForwardButton"
        Me.ForwardButton.Size = New System.Drawing.Size(46, 28)
        Me.ForwardButton.TabIndex = 4
        Me.ForwardButton.Text = "Forward"
        Me.PlayControlStripToolTip.SetToolTip(Me.ForwardButton, "Forward")
        '
        'BeginningButton
        '
        Me.BeginningButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BeginningButton.BackColor = System.Drawing.Color.Transparent
        Me.BeginningButton.Checked = False
        Me.BeginningButton.CheckOnClick = False
        Me.BeginningButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Right
        Me.BeginningButton.Image = My.Resources.Resources.Beginning
        Me.BeginningButton.Location = New System.Drawing.Point(360, 14)
        Me.BeginningButton.Margin = New System.Windows.Forms.Padding(0)
        Me.BeginningButton.Monochrome = True
        Me.BeginningButton.Name = "BeginningButton"
        Me.BeginningButton.Size = New System.Drawing.Size(46, 28)
        Me.BeginningButton.TabIndex = 5
        Me.BeginningButton.Text = "Beginning"
        Me.PlayControlStripToolTip.SetToolTip(Me.BeginningButton, "Beginning")
        '
        'PlayButton
        '
        Me.PlayButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlayButton.BackColor = System.Drawing.Color.Transparent
        Me.PlayButton.Checked = False
        Me.PlayButton.CheckOnClick = True
        Me.PlayButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Middle
        Me.PlayButton.Image = My.Resources.Resources.Play
        Me.PlayButton.Location = New System.Drawing.Point(452, 14)
        Me.PlayButton.Margin = New System.Windows.Forms.Padding(0)
        Me.PlayButton.Monochrome = True
        Me.PlayButton.Name = "PlayButton"
        Me.PlayButton.Size = New System.Drawing.Size(46, 28)
        Me.PlayButton.TabIndex = 2
        Me.PlayButton.Text = "Play/Pause"
        Me.PlayControlStripToolTip.SetToolTip(Me.PlayButton, "Play/Pause")
        '
        'BackwardButton
        '
        Me.BackwardButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BackwardButton.BackColor = System.Drawing.Color.Transparent
        Me.BackwardButton.Checked = False
        Me.BackwardButton.CheckOnClick = False
        Me.BackwardButton.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Middle
        Me.BackwardButton.Image = My.Resources.Resources.Rewind
        Me.BackwardButton.Location = New System.Drawing.Point(406, 14)
        Me.BackwardButton.Margin = New System.Windows.Forms.Padding(0)
        Me.BackwardButton.Monochrome = True
        Me.BackwardButton.Name = "BackwardButton"
        Me.BackwardButton.Size = New System.Drawing.Size(46, 28)
        Me.BackwardButton.TabIndex = 3
        Me.BackwardButton.Text = "Backward"
        Me.PlayControlStripToolTip.SetToolTip(Me.BackwardButton, "Backward")
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 12
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.EditButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LoopButton, 8, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LibraryButton, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tmpo, 10, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ForwardButton, 7, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BeginningButton, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PlayButton, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BackwardButton, 5, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1204, 56)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'tmpo
        '
        Me.tmpo.AllowDrop = True
        Me.tmpo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tmpo.Location = New System.Drawing.Point(853, 3)
        Me.tmpo.Mode = ZMaestroApp.TempoControl.TimeDisplayMode.Measures
        Me.tmpo.Name = "tmpo"
        Me.tmpo.Project = Nothing
        Me.tmpo.Size = New System.Drawing.Size(328, 50)
        Me.tmpo.TabIndex = 9
        Me.tmpo.Value = 0.0
        '
        'PlayControlStrip
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "PlayControlStrip"
        Me.Size = New System.Drawing.Size(1204, 56)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlayButton As ControlButton
    Friend WithEvents BackwardButton As ControlButton
    Friend WithEvents ForwardButton As ControlButton
    Friend WithEvents BeginningButton As ControlButton
    Friend WithEvents LoopButton As ControlButton
    Friend WithEvents EditButton As ControlButton
    Friend WithEvents LibraryButton As ControlButton
    Friend WithEvents PlayControlStripToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tmpo As TempoControl
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

End Class
