Imports ZMaestro.Core
Imports ZMaestro.DOM

Partial Public Class TrackView
    Inherits EditorBase

    ''' <summary>
    ''' A drag saves its undo step at its first change only, so a plain click adds none.
    ''' </summary>
    Private _dragUndoSaved As Boolean

    ''' <summary>
    ''' Pixels on each side of a part's end that grab its length (upper half) or its repeats (lower
    ''' half).
    ''' </summary>
    Private Const EdgeGrip As Integer = 6

    ''' <summary>
    ''' Finds the row at content y, as OnFullPaint lays them out: the open project timeline first,
    ''' then each track with its open timeline below it. Returns the track of the row, or Nothing;
    ''' timeline is the timeline when the row is one.
    ''' </summary>
    Protected Function GetRowFromY(ByVal y As Integer, ByRef timeline As Timeline) As Track
        timeline = Nothing
        Dim top As Integer = 0
        If Project.Selection.TimelineOpen <> TimelineType.None Then
            If y >= 0 AndAlso y < TrackHeight Then
                timeline = If(Project.Selection.TimelineOpen = TimelineType.Volume, Project.VolumeTimeline, Project.PanTimeline)
                Return Nothing
            End If
            top += TrackHeight
        End If
        For Each t As Track In Project.Tracks
            If y >= top AndAlso y < top + TrackHeight Then Return t
            top += TrackHeight
            If t.Selection.TimelineOpen <> TimelineType.None Then
                If y >= top AndAlso y < top + TrackHeight Then
                    timeline = If(t.Selection.TimelineOpen = TimelineType.Volume, t.VolumeTimeline, t.PanTimeline)
                    Return t
                End If
                top += TrackHeight
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True when content point pt grabs the end of part p: near the end of its first pass in the
    ''' upper half to change the length, near the end of its repeats in the lower half to change
    ''' the repeats.
    ''' </summary>
    Protected Function IsOnPartEdge(ByVal p As Part, ByVal pt As Point, ByRef isRep As Boolean) As Boolean
        Dim r As Rectangle = p.Selection.Rect
        If pt.Y < r.Y + r.Height \ 2 Then
            isRep = False
            Return Math.Abs(pt.X - CInt((p.Start + p.Length) * MeasureSize)) <= EdgeGrip
        Else
            isRep = True
            Return Math.Abs(pt.X - CInt((p.Start + p.Length + p.Repeats) * MeasureSize)) <= EdgeGrip
        End If
    End Function

    ''' <summary>
    ''' Snaps a pixel distance to whole grid steps, in measures.
    ''' </summary>
    Private Function SnapDistance(ByVal pixels As Integer) As Double
        Dim inc As Double = CDbl(GetIncrement())
        Return Math.Round(pixels / MeasureSize / inc) * inc
    End Function

    Private Sub SaveDragUndo(ByVal name As String)
        If Not _dragUndoSaved Then
            UndoRedo.SaveUndo(Project, name)
            _dragUndoSaved = True
        End If
    End Sub

    ''' <summary>
    ''' Dispatches a press: the split and merge modes take left clicks; on a timeline row it edits
    ''' control points; on a part it selects it and starts a move, resize or repeat drag, or opens
    ''' the part menu; on an empty track it starts a drag-select, creates a part on a double-click
    ''' or opens the track menu; below the tracks it opens the project menu.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        If Project Is Nothing OrElse e.Button = MouseButtons.Middle Then Exit Sub

        Dim clientPoint As Point = e.Location
        ' From here on e is in content coordinates, as the part and timeline rectangles are.
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)
        _dragUndoSaved = False

        Select Case SpecialMode
            Case SpecialModeEnum.SplitParts
                If e.Button = MouseButtons.Left Then SplitPartMouseDown(e)
                Refresh()
                Exit Sub
            Case SpecialModeEnum.MergeParts
                If e.Button = MouseButtons.Left Then MergePartMouseDown(e)
                Refresh()
                Exit Sub
            Case SpecialModeEnum.Recording
                Exit Sub
        End Select

        Dim adding As Boolean = (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> Keys.None
        Dim timeline As Timeline = Nothing
        Dim track As Track = GetRowFromY(e.Y, timeline)

        ' Right-click adds or deletes a control point; left-click selects, drags or opens the fade
        ' menu.
        If timeline IsNot Nothing Then
            _canDoubleClick = False
            If Not [ReadOnly] AndAlso (e.Button = MouseButtons.Left OrElse e.Button = MouseButtons.Right) Then
                TimelineMouseDown(timeline, e, e.Button = MouseButtons.Right)
                ' An added point saved its own undo step, which covers dragging it.
                If e.Button = MouseButtons.Right Then _dragUndoSaved = True
            End If
            Refresh()
            Exit Sub
        End If

        Dim inc As Double = CDbl(GetIncrement())
        selectedTrack = track
        selectedPosition = Math.Max(0, Math.Floor(e.X / (MeasureSize * inc)) * inc)

        Dim part As Part = GetPartFromPoint(e.Location)
        If part IsNot Nothing Then
            _canDoubleClick = False
            selectedTrack = GetTrackFromPart(part)
            If e.Button = MouseButtons.Left Then
                If adding Then
                    part.Selection.IsSelected = Not part.Selection.IsSelected
                ElseIf Not part.Selection.IsSelected Then
                    UnselectAll()
                    part.Selection.IsSelected = True
                End If
                If Not [ReadOnly] AndAlso part.Selection.IsSelected Then
                    SetStartingPoints()
                    Dim isRep As Boolean
                    If IsOnPartEdge(part, e.Location, isRep) Then
                        drgRepLen.isDragging = True
                        drgRepLen.startingPoint = e.Location
                        drgRepLen.isRep = isRep
                        drgRepLen.part = part
                    Else
                        drgParts.isDragging = True
                        drgParts.startingPoint = e.Location
                    End If
                End If
            ElseIf e.Button = MouseButtons.Right Then
                If Not part.Selection.IsSelected Then
                    UnselectAll()
                    part.Selection.IsSelected = True
                End If
                selectedParts.Clear()
                For Each t As Track In Project.Tracks
                    For Each p As Part In t.Parts
                        If p.Selection.IsSelected Then selectedParts.Add(p)
                    Next
                Next
                ShowPartMenu(part, clientPoint)
            End If
        ElseIf track IsNot Nothing Then
            If e.Button = MouseButtons.Left Then
                If Not [ReadOnly] AndAlso IsDoubleClicking(e) Then
                    _canDoubleClick = False
                    NewPartToolStripMenuItem_Click(Me, EventArgs.Empty)
                    Exit Sub
                End If
                _canDoubleClick = True
                If Not adding Then
                    UnselectAll()
                    ' The clicked track becomes the selected one, where a paste goes.
                    For Each t As Track In Project.Tracks
                        t.Selection.IsSelected = t Is track
                    Next
                End If
                StartDragSelect(e.Location)
            ElseIf e.Button = MouseButtons.Right Then
                _canDoubleClick = False
                For Each item As ToolStripItem In New ToolStripItem() {NewPartToolStripMenuItem, ImportToolStripMenuItem, CutTrackToolStripMenuItem}
                    item.Enabled = Not [ReadOnly]
                Next
                PasteToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso CanPaste()
                TrackMenu.Show(Me, clientPoint)
            End If
        Else
            _canDoubleClick = False
            If e.Button = MouseButtons.Left Then
                If Not adding Then UnselectAll()
                StartDragSelect(e.Location)
            ElseIf e.Button = MouseButtons.Right AndAlso ProjectMenu IsNot Nothing Then
                ProjectMenu.Show(Me, clientPoint)
            End If
        End If

        ' The headings show the track selection, so the whole form is redrawn.
        Dim f As Form = FindForm()
        If f IsNot Nothing Then f.Refresh() Else Refresh()
    End Sub

    Private Sub StartDragSelect(ByVal p As Point)
        drgSelect.isDragSelecting = True
        drgSelect.startingPoint = p
        drgSelect.dragRectangle = New Rectangle(p, Size.Empty)
    End Sub

    ''' <summary>
    ''' Shows the part menu for part, with the items that do not apply to its type, or that edit
    ''' a read-only project, turned off.
    ''' </summary>
    Private Sub ShowPartMenu(ByVal part As Part, ByVal clientPoint As Point)
        Dim isAudio As Boolean = part.Type = TrackPartType.Audio
        Dim isMIDI As Boolean = part.Type = TrackPartType.MIDI OrElse part.Type = TrackPartType.MIDIDrum
        For Each item As ToolStripItem In New ToolStripItem() {TransposeToolStripMenuItem, FitToolStripMenuItem, UpdateToolStripMenuItem, CutToolStripMenuItem, DeleteToolStripMenuItem}
            item.Enabled = Not [ReadOnly]
        Next
        UpdateToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso isAudio
        ExportToAudioFileToolStripMenuItem.Enabled = isAudio
        ExportSpectrogramToolStripMenuItem.Enabled = isAudio
        ExportToMIDIFileToolStripMenuItem.Enabled = isMIDI
        PartMenu.Show(Me, clientPoint)
    End Sub

    ''' <summary>
    ''' Runs the drag that OnMouseDown started, snapping to the grid; without one it updates the
    ''' cursor over part edges and the hover drawing of the special modes and timelines.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Project Is Nothing Then Exit Sub
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)

        If drgParts.isDragging Then
            MovePartsTo(SnapDistance(e.X - drgParts.startingPoint.X))
        ElseIf drgRepLen.isDragging Then
            Dim p As Part = drgRepLen.part
            Dim t As Track = GetTrackFromPart(p)
            Dim delta As Double = SnapDistance(e.X - drgRepLen.startingPoint.X)
            If drgRepLen.isRep Then
                Dim repeats As Double = Math.Max(0, p.Selection.StartingPoints(2) + delta)
                If repeats <> p.Repeats Then
                    SaveDragUndo("Repeat Part")
                    SetPartValues(p.Start, p.Length, repeats, t, p)
                End If
            Else
                Dim length As Double = Math.Max(CDbl(GetIncrement()), p.Selection.StartingPoints(1) + delta)
                If length <> p.Length Then
                    SaveDragUndo("Resize Part")
                    SetPartValues(p.Start, length, p.Repeats, t, p)
                End If
            End If
            Refresh()
        ElseIf drgSelect.isDragSelecting Then
            drgSelect.dragRectangle = RectangleFromPoints(drgSelect.startingPoint, e.Location)
            Dim adding As Boolean = (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> Keys.None
            For Each t As Track In Project.Tracks
                For Each p As Part In t.Parts
                    If drgSelect.dragRectangle.IntersectsWith(p.Selection.Rect) Then
                        p.Selection.IsSelected = True
                    ElseIf Not adding Then
                        p.Selection.IsSelected = False
                    End If
                Next
            Next
            Refresh()
        ElseIf drgTimelineEvents.isDragging Then
            MoveTimelineEvents(drgTimelineEvents.selectedTimeline, SnapDistance(e.X - drgTimelineEvents.startPosition.X), -(e.Y - drgTimelineEvents.startPosition.Y) / 46.0 * 100)
            Refresh()
        ElseIf drgSelectTimeline.isDragging Then
            drgSelectTimeline.dragRectangle = RectangleFromPoints(drgSelectTimeline.startPosition, e.Location)
            SyncLock drgSelectTimeline.selectedTimeline
                For Each tev As TimelineEvent In drgSelectTimeline.selectedTimeline
                    tev.Selection.IsSelected = drgSelectTimeline.dragRectangle.IntersectsWith(tev.Selection.Rect)
                Next
            End SyncLock
            Refresh()
        Else
            Select Case SpecialMode
                Case SpecialModeEnum.SplitParts
                    ' The split line follows the pointer.
                    Refresh()
                Case SpecialModeEnum.MergeParts
                    ' The second part under the pointer is previewed with a curve.
                    Dim p As Part = GetPartFromPoint(e.Location)
                    Dim second As Part = If(_mergePart1 IsNot Nothing AndAlso p IsNot Nothing AndAlso p IsNot _mergePart1 AndAlso p.Type = _mergePart1.Type, p, Nothing)
                    If second IsNot _mergePart2 Then
                        _mergePart2 = second
                        Refresh()
                    End If
                Case SpecialModeEnum.None
                    Dim p As Part = GetPartFromPoint(e.Location)
                    Dim isRep As Boolean
                    If Not [ReadOnly] AndAlso p IsNot Nothing AndAlso IsOnPartEdge(p, e.Location, isRep) Then
                        Cursor = If(isRep, loopCurs, Cursors.SizeWE)
                    Else
                        Cursor = Cursors.Default
                    End If
                    ' A timeline row draws its fade selector under the pointer, so it is redrawn
                    ' while the pointer is over it and once after it leaves.
                    Dim timeline As Timeline = Nothing
                    GetRowFromY(e.Y, timeline)
                    If timeline IsNot Nothing Then
                        refreshNextMove = True
                        Refresh()
                    ElseIf refreshNextMove Then
                        refreshNextMove = False
                        Refresh()
                    End If
            End Select
            Exit Sub
        End If

        If ShouldScroll(e.Location) Then ScrollWithMouse(e.Location)
    End Sub

    Private Shared Function RectangleFromPoints(ByVal p1 As Point, ByVal p2 As Point) As Rectangle
        Return New Rectangle(Math.Min(p1.X, p2.X), Math.Min(p1.Y, p2.Y), Math.Abs(p1.X - p2.X), Math.Abs(p1.Y - p2.Y))
    End Function

    ''' <summary>
    ''' Moves every selected part to its start at the drag's beginning plus delta, within its
    ''' track's free space. Parts are moved in the direction of travel, so a part is not stopped by
    ''' the old place of another selected part.
    ''' </summary>
    Protected Sub MovePartsTo(ByVal delta As Double)
        For Each t As Track In Project.Tracks
            Dim parts As List(Of Part) = t.Parts.Where(Function(p) p.Selection.IsSelected).OrderBy(Function(p) p.Start).ToList()
            If delta > 0 Then parts.Reverse()
            For Each p As Part In parts
                Dim start As Double = Math.Max(0, p.Selection.StartingPoints(0) + delta)
                If start <> p.Start Then
                    SaveDragUndo("Move Part(s)")
                    SetPartValues(start, p.Length, p.Repeats, t, p)
                End If
            Next
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' Moves the selected events of a timeline from their starting points by a position and a
    ''' value step. Values stay between 0 and 100, positions at 0 or later. The events are put back
    ''' in the timeline so it stays sorted.
    ''' </summary>
    Protected Sub MoveTimelineEvents(ByVal timeline As Timeline, ByVal position As Double, ByVal value As Double)
        SyncLock timeline
            Dim moved As List(Of TimelineEvent) = timeline.Where(Function(ev) ev.Selection.IsSelected).ToList()
            Dim changes As Boolean = moved.Any(Function(ev) ev.Position <> Math.Max(0, ev.Selection.StartingPoints(0) + position) OrElse ev.Value <> Math.Max(0, Math.Min(100, ev.Selection.StartingPoints(1) + value)))
            If Not changes Then Exit Sub
            SaveDragUndo("Move Timeline Event(s)")
            For Each ev As TimelineEvent In moved
                timeline.Remove(ev)
                ev.Position = Math.Max(0, ev.Selection.StartingPoints(0) + position)
                ev.Value = Math.Max(0, Math.Min(100, ev.Selection.StartingPoints(1) + value))
            Next
            For Each ev As TimelineEvent In moved
                timeline.Add(ev)
            Next
        End SyncLock
    End Sub

End Class
