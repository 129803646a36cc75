Imports ZMaestro
Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle

Partial Public Class MainForm
    Inherits GraphiteForm

    ''' <summary>
    ''' Plays the project from the position shown on the time slider, with the soloed tracks alone
    ''' when there are any (the audio export sets the player's solo to its own option). Does
    ''' nothing while playing.
    ''' </summary>
    Public Sub StartPlayback()
        If Project Is Nothing OrElse player.Playing Then Exit Sub
        player.Project = Project
        player.AllowTrackSolo = True
        player.PlayPosition = timSlider.CurrentPosition
        player.Play()
        playControls.PlayButton.Checked = True
    End Sub

    ''' <summary>
    ''' Stops playback where it is and sets fast forward back to normal speed.
    ''' </summary>
    Public Sub StopPlayback()
        If player.Playing Then player.Stop()
        player.Frequency = 1
        playControls.PlayButton.Checked = False
    End Sub

    ''' <summary>
    ''' Opens the MIDI input device named in the settings, or none when the name is empty or no
    ''' device of that name exists.
    ''' </summary>
    Public Sub UpdateMidiIn()
        If _midiInDev IsNot Nothing Then
            _midiInDev.Stop()
            _midiInDev.Dispose()
            _midiInDev = Nothing
        End If
        _midiInAvailable = False
        If My.Settings.MIDIInDevice = "" Then Exit Sub
        For i As Integer = 0 To ZAudio.Midi.MidiIn.NumberOfDevices - 1
            If ZAudio.Midi.MidiIn.DeviceInfo(i).ProductName = My.Settings.MIDIInDevice Then
                Try
                    _midiInDev = New ZAudio.Midi.MidiIn(i)
                    _midiInDev.Start()
                    _midiInAvailable = True
                Catch ex As Exception
                    _midiInDev = Nothing
                End Try
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The open MIDI input device, or Nothing when none is open.
    ''' </summary>
    Public ReadOnly Property MidiIn() As ZAudio.Midi.MidiIn
        Get
            Return If(_midiInAvailable, _midiInDev, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Notes played on the MIDI input sound through the preview synthesizer with the instrument of
    ''' the first selected MIDI track.
    ''' </summary>
    Private Sub _midiInDev_MessageReceived(ByVal sender As Object, ByVal e As NAudio.Midi.MidiInMessageEventArgs) Handles _midiInDev.MessageReceived
        If Not FluidSynthPlayBack.Engaged OrElse Project Is Nothing Then Exit Sub
        Dim status As Integer = e.RawMessage And &HF0
        If status <> &H90 AndAlso status <> &H80 Then Exit Sub
        For Each t As Track In Project.Tracks
            If t.Selection.IsSelected AndAlso (t.Type = TrackPartType.MIDI OrElse t.Type = TrackPartType.MIDIDrum) Then
                Dim mt As MIDITrack = CType(t, MIDITrack)
                Const ch As Integer = 1
                Dim key As Integer = (e.RawMessage >> 8) And &H7F
                Dim vel As Integer = (e.RawMessage >> 16) And &H7F
                If status = &H90 AndAlso vel > 0 Then
                    FluidSynthPlayBack.Synthesizer.ProgChange(ch, mt.InstrumentCode, mt.InstrumentBank, Project.SoundFonts.IndexOf(mt.SoundFont) + 1)
                    FluidSynthPlayBack.Synthesizer.NoteOn(ch, key, vel)
                Else
                    FluidSynthPlayBack.Synthesizer.NoteOff(ch, key)
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the bottom panel at the height stored in the settings.
    ''' </summary>
    Public Sub UnCollapseBottom()
        If My.Settings.BottomPanelHeight > 0 Then BottomPanel.Height = My.Settings.BottomPanelHeight
    End Sub

    ''' <summary>
    ''' Enables cut, copy and paste for the control that has the focus.
    ''' </summary>
    Public Sub ClipboardChanged()
        Dim canCut, canCopy, canPaste As Boolean
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                canCopy = trkView.CanCutCopy()
                canCut = canCopy
                canPaste = trkView.CanPaste()
            Case UIEvents.ControlFocusedEnum.AudioEditor
                canCopy = audEditor.audEdit.CanCopy()
                canCut = audEditor.audEdit.CanCut()
                canPaste = audEditor.audEdit.CanPaste() AndAlso audEditor.audEdit.Part IsNot Nothing
        End Select
        If [ReadOnly] Then
            canCut = False
            canPaste = False
        End If
        CutToolStripMenuItem.Enabled = canCut
        CutToolStripButton.Enabled = canCut
        CopyToolStripMenuItem.Enabled = canCopy
        CopyToolStripButton.Enabled = canCopy
        PasteToolStripMenuItem.Enabled = canPaste
        PasteToolStripButton.Enabled = canPaste
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click, CutToolStripButton.Click
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                trkView.Cut()
            Case UIEvents.ControlFocusedEnum.AudioEditor
                audEditor.audEdit.Cut()
        End Select
        ClipboardChanged()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click, CopyToolStripButton.Click
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                trkView.Copy()
            Case UIEvents.ControlFocusedEnum.AudioEditor
                audEditor.audEdit.Copy()
        End Select
        ClipboardChanged()
    End Sub

    ''' <summary>
    ''' A part is pasted at the play position into the first selected track.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click, PasteToolStripButton.Click
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                For Each t As Track In Project.Tracks
                    If t.Selection.IsSelected Then
                        trkView.Paste(trkView.CurrentPosition, t)
                        Exit For
                    End If
                Next
            Case UIEvents.ControlFocusedEnum.AudioEditor
                audEditor.audEdit.PasteToolStripMenuItem.PerformClick()
        End Select
        ClipboardChanged()
    End Sub

    Private Function CanPasteTrack() As Boolean
        Return Clipboard.ContainsData("Z-MaestroTrack")
    End Function

    ''' <summary>
    ''' Pastes a copy of the track on the clipboard at the end of the project; ProjectMenu_Opening
    ''' offers it only for such a track and an editable project. The limit of new tracks applies.
    ''' </summary>
    Private Sub PasteTrackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteTrackToolStripMenuItem.Click
        If Not AssemblyDigest.DigestMatches() AndAlso Project.Tracks.Count >= 3 Then
            MessageBox.Show(My.Resources.LiteTrackMessage, My.Resources.LiteCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim t As Track = CType(CType(Clipboard.GetData("Z-MaestroTrack"), Track).Clone(), Track)
        UndoRedo.SaveUndo(Project, "Paste Track")
        Project.Tracks.Add(t)
        trkHeading.Invalidate()
        trkView.Invalidate()
    End Sub

    ''' <summary>
    ''' Keeps the time slider and the track headings in line with the scrolled track view.
    ''' </summary>
    Private Sub Mover()
        ' Only changes are applied: each assignment repaints, and Mover runs on every invalidation.
        Dim offset As Integer = -Math.Abs(trkView.AutoScrollPosition.X)
        If timSlider.ScrolledOffset <> offset Then timSlider.ScrolledOffset = offset
        timSlider.UnitSize = trkView.MeasureSize
        ' Zooming with the wheel moves the zoom bar too.
        If zomBar.Value <> trkView.MeasureSize Then zomBar.Value = trkView.MeasureSize
        Dim start As Integer = trkView.AutoScrollPosition.Y + trkView.TrackStart
        If trkHeading.TrackStart <> start Then trkHeading.TrackStart = start
    End Sub

    Private Sub trkView_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkView.Scroll, trkView.Resize, ViewPanel.Resize, Me.Resize
        Mover()
    End Sub

    Private Sub zomBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zomBar.ValueChanged
        trkView.MeasureSize = zomBar.Value
        Mover()
        trkView.Invalidate()
    End Sub

    ''' <summary>
    ''' The heading grows by the mixer's width while the mixer is shown.
    ''' </summary>
    Private Sub trkHeading_ShowMixerChanged(ByVal sender As Object) Handles trkHeading.ShowMixerChanged
        TopSplitContainer.SplitterDistance += If(trkHeading.ShowMixer, MixerWidth, -MixerWidth)
    End Sub
    Private Const MixerWidth As Integer = 150

    Private _placing As Boolean
    ''' <summary>
    ''' A click or drag on the time slider moves the play position while stopped.
    ''' </summary>
    Private Sub timSlider_PlacementChanged(ByVal sender As Object) Handles timSlider.PlacementChanged
        If _placing OrElse UIEvents.IsPlaying() Then Exit Sub
        _placing = True
        player.PlayPosition = timSlider.CurrentPosition
        SetPosition(timSlider.CurrentPosition)
        _placing = False
    End Sub

    Private Sub timSlider_PositionDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles timSlider.PositionDragStart
        ' Playback stops for the drag and starts again at its end only if it was running.
        If UIEvents.IsPlaying() Then
            resumeAfterDrag = True
            StopPlayback()
        End If
    End Sub

    Private Sub timSlider_PositionDragEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles timSlider.PositionDragEnd
        If resumeAfterDrag Then
            StartPlayback()
            resumeAfterDrag = False
        End If
    End Sub

    Private Sub playControls_SwitchToEditEvent() Handles playControls.SwitchToEditEvent
        If Not EditorToolStripMenuItem.Checked Then EditorToolStripMenuItem.PerformClick()
    End Sub

    Private Sub playControls_SwitchToLibraryEvent() Handles playControls.SwitchToLibraryEvent
        If Not LibraryToolStripMenuItem.Checked Then LibraryToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' A track that enters record mode gets a recorder in the bottom panel, which is shown.
    ''' </summary>
    Private Sub OnRecordModeEnter(ByVal t As Track)
        StopPlayback()
        recordView.AddTrack(t)
        UnCollapseBottom()
        SetSelectedControl(recordView)
        playControls.RecordMode = True
        trkView.SpecialMode = TrackView.SpecialModeEnum.Recording
    End Sub

    ''' <summary>
    ''' Without a track, every track leaves record mode.
    ''' </summary>
    Private Sub OnRecordModeLeave(ByVal t As Track)
        If t IsNot Nothing Then recordView.RemoveTrack(t)
        If t Is Nothing OrElse Not UIEvents.IsRecording Then
            playControls.RecordMode = False
            trkView.SpecialMode = TrackView.SpecialModeEnum.None
            If Project IsNot Nothing AndAlso Project.Tracks.Count > 0 Then SetSelectedControl(rollEditor)
        End If
        trkHeading.Invalidate()
        trkView.Invalidate()
    End Sub

    ''' <summary>
    ''' One project file dropped on the window, its menu or its tool strips is opened, as on the
    ''' track view.
    ''' </summary>
    Private Function DroppedProject(ByVal e As DragEventArgs) As String
        Dim files = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If files IsNot Nothing AndAlso files.Length = 1 AndAlso files(0).ToLower.EndsWith(".zmm") Then Return files(0)
        Return Nothing
    End Function

    Private Sub MainForm_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragEnter, mnuMain.DragEnter, tlsMain.DragEnter, tlsTrack.DragEnter, tlsPart.DragEnter, tlsAudio.DragEnter
        e.Effect = If(DroppedProject(e) Is Nothing, DragDropEffects.None, DragDropEffects.Copy)
    End Sub

    Private Sub MainForm_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop, mnuMain.DragDrop, tlsMain.DragDrop, tlsTrack.DragDrop, tlsPart.DragDrop, tlsAudio.DragDrop
        Dim file As String = DroppedProject(e)
        If file IsNot Nothing Then AskOpen(file)
    End Sub

    ''' <summary>
    ''' Opens the preview synthesizer with the default SoundFont. Runs on a pool thread.
    ''' </summary>
    Private Sub InitializeAudioInBackground(ByVal state As Object)
        Try
            FluidSynthPlayBack.Open()
            If IO.File.Exists(defSF) Then FluidSynthPlayBack.LoadSoundFont(defSF)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mono's ToolStripPanel lays every strip in one row of its own height, which hides the menu
    ''' under the tool strips. There the menu and a flowing row of tool strips sit above the content.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
        Dim strips As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True, .Margin = Padding.Empty}
        For Each ts As ToolStrip In {tlsMain, tlsTrack, tlsPart, tlsAudio}
            strips.Controls.Add(ts)
        Next
        mnuMain.Dock = DockStyle.Top
        MainToolStripContainer.ContentPanel.Controls.Add(strips)
        MainToolStripContainer.ContentPanel.Controls.Add(mnuMain)
    End Sub

    ''' <summary>
    ''' Editors call Refresh on the form to repaint every view. Mono's Refresh repaints the form's
    ''' direct children only, so the views deeper in are invalidated here.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        For Each c As Control In New Control() {trkHeading, trkView, timSlider, rollEditor, drumEditor, audEditor.audEdit}
            c.Invalidate()
        Next
    End Sub

End Class
