' Handles drops, key presses and mouse clicks that edit the project shown in the track view.
' Dropped files either open a project or import an audio part, and dropped part-library entries
' add a part to a matching track or to a new one. Dragging over the view previews the library part
' through the shared DragPart field; OnDragDrop and OnDragLeave clear that preview. OnMouseClick
' records the last click so IsDoubleClicking can compare the next press against it.
' TimelineMouseDown and SplitPartMouseDown act on a press at a point and set the drg* drag state
' or change parts, taking an undo snapshot before each change.
Imports System.ComponentModel
Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestro.PartLibraries
Imports ZSpeed
Imports Timeline = ZMaestro.DOM.Timeline

Partial Public Class TrackView
    Inherits EditorBase

    ''' <summary>
    ''' Completes a drop of a file or a part-library entry at the drop point, stopping playback
    ''' first and clearing the drag preview.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)

        ' DragEventArgs coordinates are screen coordinates; subtracting AutoScrollPosition (zero
        ' or negative when scrolled) before PointToClient yields a point in scrolled content
        ' space, the same space used by GetTrackFromY and GetPartFromPoint.
        Dim x As Integer = e.X - AutoScrollPosition.X
        Dim y As Integer = e.Y

        Dim p As Point = New Point(x, y - AutoScrollPosition.Y)
        p = PointToClient(p)

        ' The drop replaces the preview part shown during OnDragOver, so the preview is cleared
        ' before the real part is added.
        DragPart = Nothing

        MainForm.StopPlayback()

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim filenames As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Only a single dropped file is acted on; a .zmm file is handed to MainForm to open,
            ' and anything else is treated as an audio file to import.
            If filenames IsNot Nothing AndAlso filenames.Length = 1 Then
                If filenames(0).ToLower.EndsWith(".zmm") Then
                    MainForm.AskOpen(filenames(0))
                Else
                    Dim t As Track = GetTrackFromY(p.Y)
                    ' Over an existing track the drop is abandoned unless it is an audio track
                    ' with no part under the drop point; over empty space below the tracks a new
                    ' audio track is created further down.
                    If [ReadOnly] OrElse t IsNot Nothing Then
                        If t.Type <> TrackPartType.Audio Then
                            Return
                        End If

                        'See if there's a part already located here.
                        If GetPartFromPoint(New Point(p.X, p.Y)) IsNot Nothing Then
                            Return
                        End If
                    End If

                    ' Brings the owning form forward before it is passed as owner of the modal
                    ' progress window.
                    FindForm.Activate()

                    Const s As String = "Importing Audio"
                    ' The import runs through ProgressForm with the file name as argument; a
                    ' Nothing result ends the drop with nothing changed, and an error is reported
                    ' to the user instead.
                    Dim result As ComponentModel.RunWorkerCompletedEventArgs = ProgressForm.DoWork(s, AddressOf ImportAudioWork, filenames(0), True, FindForm)

                    If result Is Nothing Then
                        Return
                    End If

                    If result.Error IsNot Nothing Then
                        MessageBox.Show("The audio file could not be imported. " & result.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    Dim part As AudioPart = CType(result.Result, AudioPart)
                    part.Name = IO.Path.GetFileNameWithoutExtension(filenames(0))
                    part.Start = p.X / MeasureSize
                    ' A placeholder length; SetPartValues below sets the length derived from the
                    ' audio's sample count.
                    part.Length = 0.0625
                    part.OriginalFile = filenames(0)

                    ' The snapshot is taken before the track and part are added, so undoing
                    ' restores the project without either.
                    UndoRedo.SaveUndo(MainForm.Project, "Import Audio Part")

                    If t Is Nothing Then
                        t = New AudioTrack
                        Project.Tracks.Add(t)
                    End If

                    t.Parts.Add(part)

                    ' Audio duration in seconds times Project.Tempo / 60 / 4 gives the length in
                    ' Start's units; e.g. 441000 samples at 44100 Hz is 10 s, and at tempo 120
                    ' that is 10 * 0.5 = 5.
                    SetPartValues(part.Start, Project.Tempo / 60 / 4 * (part.ReadOnlyChannel(0).Count / part.Format.nSamplesPerSec), part.Repeats, t, part)

                    Refresh()

                    ' The properties dialog opens for the new part only when the ShowPartProps
                    ' setting is on.
                    If My.Settings.ShowPartProps Then
                        PartPropertiesForm.Part = part
                        PartPropertiesForm.ShowDialog(FindForm)
                    End If

                    Refresh()
                End If
            End If
        ElseIf Not [ReadOnly] AndAlso e.Data.GetDataPresent(GetType(Library)) Then
            ' Works on a clone so the transposition and start position below are applied to it and
            ' not to the object carried by the drag data.
            Dim l As Library = CType(CType(e.Data.GetData(GetType(Library)), Library).Clone, Library)
            ' Moves the library part from the library entry's key into the project's key.
            l.Part.Transpose(l.Key, Project.Key)

            ' A drop below the last track creates a new track whose kind matches the part; MIDI
            ' tracks take their instrument code and icon from the entry's default MIDI code.
            If p.Y > GetTracksHeight() Then
                Dim t As Track = Nothing
                Select Case l.Part.Type
                    Case TrackPartType.MIDI
                        Dim tMidi As New MIDITrack
                        tMidi.InstrumentCode = Instruments.Instruments(l.DefaultMIDICode).MIDICode
                        t = tMidi
                        t.Icon = Instruments.Instruments(l.DefaultMIDICode).Icon
                    Case TrackPartType.Audio
                        Dim tAudio As New AudioTrack
                        t = tAudio
                        t.Icon = InstrumentIcon.Audio
                    Case TrackPartType.MIDIDrum
                        Dim tDrum As New MIDIDrumTrack
                        t = tDrum
                        t.Icon = InstrumentIcon.Drum
                End Select

                ' The snapshot is taken before the part and track are added, so undo removes both.
                UndoRedo.SaveUndo(Project, "Insert Part from Part Library")

                UnselectAll()
                l.Part.Selection.IsSelected = True
                ' Snaps the start to the grid: with MeasureSize 100 and increment 0.25, x = 130
                ' gives 130 / 25 = 5.2, rounded to 5, times 0.25 = 1.25.
                l.Part.Start = Math.Round(p.X / (MeasureSize * GetIncrement())) * GetIncrement()

                t.Parts.Add(l.Part)

                Project.Tracks.Add(t)
            Else
                ' A drop over an existing track accepts the part only when its type matches the
                ' track type; otherwise a warning is shown and nothing changes.
                Dim index As Integer = Project.Tracks.IndexOf(GetTrackFromY(p.Y))
                Select Case Project.Tracks(index).Type
                    Case TrackPartType.MIDI
                        If l.Part.Type = TrackPartType.MIDI Then
                            UndoRedo.SaveUndo(Project, "Insert Part from Part Library")

                            UnselectAll()
                            l.Part.Selection.IsSelected = True
                            l.Part.Start = Math.Round(p.X / (MeasureSize * GetIncrement())) * GetIncrement()

                            Project.Tracks(index).Parts.Add(l.Part)
                        Else
                            MessageBox.Show("You can't add an audio or drum part to an instrument track.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Case TrackPartType.Audio
                        If l.Part.Type = TrackPartType.Audio Then
                            UndoRedo.SaveUndo(Project, "Insert Part from Part Library")

                            UnselectAll()
                            l.Part.Selection.IsSelected = True
                            l.Part.Start = Math.Round(p.X / (MeasureSize * GetIncrement())) * GetIncrement()

                            Project.Tracks(index).Parts.Add(l.Part)
                        Else
                            MessageBox.Show("You can't add an instrument or drum part to an audio track.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Case TrackPartType.MIDIDrum
                        If l.Part.Type = TrackPartType.MIDIDrum Then
                            UndoRedo.SaveUndo(Project, "Insert Part from Part Library")

                            UnselectAll()
                            l.Part.Selection.IsSelected = True
                            l.Part.Start = Math.Round(p.X / (MeasureSize * GetIncrement())) * GetIncrement()

                            Project.Tracks(index).Parts.Add(l.Part)
                        Else
                            MessageBox.Show("You can't add an audio or instrument part to a drum track.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                End Select
            End If

            FindForm.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets the drag effect and, for part-library entries, moves a live preview of the part under
    ''' the pointer.
    ''' </summary>
    Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
        MyBase.OnDragOver(drgevent)

        ' Converts to scrolled content coordinates exactly as OnDragDrop does, so preview and drop
        ' agree on position.
        Dim x As Integer = drgevent.X - AutoScrollPosition.X
        Dim y As Integer = drgevent.Y

        Dim p As New Point(x, y - AutoScrollPosition.Y)
        p = PointToClient(p)

        If Not [ReadOnly] AndAlso drgevent.Data.GetDataPresent(GetType(Library)) = True Then
            ' Scrolls the view when the pointer nears an edge so off-screen positions can be
            ' reached while dragging.
            If ShouldScroll(p) Then
                ScrollWithMouse(p)
            End If

            ' Copy is preferred over Move; if the source allows neither, the drag is refused and
            ' no preview is shown.
            If (drgevent.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                drgevent.Effect = DragDropEffects.Copy
            ElseIf (drgevent.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
                drgevent.Effect = DragDropEffects.Move
            Else
                drgevent.Effect = DragDropEffects.None
                Exit Sub
            End If

            ' The preview part is fetched once per drag; any failure reading the drag data leaves
            ' DragPart as Nothing and the preview is skipped.
            If DragPart Is Nothing Then
                Try
                    Dim dragLib As Library = CType(drgevent.Data.GetData(GetType(Library)), Library)
                    DragPart = dragLib.Part
                    DragPart.Selection.IsSelected = True
                Catch ex As Exception

                End Try
            End If

            If DragPart IsNot Nothing Then
                ' The preview start is not snapped to the grid, unlike the start set on drop.
                DragPart.Start = p.X / MeasureSize

                Dim t As Track = GetTrackFromY(p.Y)
                ' The drop is refused over a track of a different type or where PartPositionPoss
                ' rejects the position; over empty space it stays allowed because a new track is
                ' created there.
                If t IsNot Nothing AndAlso (t.Type <> DragPart.Type OrElse PartPositionPoss(DragPart.Start, DragPart.Length, DragPart.Repeats, t, Nothing) = False) Then
                    drgevent.Effect = DragDropEffects.None
                End If
            End If

            Refresh()
        ElseIf drgevent.Data.GetDataPresent(DataFormats.FileDrop) Then
            'Called if dragging from outside to place AUDIO FILES
            Dim filenames As String() = CType(drgevent.Data.GetData(DataFormats.FileDrop), String())
            ' The rules here mirror OnDragDrop: one file only, a .zmm project is always accepted,
            ' and audio is accepted over empty space or over a free spot on an audio track.
            If filenames Is Nothing OrElse filenames.Length <> 1 Then
                drgevent.Effect = DragDropEffects.None
            ElseIf filenames(0).ToLower.EndsWith(".zmm") Then
                drgevent.Effect = DragDropEffects.Copy
            Else
                If [ReadOnly] = False Then
                    Dim t As Track = GetTrackFromY(p.Y)

                    If t IsNot Nothing AndAlso t.Type = TrackPartType.Audio Then
                        'See if there's a part already located here.
                        If GetPartFromPoint(New Point(p.X, p.Y)) IsNot Nothing Then
                            drgevent.Effect = DragDropEffects.None
                            Exit Sub
                        End If

                        'No existing part
                        drgevent.Effect = DragDropEffects.Copy
                    ElseIf t IsNot Nothing Then
                        'The track is a MIDI track
                        drgevent.Effect = DragDropEffects.None
                    Else
                        'The track doesn't exist
                        drgevent.Effect = DragDropEffects.Copy
                    End If
                Else
                    ' A read-only view accepts no audio import.
                    drgevent.Effect = DragDropEffects.None
                End If
            End If
        Else
            ' Any other data format is refused.
            drgevent.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Clears the preview part when the drag leaves without dropping, and repaints to remove it.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)

        DragPart = Nothing
        Refresh()
    End Sub

    ''' <summary>
    ''' Delete or Backspace removes every selected part in all tracks and the selected events of
    ''' each track's open timeline, when not read-only and no special mode is active.
    ''' </summary>
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)

        If [ReadOnly] Then Exit Sub

        If (e.KeyData = Keys.Delete Or e.KeyData = Keys.Back) AndAlso Project IsNot Nothing AndAlso SpecialMode = SpecialModeEnum.None Then
            ' With neither a part nor a point of an open timeline selected, nothing is deleted and
            ' no undo snapshot is taken.
            Dim part As Part = GetFirstSelectedPart()
            If part Is Nothing AndAlso Not Project.Tracks.Any(Function(t) t.GetTimelines.Any(Function(ti) ti.Enabled AndAlso ti.Type = t.Selection.TimelineOpen AndAlso ti.Timeline.Any(Function(ev) ev.Selection.IsSelected))) Then
                Exit Sub
            End If

            ' One snapshot covers all the deletions below, so a single undo restores them
            ' together.
            UndoRedo.SaveUndo(Project, "Delete Part(s)")

            For Each track As Track In Project.Tracks
                'Delete parts
                Dim temp As New List(Of Part)
                For Each p As Part In track.Parts
                    If p.Selection.IsSelected = True Then
                        temp.Add(p)
                    End If
                Next
                For Each p As Part In temp
                    track.Parts.Remove(p)
                Next

                'Delete timeline events
                For Each tInfo As TimelineInfo In track.GetTimelines()
                    ' Only events of the enabled timeline that the track currently has open are
                    ' deleted; selected events in closed timelines stay.
                    If tInfo.Enabled AndAlso tInfo.Type = track.Selection.TimelineOpen Then
                        'One of the timelines was open
                        Dim tTemp As New List(Of TimelineEvent)
                        For Each tEvent As TimelineEvent In tInfo.Timeline
                            If tEvent.Selection.IsSelected = True Then
                                tTemp.Add(tEvent)
                            End If
                        Next
                        For Each tEvent As TimelineEvent In tTemp
                            tInfo.Timeline.Remove(tEvent)
                        Next
                    End If
                Next
            Next

            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Records the time and scroll-adjusted position of each click for IsDoubleClicking.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)

        'Fix mouse position
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)

        _lastClickTime = DateTime.Now
        _lastClick = e
    End Sub

    ''' <summary>
    ''' True when a left press comes within the system double-click time and the system double-click
    ''' rectangle of the last recorded click, and double-click creation is enabled in settings and
    ''' allowed by _canDoubleClick. e should be scroll-adjusted like the stored click.
    ''' </summary>
    Protected Function IsDoubleClicking(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If My.Settings.DoubleClickCreate AndAlso _canDoubleClick AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Dim t As TimeSpan = DateTime.Now - _lastClickTime
            Dim wait As New TimeSpan(0, 0, 0, 0, SystemInformation.DoubleClickTime)
            If t < wait Then
                ' Each axis is checked separately, so a press 4 px right and 4 px down passes if
                ' DoubleClickSize is at least 4 by 4.
                If Math.Abs(e.X - _lastClick.X) <= SystemInformation.DoubleClickSize.Width AndAlso Math.Abs(e.Y - _lastClick.Y) <= SystemInformation.DoubleClickSize.Height Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Handles a press on a timeline; without isEdit it selects or starts dragging events, opens
    ''' the fade menu or starts a box selection, and with isEdit it adds or deletes an event at the
    ''' snapped point. Every path returns True.
    ''' </summary>
    Protected Function TimelineMouseDown(ByVal correctTimeline As Timeline, ByVal e As MouseEventArgs, ByVal isEdit As Boolean) As Boolean
        If Not isEdit Then
            SyncLock correctTimeline
                For Each tevent As TimelineEvent In correctTimeline
                    ' Each event is hit-tested on its rectangle grown by 6 px on every side,
                    ' making small markers easier to grab.
                    Dim rec As Rectangle = Rectangle.Inflate(tevent.Selection.Rect, 6, 6)
                    If rec.Contains(e.Location) Then
                        drgTimelineEvents.isDragging = True
                        drgTimelineEvents.selectedTimeline = correctTimeline
                        drgTimelineEvents.startPosition = e.Location

                        ' Pressing an unselected event without Ctrl or Shift replaces the
                        ' selection; with either modifier it is added to the selection.
                        If Not tevent.Selection.IsSelected AndAlso _
                            Control.ModifierKeys <> Keys.Control AndAlso Control.ModifierKeys <> Keys.Shift Then
                            UnselectAllTimelines()
                        End If

                        tevent.Selection.IsSelected = True
                        ' Every selected event records its position and value before the drag, so
                        ' a later move can be applied relative to these starting points.
                        For Each tev2 As TimelineEvent In correctTimeline
                            If tev2.Selection.IsSelected Then
                                tev2.Selection.StartingPoints = New Double() {tev2.Position, tev2.Value}
                            End If
                        Next
                        Refresh()
                        Return True
                    End If
                Next
            End SyncLock

            'Check if they want to add a fade
            For i As Integer = 0 To correctTimeline.Count - 2
                Dim t1 As TimelineEvent = correctTimeline(i)
                Dim t2 As TimelineEvent = correctTimeline(i + 1)

                Dim rec As Rectangle = New Rectangle(0, 0, 24, 16)
                If (t2.Position - t1.Position) * MeasureSize > rec.Width Then
                    rec.Offset(CInt((t1.Position + (t2.Position - t1.Position) / 2) * MeasureSize - (rec.Width / 2)), correctTimeline.Selection.Rect.Bottom - 25 - (rec.Height >> 2) - 3)
                    If rec.Contains(e.Location) Then
                        'The fade menu was clicked
                        PopulateFadeMenu(t2.Value > t1.Value)
                        MyClass.fadeMenuEvent = t1
                        ' AutoScrollPosition is added back to turn the content-space rectangle
                        ' into client coordinates for showing the menu.
                        FadeMenu.Show(Me, New Point(rec.Left + AutoScrollPosition.X, rec.Bottom + AutoScrollPosition.Y))
                        Return True
                    End If
                End If
            Next

            ' A press on no event and no fade button clears the selection and begins a rubber-band
            ' selection from this point.
            UnselectAllTimelines()

            drgSelectTimeline.isDragging = True
            drgSelectTimeline.selectedTimeline = correctTimeline
            drgSelectTimeline.startPosition = e.Location

            Return True
        Else
            ' The value runs from 100 at the timeline's top to 0 at its bottom and is clamped
            ' outside it; with TrackHeight 80, a press 20 px below the top gives 100 - 20 / 80 *
            ' 100 = 75.
            Dim timelineRec As Rectangle = New Rectangle(0, correctTimeline.Selection.Rect.Y, Me.Width, TrackHeight)
            Dim val As Double
            If e.Location.Y < timelineRec.Y Then
                val = 1 * 100
            ElseIf e.Location.Y > timelineRec.Y + timelineRec.Height Then
                val = 0
            Else
                val = 100 - CDbl(e.Location.Y - timelineRec.Y) / timelineRec.Height * 100
            End If
            ' The position is snapped to the grid and clamped at 0, so presses left of the origin
            ' land on position 0.
            Dim pos As Double = CDbl(Math.Round(e.Location.X / (GetIncrement() * MeasureSize)) * GetIncrement())

            If pos < 0 Then pos = 0
            Dim exists As Boolean = False
            SyncLock correctTimeline
                For Each t As TimelineEvent In correctTimeline
                    ' An existing event at the same snapped position blocks adding a new one; it
                    ' is deleted only if the press falls within its grown rectangle, and then all
                    ' selected events go if it is selected, otherwise just that one.
                    If t.Position = pos Then
                        exists = True
                        Dim rect As Rectangle = Rectangle.Inflate(t.Selection.Rect, 6, 6)
                        If rect.Contains(e.Location) Then
                            UndoRedo.SaveUndo(Project, "Delete Timeline Event(s)")
                            If t.Selection.IsSelected Then
                                Dim temp As New List(Of TimelineEvent)
                                For Each t2 As TimelineEvent In correctTimeline
                                    If t2.Selection.IsSelected Then
                                        temp.Add(t2)
                                    End If
                                Next
                                For Each t2 As TimelineEvent In temp
                                    correctTimeline.Remove(t2)
                                Next
                            Else
                                correctTimeline.Remove(t)
                            End If
                            Refresh()
                            Return True
                        End If
                        ' When an event exists at the position but the press missed its marker,
                        ' nothing is added or removed.
                        Exit For
                    End If
                Next
            End SyncLock

            If exists = False Then
                'Add new timeline event
                UndoRedo.SaveUndo(Project, "Add Timeline Event")
                ' The new event becomes the only selection and starts dragging at once, so the
                ' press can move straight on to place it.
                Dim tEvent As New TimelineEvent(pos, val)
                correctTimeline.Add(tEvent)
                UnselectAllTimelines()
                tEvent.Selection.IsSelected = True
                tEvent.Selection.StartingPoints = New Double() {tEvent.Position, tEvent.Value}

                drgTimelineEvents.selectedTimeline = correctTimeline
                drgTimelineEvents.startPosition = e.Location
                drgTimelineEvents.isDragging = True
            End If

            Refresh()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Splits the first MIDI or drum part under the press into two at the nearest grid line, moving
    ''' later notes to a new part on the same track.
    ''' </summary>
    Protected Sub SplitPartMouseDown(ByVal e As MouseEventArgs)
        For Each track As Track In Project.Tracks
            For Each part As Part In track.Parts
                If part.Type = TrackPartType.MIDI OrElse part.Type = TrackPartType.MIDIDrum Then
                    ' Parts no longer than one increment are skipped, as they have no interior
                    ' grid line to split at.
                    If part.Length > CDbl(GetIncrement()) Then
                        Dim rec As New Rectangle(part.Selection.Rect.Location, New Size(CInt(part.Length * MeasureSize), TrackHeight))

                        If rec.Contains(e.Location) Then
                            UndoRedo.SaveUndo(Project, "Split Part")

                            ' The split point is snapped in increments, then moved one increment
                            ' inward if it falls on or outside the part's start or end; then it is
                            ' made relative to the part's start.
                            Dim pos As Double = e.X / MeasureSize / CDbl(GetIncrement())
                            pos = Math.Round(pos)

                            If pos * CDbl(GetIncrement()) <= part.Start Then
                                pos += 1
                            ElseIf pos * CDbl(GetIncrement()) >= part.Start + part.Length Then
                                pos -= 1
                            End If

                            ' With MeasureSize 100, increment 0.25, a part at Start 1 with Length
                            ' 2 and a press at x = 160: 160 / 100 / 0.25 = 6.4, rounded to 6,
                            ' times 0.25 = 1.5, giving offset 0.5.
                            pos *= CDbl(GetIncrement())
                            pos -= part.Start

                            Dim name As String = part.Name
                            If name <> String.Empty Then
                                name &= " 2"
                            End If

                            Dim p As MIDIPart = Nothing
                            If part.Type = TrackPartType.MIDI Then
                                ' The new part begins at the split point and takes the rest of the
                                ' length, with no repeats; in the example it starts at 1.5 with
                                ' length 1.5.
                                p = New MIDIPart(name, part.Start + pos, part.Length - pos, 0)
                            ElseIf part.Type = TrackPartType.MIDIDrum Then
                                p = New MIDIDrumPart(name, part.Start + pos, part.Length - pos, 0)
                            End If

                            p.Selection.IsSelected = True

                            Dim cleared As Boolean = False
                            Dim clearAction As SplitPartDialog.NoteEffectEnum = SplitPartDialog.NoteEffectEnum.Cutoff
                            Dim notesToClear As New Collections.ObjectModel.Collection(Of Note)
                            ' Note starts are relative to their part, so notes starting at or
                            ' after the split move to the new part shifted left by the split
                            ' offset.
                            For Each n As Note In CType(part, MIDIPart).Notes
                                'Check to see if the start is after the split point. If it is, move it to the new part.
                                If n.Start >= pos Then
                                    notesToClear.Add(n)
                                    p.Notes.Add(New Note(n.Start - pos, n.Length, n.Pitch, n.Velocity))
                                ElseIf n.Start + n.Length > pos Then
                                    'Asks what the note effect will be if a note goes past the dividing line.
                                    If cleared = False Then
                                        If SplitPartDialog.ShowDialog(FindForm) = DialogResult.OK Then
                                            clearAction = SplitPartDialog.NoteEffect
                                            cleared = True
                                        Else
                                            Exit Sub
                                        End If
                                    End If

                                    'Depending on what the note effect is, it changes the length of the note.
                                    If clearAction = SplitPartDialog.NoteEffectEnum.Split Then
                                        p.Notes.Add(New Note(0, (n.Start + n.Length) - pos, n.Pitch, n.Velocity))
                                    End If

                                    n.Length = pos - n.Start
                                End If
                            Next

                            'Removes notes from after the split point from the original part.
                            For Each note As Note In notesToClear
                                CType(part, MIDIPart).Notes.Remove(note)
                            Next

                            track.Parts.Add(p)

                            ' The original keeps only the part before the split, and its repeats
                            ' are cleared because the new part continues where it now ends.
                            part.Repeats = 0
                            part.Length = pos

                            ' Only one part is split per press.
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Next
    End Sub

End Class
