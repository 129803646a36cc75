Imports System.Reflection
Imports Xunit
Imports ZMaestro
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestro.AudioEffects
Imports ZMaestro.PartLibraries
Imports ZMaestroApp

''' <summary>
''' The program's editors (003): the arrangement's mouse handling, the piano roll and drum editor,
''' the part browser, the track recorders and the effect property rows; each job through the
''' program's own classes, then the hit-testing and snapping rules they rest on.
''' </summary>
Public Class EditorTests

#Region "Helpers"
    ''' <summary>
    ''' Reaches the protected mouse, key and paint handlers of the arrangement.
    ''' </summary>
    Private Class TestTrackView
        Inherits TrackView
        Public Sub Down(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseDown(New MouseEventArgs(b, 1, x, y, 0))
        End Sub
        Public Sub Move(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseMove(New MouseEventArgs(b, 0, x, y, 0))
        End Sub
        Public Sub Up(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseUp(New MouseEventArgs(b, 1, x, y, 0))
        End Sub
        Public Sub Drop(ByVal data As IDataObject, ByVal x As Integer, ByVal y As Integer)
            Dim p As Point = PointToScreen(New Point(x, y))
            OnDragDrop(New DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        End Sub
        Public Function RowAt(ByVal y As Integer, ByRef timeline As Timeline) As Track
            Return GetRowFromY(y, timeline)
        End Function
        ''' <summary>
        ''' Painting lays the parts and timelines out, as the hit-testing needs.
        ''' </summary>
        Public Sub PaintNow()
            Using b As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(b)
                OnFullPaint(New PaintEventArgs(g, ClientRectangle))
            End Using
        End Sub
    End Class

    Private Class TestRollEditor
        Inherits RollEditor
        Public Sub Down(ByVal x As Integer, ByVal y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
        Public Sub Move(ByVal x As Integer, ByVal y As Integer)
            OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, x, y, 0))
        End Sub
        Public Sub Up(ByVal x As Integer, ByVal y As Integer)
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
        Public Sub Click(ByVal x As Integer, ByVal y As Integer)
            Down(x, y)
            Up(x, y)
        End Sub
    End Class

    Private Class TestDrumEditor
        Inherits DrumEditor
        Public Sub Click(ByVal x As Integer, ByVal y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    ''' <summary>
    ''' A designer item of a control, which is Friend to the program.
    ''' </summary>
    Private Shared Function Item(ByVal owner As Control, ByVal name As String) As ToolStripItem
        Return CType(Member(owner, name), ToolStripItem)
    End Function

    Private Shared Function FindAll(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    ''' <summary>
    ''' An arrangement of one instrument track holding a part at measure 1, two measures long, with
    ''' a note at 1.5; 70 pixels to the measure, so grid steps of 1/4 are 17.5 pixels.
    ''' </summary>
    Private Shared Function NewArrangement(ByRef form As Form, ByRef part As MIDIPart) As TestTrackView
        Dim proj As New Project
        Dim t As New MIDITrack
        part = New MIDIPart("Riff", 1, 2)
        part.Notes.Add(New Note(1.5, 0.25, 60, 100))
        t.Parts.Add(part)
        proj.Tracks.Add(t)
        form = New Form With {.Size = New Size(900, 400)}
        Dim tv As New TestTrackView With {.Dock = DockStyle.Fill}
        form.Controls.Add(tv)
        form.Show()
        tv.Project = proj
        tv.MeasureSize = 70
        tv.PaintNow()
        Return tv
    End Function
#End Region

#Region "Arrangement (TrackView)"
    ''' <summary>
    ''' F1: a click on a part selects it alone and selects its track; a click on empty space
    ''' clears it.
    ''' </summary>
    <Fact>
    Public Sub ClickSelectsAPartAndItsTrack()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            tv.Down(140, 20) : tv.Up(140, 20)
            Assert.True(part.Selection.IsSelected)
            Assert.Same(part, tv.GetFirstSelectedPart())
            Assert.True(tv.Project.Tracks(0).Selection.IsSelected)
            tv.Down(400, 20) : tv.Up(400, 20)
            Assert.False(part.Selection.IsSelected)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' F3: dragging a part moves it by whole grid steps, as one undo step that brings it back.
    ''' </summary>
    <Fact>
    Public Sub DragMovesAPartOnTheGridAsOneUndoStep()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            Dim undos As Integer = UndoRedo.Undos.Count
            tv.Down(140, 20)
            tv.Move(180, 20)
            tv.Move(210, 20)
            tv.Up(210, 20)
            Assert.Equal(2.0, part.Start)
            Assert.Equal(Math.Min(undos + 1, UndoRedo.MaxUndos), UndoRedo.Undos.Count)
            Dim before As Project = UndoRedo.Undo(tv.Project)
            Assert.Equal(1.0, before.Tracks(0).Parts(0).Start)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' F2: a right-click on an empty track opens the track menu, whose New Part creates a part at
    ''' the grid step under the pointer.
    ''' </summary>
    <Fact>
    Public Sub TrackMenuCreatesAPartWhereClicked()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            tv.Down(290, 20, MouseButtons.Right)
            Dim menu As ContextMenuStrip = CType(tv.GetType().GetProperty("TrackMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tv, Nothing), ContextMenuStrip)
            Assert.True(menu.Visible)
            Item(tv, "NewPartToolStripMenuItem").PerformClick()
            menu.Close()
            Assert.Equal(2, tv.Project.Tracks(0).Parts.Count)
            Dim created As Part = tv.Project.Tracks(0).Parts(1)
            Assert.IsType(Of MIDIPart)(created)
            Assert.Equal(4.0, created.Start)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' F6: the part menu acts on the part right-clicked: Part to Content fits it to its notes.
    ''' </summary>
    <Fact>
    Public Sub PartMenuActsOnTheRightClickedPart()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            tv.Down(140, 20, MouseButtons.Right)
            Assert.True(part.Selection.IsSelected)
            Item(tv, "PartToContentToolStripMenuItem").PerformClick()
            CType(tv.GetType().GetProperty("PartMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tv, Nothing), ContextMenuStrip).Close()
            Assert.Equal(1.75, part.Length)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' F9: in split mode a click splits the part at the grid step under the pointer; the notes
    ''' after it move to the new part.
    ''' </summary>
    <Fact>
    Public Sub SplitModeClickSplitsThePart()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            tv.SpecialMode = TrackView.SpecialModeEnum.SplitParts
            tv.Down(140, 20)
            tv.Up(140, 20)
            Dim parts = tv.Project.Tracks(0).Parts
            Assert.Equal(2, parts.Count)
            Assert.Equal(1.0, part.Length)
            Assert.Empty(part.Notes)
            Assert.Equal(2.0, parts(1).Start)
            Assert.Equal(0.5, CType(parts(1), MIDIPart).Notes(0).Start)
        Finally
            tv.SpecialMode = TrackView.SpecialModeEnum.None
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' E10: on an open volume timeline a right-click adds a control point on the grid, and a drag
    ''' moves it.
    ''' </summary>
    <Fact>
    Public Sub RightClickOnATimelineAddsAPointThatDrags()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            Dim t As Track = tv.Project.Tracks(0)
            t.Selection.TimelineOpen = TimelineType.Volume
            tv.PaintNow()
            tv.Down(140, 75, MouseButtons.Right)
            Assert.Contains(t.VolumeTimeline, Function(ev) ev.Position = 2.0 AndAlso ev.Value = 50)
            tv.Move(210, 75, MouseButtons.Right)
            tv.Up(210, 75, MouseButtons.Right)
            Assert.Contains(t.VolumeTimeline, Function(ev) ev.Position = 3.0)
            Assert.DoesNotContain(t.VolumeTimeline, Function(ev) ev.Position = 2.0)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The drag rules: the upper half of a part's end grabs its length, the lower half its
    ''' repeats, and the repeats stop at the next part of the track; rows follow the open
    ''' timelines.
    ''' </summary>
    <Fact>
    Public Sub PartEdgesResizeOrRepeatUpToTheNextPart()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            Dim t As Track = tv.Project.Tracks(0)
            t.Parts.Add(New MIDIPart("Next", 8, 1))
            tv.PaintNow()

            tv.Down(208, 10) : tv.Move(243, 10) : tv.Up(243, 10)
            Assert.Equal(2.5, part.Length)
            Assert.Equal(0.0, part.Repeats)

            tv.PaintNow()
            tv.Down(243, 40) : tv.Move(455, 40)
            Assert.Equal(3.0, part.Repeats)
            tv.Move(595, 40) : tv.Up(595, 40)
            Assert.Equal(4.5, part.Repeats)

            t.Selection.TimelineOpen = TimelineType.Pan
            tv.Project.Tracks.Add(New AudioTrack)
            Dim tl As Timeline = Nothing
            Assert.Same(t, tv.RowAt(60, tl))
            Assert.Same(t.PanTimeline, tl)
            Assert.Same(tv.Project.Tracks(1), tv.RowAt(110, tl))
            Assert.Null(tl)
        Finally
            f.Close()
        End Try
    End Sub
#End Region

#Region "Piano roll and drum editor"
    ''' <summary>
    ''' G1: a click on empty space of the piano roll adds a note on the grid at the row's pitch to
    ''' the part, and undo brings the part back without it.
    ''' </summary>
    <Fact>
    Public Sub RollEditorClickAddsANoteThatUndoRemoves()
        Dim mf As MainForm = TheMainForm()
        Dim part As New MIDIPart("Melody", 0, 1)
        mf.Project.Tracks(0).Parts.Add(part)
        Using roll As New TestRollEditor With {.Size = New Size(600, 300), .KeyWidth = 40, .MeasureSize = 200}
            roll.Part = part
            ' Pitch 60 is the row from 670 to 680; 0.3 measures snaps down to 0.25.
            roll.Click(40 + 60, 675 + roll.AutoScrollPosition.Y)
            Assert.Single(part.Notes)
            Assert.Equal(60, part.Notes(0).Pitch)
            Assert.Equal(0.25, part.Notes(0).Start)
            Assert.Equal(0.125, part.Notes(0).Length)
            Dim before As Project = UndoRedo.Undo(mf.Project)
            Assert.Empty(CType(before.Tracks(0).Parts.First(Function(p) p.Id = part.Id), MIDIPart).Notes)
        End Using
        mf.Project.Tracks(0).Parts.Remove(part)
    End Sub

    ''' <summary>
    ''' G2: the drum editor's rows start at the first drum (35) at the bottom, through the roll
    ''' editor's overridable rows.
    ''' </summary>
    <Fact>
    Public Sub DrumEditorRowsStartAtTheFirstDrum()
        TheMainForm()
        Dim part As New MIDIDrumPart("Beat", 0, 1)
        Using drums As New TestDrumEditor With {.Size = New Size(600, 300), .KeyWidth = 100, .MeasureSize = 60}
            drums.Part = part
            drums.Click(110, drums.EditorHeight - 1 + drums.AutoScrollPosition.Y)
            drums.Click(110, 1 + drums.AutoScrollPosition.Y)
            Assert.Equal(35, part.Notes(0).Pitch)
            Assert.Equal(35 + Instruments.Drums.Count - 1, part.Notes(1).Pitch)
        End Using
    End Sub

    ''' <summary>
    ''' The roll's rules: rows map to pitches from the bottom, x snaps down to the grid after the
    ''' keys, the play position maps onto the one pass shown, and a drag on a note moves it by grid
    ''' steps and rows while a drag on its end changes its length.
    ''' </summary>
    <Fact>
    Public Sub RollEditorHitTestingAndDrags()
        Dim mf As MainForm = TheMainForm()
        Dim part As New MIDIPart("Melody", 2, 2, 2)
        Dim n As New Note(0.5, 0.25, 64, 100)
        part.Notes.Add(n)
        mf.Project.Tracks(0).Parts.Add(part)
        Using roll As New TestRollEditor With {.Size = New Size(600, 300), .KeyWidth = 40, .MeasureSize = 200}
            roll.Part = part
            Assert.Equal(0, roll.GetPitchFromY(1279))
            Assert.Equal(1, roll.GetPitchFromY(1269))
            Assert.Equal(127, roll.GetPitchFromY(-5))
            Assert.Equal(0.125, roll.GetPositionFromX(40 + 49))
            Assert.Equal(0.0, roll.GetPositionFromX(10))
            Assert.Equal(40 + 100, roll.TransformCursor(4.5))
            Assert.Equal(-1, roll.TransformCursor(6.5))
            Dim r As Rectangle = roll.GetNoteRect(n)
            Assert.Same(n, roll.GetNoteFromPoint(New Point(r.X + 5, r.Y + 5)))

            Dim y As Integer = r.Y + 5 + roll.AutoScrollPosition.Y
            roll.Down(r.X + 5 + roll.AutoScrollPosition.X, y)
            roll.Move(r.X + 5 + 50, y - 20)
            roll.Up(r.X + 5 + 50, y - 20)
            Assert.Equal(0.75, n.Start)
            Assert.Equal(66, n.Pitch)

            r = roll.GetNoteRect(n)
            y = r.Y + 5 + roll.AutoScrollPosition.Y
            roll.Down(r.Right - 2, y)
            roll.Move(r.Right - 2 + 25, y)
            roll.Up(r.Right - 2 + 25, y)
            Assert.Equal(0.375, n.Length)
            Assert.Equal(0.75, n.Start)
        End Using
        mf.Project.Tracks(0).Parts.Remove(part)
    End Sub
#End Region

#Region "Part browser"
    ''' <summary>
    ''' F11: a part library entry dragged from the browser and dropped below the tracks becomes a
    ''' new track of the part's kind holding a copy of the part on the grid, which one undo takes
    ''' away.
    ''' </summary>
    <Fact>
    Public Sub LibraryPartDroppedBelowTheTracksMakesATrack()
        TheMainForm()
        Dim f As Form = Nothing, part As MIDIPart = Nothing
        Dim tv = NewArrangement(f, part)
        Try
            Dim groove As New Library With {.Part = New MIDIDrumPart("Groove", 0, 2), .Categories = Category.Drums}
            tv.Drop(New DataObject(groove), 150, 80)
            Assert.Equal(2, tv.Project.Tracks.Count)
            Dim t As Track = tv.Project.Tracks(1)
            Assert.IsType(Of MIDIDrumTrack)(t)
            Assert.Equal("Groove", t.Parts(0).Name)
            Assert.NotSame(groove.Part, t.Parts(0))
            Assert.Equal(2.25, t.Parts(0).Start)
            Assert.Equal("Insert Part from Part Library", UndoRedo.Undos(UndoRedo.currentUndo).Name)
            Assert.Single(UndoRedo.Undo(tv.Project).Tracks)
            UndoRedo.Redo(tv.Project)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The browser's categories: a library is listed under each of its flags, under All Parts,
    ''' and under Uncategorized only when it has none.
    ''' </summary>
    <Fact>
    Public Sub BrowserListsLibrariesByCategory()
        Dim pianoSolo As New Library With {.Part = New MIDIPart("Tune", 0, 1), .Categories = Category.Piano Or Category.Solo}
        Dim plain As New Library With {.Part = New MIDIPart("Plain", 0, 1)}
        PartLibraries.PartLibraries.Libraries.Add(pianoSolo)
        PartLibraries.PartLibraries.Libraries.Add(plain)
        Try
            Assert.Contains(pianoSolo, PartBrowser.GetLibraries("Piano"))
            Assert.Contains(pianoSolo, PartBrowser.GetLibraries("Solo"))
            Assert.DoesNotContain(pianoSolo, PartBrowser.GetLibraries("Drums"))
            Assert.Contains(plain, PartBrowser.GetLibraries("Uncategorized"))
            Assert.DoesNotContain(pianoSolo, PartBrowser.GetLibraries("Uncategorized"))
            Assert.Contains(plain, PartBrowser.GetLibraries("All Parts"))
        Finally
            PartLibraries.PartLibraries.Libraries.Remove(pianoSolo)
            PartLibraries.PartLibraries.Libraries.Remove(plain)
        End Try
    End Sub
#End Region

#Region "Recording"
    ''' <summary>
    ''' H1: notes played on the MIDI input while recording become a part of the track at the
    ''' recording's start, as long as the recording ran.
    ''' </summary>
    <Fact>
    Public Sub MidiRecordingAddsThePlayedNotesToTheTrack()
        Dim t As New MIDITrack
        Using rec As New MIDIRecordingControl(t)
            rec.StartRecording(2, 120, Nothing)
            Assert.Same(rec.Part, t.RecordingPart)
            rec.ReceiveMessage(&H90 Or (60 << 8) Or (100 << 16), 0.5)
            rec.ReceiveMessage(&H80 Or (60 << 8), 1.0)
            rec.ReceiveMessage(&H90 Or (64 << 8) Or (90 << 16), 1.5)
            rec.UpdateStep(4)
            rec.StopRecording()
        End Using
        Assert.Null(t.RecordingPart)
        Dim p As MIDIPart = CType(t.Parts.Single(), MIDIPart)
        Assert.Equal(2.0, p.Start)
        Assert.Equal(2.0, p.Length)
        Assert.Equal(0.5, p.Notes(0).Length)
        Assert.Equal(100, p.Notes(0).Velocity)
        Assert.Equal(64, p.Notes(1).Pitch)
        Assert.True(p.Notes(1).Length >= 0.5)
    End Sub
#End Region

#Region "Effect properties"
    ''' <summary>
    ''' I4: the property sheet lists one row per marked property of the effect, and moving a row's
    ''' slider sets the property in the attribute's steps.
    ''' </summary>
    <Fact>
    Public Sub EffectRowSliderSetsTheEffectProperty()
        Dim echo As New Echo
        Using sheet As New AudioEffectPropSheet With {.Size = New Size(300, 300)}
            sheet.Effect = echo
            Dim rows = FindAll(Of AudioEffectProperty)(sheet)
            Assert.Equal(New String() {"Decay", "Delay"}, rows.Select(Function(r) r.PropName).OrderBy(Function(s) s).ToArray())
            Dim decay As AudioEffectProperty = rows.First(Function(r) r.PropName = "Decay")
            Assert.Equal(-6.0, decay.Value)
            Dim slider = FindAll(Of GalneRia.GraphiteStyle.GraphiteTrackBar)(decay).Single()
            ' The slider runs from x 6 to Width - 6 for -60 to 20 dB, so its middle is -20 dB.
            Dim middle As Integer = 6 + (slider.Width - 12) \ 2
            slider.GetType().GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(slider, New Object() {New MouseEventArgs(MouseButtons.Left, 1, middle, 5, 0)})
            Assert.Equal(-20.0, decay.Value)
            Assert.Equal(-20.0, echo.Decay)
        End Using
    End Sub
#End Region

End Class
