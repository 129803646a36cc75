Imports ZMaestro.DOM

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrackHeadingView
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
        Me.components = New System.ComponentModel.Container()
        Me.TimelineSelectMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.VolumeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstRecordMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RecordWithYourComputerKeyboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecordWithAMIDIKeyboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NoteSnapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SixteenthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EighthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuarterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HalfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WholeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevicesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AudioRecordMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AudioRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DevicesToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ttpTracks = New System.Windows.Forms.ToolTip(Me.components)
        Me.TrackMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangeIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MasterTimelineSelectMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MasterVolumeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MasterPanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimelineSelectMenu.SuspendLayout()
        Me.InstRecordMenu.SuspendLayout()
        Me.AudioRecordMenu.SuspendLayout()
        Me.TrackMenu.SuspendLayout()
        Me.MasterTimelineSelectMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimelineSelectMenu
        '
        Me.TimelineSelectMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VolumeToolStripMenuItem, Me.PanToolStripMenuItem})
        Me.TimelineSelectMenu.Name = "TimelineSelectMenu"
        Me.TimelineSelectMenu.Size = New System.Drawing.Size(116, 48)
        '
        'VolumeToolStripMenuItem
        '
        Me.VolumeToolStripMenuItem.Checked = True
        Me.VolumeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VolumeToolStripMenuItem.Name = "VolumeToolStripMenuItem"
        Me.VolumeToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.VolumeToolStripMenuItem.Text = "&Volume"
        '
        'PanToolStripMenuItem
        '
        Me.PanToolStripMenuItem.Name = "PanToolStripMenuItem"
        Me.PanToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.PanToolStripMenuItem.Text = "&Pan"
        '
        'InstRecordMenu
        '
        Me.InstRecordMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecordWithYourComputerKeyboardToolStripMenuItem, Me.RecordWithAMIDIKeyboardToolStripMenuItem, Me.ToolStripSeparator1, Me.NoteSnapToolStripMenuItem, Me.DevicesToolStripMenuItem1})
        Me.InstRecordMenu.Name = "RecordMenu"
        Me.InstRecordMenu.Size = New System.Drawing.Size(272, 98)
        '
        'RecordWithYourComputerKeyboardToolStripMenuItem
        '
        Me.RecordWithYourComputerKeyboardToolStripMenuItem.Name = "RecordWithYourComputerKeyboardToolStripMenuItem"
        Me.RecordWithYourComputerKeyboardToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.RecordWithYourComputerKeyboardToolStripMenuItem.Text = "Record with your computer &keyboard"
        Me.RecordWithYourComputerKeyboardToolStripMenuItem.ToolTipText = "Start recording on this track from the playhead's current position using your com" & _
            "puter keyboard as a piano."
        '
        'RecordWithAMIDIKeyboardToolStripMenuItem
        '
        Me.RecordWithAMIDIKeyboardToolStripMenuItem.Name = "RecordWithAMIDIKeyboardToolStripMenuItem"
        Me.RecordWithAMIDIKeyboardToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.RecordWithAMIDIKeyboardToolStripMenuItem.Text = "Record with a &MIDI keyboard"
        Me.RecordWithAMIDIKeyboardToolStripMenuItem.ToolTipText = "Start recording on this track from the playhead's position using an external MIDI" & _
            " keyboard."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(268, 6)
        '
        'NoteSnapToolStripMenuItem
        '
        Me.NoteSnapToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SixteenthToolStripMenuItem, Me.EighthToolStripMenuItem, Me.QuarterToolStripMenuItem, Me.HalfToolStripMenuItem, Me.WholeToolStripMenuItem})
        Me.NoteSnapToolStripMenuItem.Name = "NoteSnapToolStripMenuItem"
        Me.NoteSnapToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.NoteSnapToolStripMenuItem.Text = "Snap to the Nearest"
        '
        'SixteenthToolStripMenuItem
        '
        Me.SixteenthToolStripMenuItem.AutoToolTip = True
        Me.SixteenthToolStripMenuItem.Checked = True
        Me.SixteenthToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SixteenthToolStripMenuItem.Name = "SixteenthToolStripMenuItem"
        Me.SixteenthToolStripMenuItem.Size = New System.Drawing.Size(97, 22)
        Me.SixteenthToolStripMenuItem.Tag = "0.0625"
        Me.SixteenthToolStripMenuItem.Text = "1/16"
        '
        'EighthToolStripMenuItem
        '
        Me.EighthToolStripMenuItem.AutoToolTip = True
        Me.EighthToolStripMenuItem.Name = "EighthToolStripMenuItem"
        Me.EighthToolStripMenuItem.Size = New System.Drawing.Size(97, 22)
        Me.EighthToolStripMenuItem.Tag = "0.125"
        Me.EighthToolStripMenuItem.Text = "1/8"
        '
        'QuarterToolStripMenuItem
        '
        Me.QuarterToolStripMenuItem.AutoToolTip = True
        Me.QuarterToolStripMenuItem.Name = "QuarterToolStripMenuItem"
        Me.QuarterToolStripMenuItem.Size = New System.Drawing.Size(97, 22)
        Me.QuarterToolStripMenuItem.Tag = "0.25"
        Me.QuarterToolStripMenuItem.Text = "1/4"
        '
        'HalfToolStripMenuItem
        '
        Me.HalfToolStripMenuItem.AutoToolTip = True
        Me.HalfToolStripMenuItem.Name = "HalfToolStripMenuItem"
        Me.HalfToolStripMenuItem.Size = New System.Drawing.Size(97, 22)
        Me.HalfToolStripMenuItem.Tag = "0.5"
        Me.HalfToolStripMenuItem.Text = "1/2"
        '
        'WholeToolStripMenuItem
        '
        Me.WholeToolStripMenuItem.AutoToolTip = True
        Me.WholeToolStripMenuItem.Name = "WholeToolStripMenuItem"
        Me.WholeToolStripMenuItem.Size = New System.Drawing.Size(97, 22)
        Me.WholeToolStripMenuItem.Tag = "1"
        Me.WholeToolStripMenuItem.Text = "1"
        '
        'DevicesToolStripMenuItem1
        '
        Me.DevicesToolStripMenuItem1.Name = "DevicesToolStripMenuItem1"
        Me.DevicesToolStripMenuItem1.Size = New System.Drawing.Size(271, 22)
        Me.DevicesToolStripMenuItem1.Text = "&Devices..."
        '
        'AudioRecordMenu
        '
        Me.AudioRecordMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AudioRecordToolStripMenuItem, Me.ToolStripSeparator2, Me.DevicesToolStripMenuItem2})
        Me.AudioRecordMenu.Name = "AudioRecordMenu"
        Me.AudioRecordMenu.Size = New System.Drawing.Size(124, 54)
        '
        'AudioRecordToolStripMenuItem
        '
        Me.AudioRecordToolStripMenuItem.Name = "AudioRecordToolStripMenuItem"
        Me.AudioRecordToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.AudioRecordToolStripMenuItem.Text = "&Record"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(120, 6)
        '
        'DevicesToolStripMenuItem2
        '
        Me.DevicesToolStripMenuItem2.Name = "DevicesToolStripMenuItem2"
        Me.DevicesToolStripMenuItem2.Size = New System.Drawing.Size(123, 22)
        Me.DevicesToolStripMenuItem2.Text = "&Devices..."
        '
        'TrackMenu
        '
        Me.TrackMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeIconToolStripMenuItem, Me.RenameToolStripMenuItem, Me.ToolStripSeparator3, Me.CutTrackToolStripMenuItem, Me.CopyToolStripMenuItem, Me.DeleteTrackToolStripMenuItem})
        Me.TrackMenu.Name = "TrackMenu"
        Me.TrackMenu.Size = New System.Drawing.Size(153, 142)
        '
        'ChangeIconToolStripMenuItem
        '
        Me.ChangeIconToolStripMenuItem.Name = "ChangeIconToolStripMenuItem"
        Me.ChangeIconToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ChangeIconToolStripMenuItem.Text = "Change &Icon"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(149, 6)
        '
        'DeleteTrackToolStripMenuItem
        '
        Me.DeleteTrackToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.DeleteTrackToolStripMenuItem.Name = "DeleteTrackToolStripMenuItem"
        Me.DeleteTrackToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DeleteTrackToolStripMenuItem.Text = "&Delete Track(s)"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.RenameToolStripMenuItem.Text = "&Rename..."
        '
        'MasterTimelineSelectMenu
        '
        Me.MasterTimelineSelectMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MasterVolumeToolStripMenuItem, Me.MasterPanToolStripMenuItem})
        Me.MasterTimelineSelectMenu.Name = "MasterTimelineSelectMenu"
        Me.MasterTimelineSelectMenu.Size = New System.Drawing.Size(155, 48)
        '
        'MasterVolumeToolStripMenuItem
        '
        Me.MasterVolumeToolStripMenuItem.Checked = True
        Me.MasterVolumeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MasterVolumeToolStripMenuItem.Name = "MasterVolumeToolStripMenuItem"
        Me.MasterVolumeToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.MasterVolumeToolStripMenuItem.Text = "Master &Volume"
        '
        'MasterPanToolStripMenuItem
        '
        Me.MasterPanToolStripMenuItem.Name = "MasterPanToolStripMenuItem"
        Me.MasterPanToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.MasterPanToolStripMenuItem.Text = "Master &Pan"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.copy_16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy Track"
        '
        'CutTrackToolStripMenuItem
        '
        Me.CutTrackToolStripMenuItem.Image = My.Resources.Resources.cut_16
        Me.CutTrackToolStripMenuItem.Name = "CutTrackToolStripMenuItem"
        Me.CutTrackToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CutTrackToolStripMenuItem.Text = "&Cut Track"
        '
        'TrackHeadingView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "TrackHeadingView"
        Me.TimelineSelectMenu.ResumeLayout(False)
        Me.InstRecordMenu.ResumeLayout(False)
        Me.AudioRecordMenu.ResumeLayout(False)
        Me.TrackMenu.ResumeLayout(False)
        Me.MasterTimelineSelectMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimelineSelectMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents VolumeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstRecordMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RecordWithYourComputerKeyboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecordWithAMIDIKeyboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NoteSnapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixteenthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EighthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuarterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HalfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WholeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DevicesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AudioRecordMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AudioRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DevicesToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ttpTracks As System.Windows.Forms.ToolTip
    Friend WithEvents TrackMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteTrackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeIconToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MasterTimelineSelectMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MasterVolumeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MasterPanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutTrackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
