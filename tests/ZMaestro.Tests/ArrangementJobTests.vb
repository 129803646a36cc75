Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestro.Playback
Imports ZMaestroApp

''' <summary>
''' Jobs of the arrangement and the main window (003 MainForm, TrackView, TrackHeadingView and the
''' play strip): playing, looping and soloing, track and part editing, the view, zoom and time
''' display, the Edit menu, the part library file and the error report; each through the handler
''' the program joins it to, on the main form the tests share.
''' </summary>
Public Class ArrangementJobTests
    Implements IDisposable

    Private Const SoundFontFile As String = "/usr/share/sounds/sf2/TimGM6mb.sf2"

    ''' <summary>
    ''' After each test the shared main form gets a fresh project at the start.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim mf = TheMainForm()
        mf.StopPlayback()
        mf.Project = mf.GetDefaultProject()
        mf.SetPosition(0)
        UndoRedo.ClearUndos()
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.None
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' A designer item or control of the owner, which is Friend to the program.
    ''' </summary>
    Private Shared Function Item(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return CType(Member(owner, name), T)
    End Function

    ''' <summary>
    ''' A press and release of the mouse button at x, y on the control; with moveTo, a drag there.
    ''' </summary>
    Private Shared Sub Press(ByVal c As Control, ByVal x As Integer, ByVal y As Integer, Optional ByVal button As MouseButtons = MouseButtons.Left, Optional ByVal moveTo As Integer = -1)
        Run(c, "OnMouseDown", New MouseEventArgs(button, 1, x, y, 0))
        If moveTo >= 0 Then
            x = moveTo
            Run(c, "OnMouseMove", New MouseEventArgs(button, 0, x, y, 0))
        End If
        Run(c, "OnMouseUp", New MouseEventArgs(button, 1, x, y, 0))
        Run(c, "OnMouseClick", New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' The main form with a fresh project of one instrument track holding the given parts, its
    ''' arrangement painted.
    ''' </summary>
    Private Shared Function FormWithParts(ByVal ParamArray parts As Part()) As MainForm
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        For Each part In parts
            p.Tracks(0).Parts.Add(part)
        Next
        mf.Project = p
        UndoRedo.ClearUndos()
        PaintNow(Arrangement(mf), "OnFullPaint")
        Return mf
    End Function

    ''' <summary>
    ''' Gives the main form a project of one audio track holding a stereo part of the samples,
    ''' played as recorded (one-shot), its arrangement painted.
    ''' </summary>
    Private Shared Function AudioTake(ByVal left As Short(), ByVal right As Short()) As AudioPart
        Dim mf = TheMainForm()
        Dim p As New Project
        Dim t As New AudioTrack
        Dim take As New AudioPart("Take", 0, 1) With {.OneShot = True}
        take.EditableChannel(0) = left
        take.EditableChannel(1) = right
        t.Parts.Add(take)
        p.Tracks.Add(t)
        mf.Project = p
        PaintNow(Arrangement(mf), "OnFullPaint")
        Return take
    End Function

    ''' <summary>
    ''' A one-measure instrument part with a quarter-measure note of each pitch in turn.
    ''' </summary>
    Private Shared Function Riff(ByVal name As String, ByVal start As Double, ByVal ParamArray pitches As Integer()) As MIDIPart
        Dim part As New MIDIPart(name, start, 1)
        For i = 0 To pitches.Length - 1
            part.Notes.Add(New Note(i / 4, 0.25, pitches(i), 100))
        Next
        Return part
    End Function

    Private Shared Function Pitches(ByVal p As Part) As Integer()
        Return CType(p, MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray
    End Function
#End Region

#Region "Playing"
    ''' <summary>
    ''' D2: a click on the time slider moves the play position there, in the player and the views.
    ''' </summary>
    <Fact>
    Public Sub TimeSliderClickSeeksThePlayPosition()
        Dim mf = FormWithParts()
        Dim ts = CType(Member(mf, "timSlider"), TimeSlider)
        Press(ts, ts.LeftBlank + ts.ScrolledOffset + CInt(3 * ts.UnitSize), 5)
        Assert.Equal(3.0, CType(Member(mf, "player"), ProjectPlayer).PlayPosition)
        Assert.Equal(3.0, Arrangement(mf).CurrentPosition)
    End Sub

    ''' <summary>
    ''' D3: the Loop button turns the project's loop on and off; a drag of the loop's end on the
    ''' time slider sets its length.
    ''' </summary>
    <Fact>
    Public Sub LoopButtonAndSliderEdgeSetTheLoopSection()
        Dim mf = FormWithParts()
        mf.Project.LoopStart = 1
        mf.Project.LoopLength = 1
        Dim loopButton = Item(Of ControlButton)(Member(mf, "playControls"), "LoopButton")
        Dim ts = CType(Member(mf, "timSlider"), TimeSlider)
        loopButton.Checked = False
        Run(loopButton, "OnClick", EventArgs.Empty)
        Assert.True(mf.Project.LoopEnabled)
        Dim x = Function(measures As Double) ts.LeftBlank + ts.ScrolledOffset + CInt(measures * ts.UnitSize)
        Press(ts, x(2) - 2, 5, moveTo:=x(4))
        Assert.Equal(1.0, mf.Project.LoopStart)
        Assert.Equal(3.0, mf.Project.LoopLength)
        Run(loopButton, "OnClick", EventArgs.Empty)
        Assert.False(mf.Project.LoopEnabled)
    End Sub

    ''' <summary>
    ''' Runs what starts playback and gives the loudest output level until the play position has
    ''' moved on a quarter measure; then stops.
    ''' </summary>
    Private Shared Function PeakWhilePlaying(ByVal mf As MainForm, ByVal play As Action) As Single
        Dim player = CType(Member(mf, "player"), ProjectPlayer)
        player.DefaultSoundFont = SoundFontFile
        Dim peak As Single = 0
        Try
            play()
            Assert.True(player.Playing)
            Dim start As Double = player.PlayPosition
            Assert.True(WaitFor(Function()
                                    peak = Math.Max(peak, player.Level(0))
                                    Return player.PlayPosition > start + 0.25
                                End Function))
        Finally
            mf.StopPlayback()
        End Try
        Return peak
    End Function

    ''' <summary>
    ''' D4: Play Parts loops the span of the selected parts and plays it with their tracks alone.
    ''' </summary>
    <Fact>
    Public Sub PlayPartsLoopsTheSelectedPartsAndSolosTheirTracks()
        Dim quiet As New MIDIPart("Quiet", 2, 1)
        Dim mf = FormWithParts(quiet)
        Dim loud As New MIDITrack
        loud.Parts.Add(Riff("Loud", 2, 60, 64, 67, 72))
        mf.Project.Tracks.Add(loud)
        quiet.Selection.IsSelected = True
        Dim peak = PeakWhilePlaying(mf, Sub() Item(Of ToolStripItem)(mf, "PlayPartsToolStripMenuItem").PerformClick())
        Assert.True(mf.Project.LoopEnabled)
        Assert.Equal(2.0, mf.Project.LoopStart)
        Assert.Equal(1.0, mf.Project.LoopLength)
        Assert.True(mf.Project.Tracks(0).Headphones)
        Assert.False(loud.Headphones)
        Assert.True(peak < 0.001, "peak " & peak)
    End Sub

    ''' <summary>
    ''' D5: the headphones button in a track's heading solos the track, so that playback leaves the
    ''' others out; a second click ends the solo.
    ''' </summary>
    <Fact>
    Public Sub HeadphonesButtonSolosTheTrack()
        Dim mf = FormWithParts(Riff("Loud", 0, 60, 64, 67, 72))
        Dim quiet As New MIDITrack
        mf.Project.Tracks.Add(quiet)
        Dim th = CType(Member(mf, "trkHeading"), TrackHeadingView)
        PaintNow(th)
        ' The headphones button is the second of the row 25 pixels down, from x 75.
        Dim r As Rectangle = quiet.Selection.Rect
        Press(th, r.X + 80, r.Y + 30)
        Assert.True(quiet.Headphones)
        Dim play = Sub()
                       mf.SetPosition(0)
                       Run(mf, "playControls_PlayClicked")
                   End Sub
        Dim peak = PeakWhilePlaying(mf, play)
        Assert.True(peak < 0.001, "solo peak " & peak)
        Press(th, r.X + 80, r.Y + 30)
        Assert.False(quiet.Headphones)
        peak = PeakWhilePlaying(mf, play)
        Assert.True(peak > 0.01, "peak " & peak)
    End Sub
#End Region

#Region "Tracks"
    ''' <summary>
    ''' E1, E2, E3: the track tool bar adds a drum track, selected alone, moves it up and down, and
    ''' deletes it.
    ''' </summary>
    <Fact>
    Public Sub TrackToolBarAddsMovesAndDeletesTracks()
        Dim mf = FormWithParts()
        Dim first As Track = mf.Project.Tracks(0)
        Dim newTrack = Item(Of ToolStripDropDownItem)(mf, "NewTrackToolStripButton")
        Dim drumItem = newTrack.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Name.Contains("Drum"))
        Run(mf, "NewTrackToolStripButton_DropDownItemClicked", newTrack, New ToolStripItemClickedEventArgs(drumItem))
        Assert.Equal(2, mf.Project.Tracks.Count)
        Dim drums As Track = mf.Project.Tracks(1)
        Assert.IsType(Of MIDIDrumTrack)(drums)
        Assert.True(drums.Selection.IsSelected)
        Assert.False(first.Selection.IsSelected)
        Item(Of ToolStripItem)(mf, "MoveUpTrackToolStripButton").PerformClick()
        Assert.Same(drums, mf.Project.Tracks(0))
        Item(Of ToolStripItem)(mf, "MoveDownTrackToolStripButton").PerformClick()
        Assert.Same(drums, mf.Project.Tracks(1))
        Item(Of ToolStripItem)(mf, "DeleteTrackToolStripButton").PerformClick()
        Assert.Same(first, mf.Project.Tracks.Single())
    End Sub

    ''' <summary>
    ''' E5: Copy Track in a heading's menu puts the track on the clipboard, and Paste Track in the
    ''' project menu adds a copy of it; Cut Track takes the track out.
    ''' </summary>
    <Fact>
    Public Sub HeadingMenuCopiesAndCutsTracksThatPasteTrackAddsBack()
        Dim mf = FormWithParts(Riff("A", 0, 60))
        Dim th = CType(Member(mf, "trkHeading"), TrackHeadingView)
        PaintNow(th)
        Dim t As Track = mf.Project.Tracks(0)
        Dim trackMenu = Item(Of ContextMenuStrip)(th, "TrackMenu")
        Dim onTrack = Sub(tk As Track, itemName As String)
                          Dim r As Rectangle = tk.Selection.Rect
                          Run(th, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, r.X + 10, r.Y + 10, 0))
                          Item(Of ToolStripItem)(th, itemName).PerformClick()
                          trackMenu.Close()
                      End Sub
        onTrack(t, "CopyToolStripMenuItem")
        ' A right-click below the tracks opens the project menu.
        Press(th, 10, t.Selection.Rect.Bottom + 20, MouseButtons.Right)
        Dim pasteTrack = Item(Of ToolStripItem)(mf, "PasteTrackToolStripMenuItem")
        Assert.True(pasteTrack.Enabled)
        pasteTrack.PerformClick()
        Item(Of ContextMenuStrip)(mf, "ProjectMenu").Close()
        Assert.Equal(2, mf.Project.Tracks.Count)
        Dim copy As Track = mf.Project.Tracks(1)
        Assert.NotSame(t, copy)
        Assert.Equal("A", copy.Parts.Single().Name)
        PaintNow(th)
        onTrack(copy, "CutTrackToolStripMenuItem")
        Assert.Same(t, mf.Project.Tracks.Single())
    End Sub

    ''' <summary>
    ''' E11: File › Project Instruments lists the SoundFonts of the user's folder; one added there
    ''' and confirmed becomes one of the project's.
    ''' </summary>
    <Fact>
    Public Sub ProjectInstrumentsDialogAddsASoundFont()
        Dim mf = FormWithParts()
        Dim name = Guid.NewGuid.ToString & ".sf2"
        Dim file = ZMaestro.SoundFonts.GetUserFolderPath() & name
        Directory.CreateDirectory(ZMaestro.SoundFonts.GetUserFolderPath())
        IO.File.Copy(SoundFontFile, file)
        Dim dlg = CType(DefaultForm("SoundFontForm"), SoundFontForm)
        Try
            WhileShown(dlg, Sub()
                                Dim tree = Item(Of TreeView)(dlg, "trvAvailable")
                                tree.SelectedNode = tree.Nodes.Find("nodCurrUser", False).Single().Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name)
                                Run(Item(Of ControlButton)(dlg, "btnAdd"), "OnClick", EventArgs.Empty)
                                Item(Of Button)(dlg, "btnOK").PerformClick()
                            End Sub,
                       Sub() Item(Of ToolStripItem)(mf, "ProjectInstrumentsToolStripMenuItem").PerformClick())
        Finally
            IO.File.Delete(file)
        End Try
        Assert.Equal({name}, mf.Project.SoundFonts.Cast(Of String).ToArray)
        Assert.Equal("Change Project Soundfonts", UndoRedo.Undos.Last.Name)
    End Sub
#End Region

#Region "Parts"
    ''' <summary>
    ''' Right-clicks the part and clicks the item of the part menu.
    ''' </summary>
    Private Shared Sub PartMenu(ByVal tv As TrackView, ByVal p As Part, ByVal itemName As String)
        Dim m As Point = Middle(tv, p)
        Run(tv, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, m.X, m.Y, 0))
        Item(Of ContextMenuStrip)(tv, "PartMenu").Close()
        Item(Of ToolStripItem)(tv, itemName).PerformClick()
        Run(tv, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, m.X, m.Y, 0))
    End Sub

    ''' <summary>
    ''' Right-clicks the first track at the measure and clicks the item of the track menu.
    ''' </summary>
    Private Shared Sub TrackMenu(ByVal tv As TrackView, ByVal measure As Double, ByVal itemName As String)
        Dim x As Integer = CInt(measure * tv.MeasureSize) + 1 + tv.AutoScrollPosition.X
        Dim y As Integer = tv.Project.Tracks(0).Parts(0).Selection.Rect.Y + 10 + tv.AutoScrollPosition.Y
        Run(tv, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, x, y, 0))
        Item(Of ContextMenuStrip)(tv, "TrackMenu").Close()
        Item(Of ToolStripItem)(tv, itemName).PerformClick()
        Run(tv, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' F8: the part menu cuts, copies and deletes a part; the track menu pastes the part cut or
    ''' copied where the track was clicked.
    ''' </summary>
    <Fact>
    Public Sub PartMenuCutsCopiesAndDeletesAndTrackMenuPastes()
        Dim a = Riff("A", 0, 60)
        Dim b = Riff("B", 1, 67)
        Dim mf = FormWithParts(a, b)
        Dim tv = Arrangement(mf)
        Dim parts = mf.Project.Tracks(0).Parts
        PartMenu(tv, a, "CutToolStripMenuItem")
        Assert.DoesNotContain(a, parts)
        TrackMenu(tv, 2, "PasteToolStripMenuItem")
        Dim pasted As Part = parts.Single(Function(p) p.Name = "A")
        Assert.Equal(2.0, pasted.Start)
        Assert.Equal({60}, Pitches(pasted))
        PaintNow(tv, "OnFullPaint")
        PartMenu(tv, b, "CopyToolStripMenuItem")
        TrackMenu(tv, 3, "PasteToolStripMenuItem")
        Assert.Equal({1.0, 3.0}, parts.Where(Function(p) p.Name = "B").Select(Function(p) p.Start).OrderBy(Function(s) s).ToArray)
        PaintNow(tv, "OnFullPaint")
        ' The pasted copy is selected with B; a click on empty space clears the selection.
        Press(tv, CInt(5 * tv.MeasureSize) + tv.AutoScrollPosition.X, Middle(tv, b).Y)
        PartMenu(tv, b, "DeleteToolStripMenuItem")
        Assert.DoesNotContain(b, parts)
        Assert.Equal(2, parts.Count)
    End Sub

    ''' <summary>
    ''' F5: Transpose in the part menu moves the notes of the part by the semitones chosen in the
    ''' dialog, as one undo step.
    ''' </summary>
    <Fact>
    Public Sub TransposeMovesThePartsNotes()
        Dim a = Riff("A", 0, 60, 64)
        Dim mf = FormWithParts(a)
        Dim dlg = CType(DefaultForm("TransposeForm"), TransposeForm)
        WhileShown(dlg, Sub()
                            Item(Of NumericUpDown)(dlg, "numChange").Value = 5
                            Item(Of Button)(dlg, "btnOK").PerformClick()
                        End Sub,
                   Sub() PartMenu(Arrangement(mf), a, "TransposeToolStripMenuItem"))
        Assert.Equal({65, 69}, Pitches(a))
        Assert.Equal({60, 64}, Pitches(UndoRedo.Undo(mf.Project).Tracks(0).Parts(0)))
    End Sub

    ''' <summary>
    ''' F7: Update in the part menu reloads an audio part's samples from its file.
    ''' </summary>
    <Fact>
    Public Sub UpdateReloadsAnAudioPartFromItsFile()
        Dim take = AudioTake({0, 0, 0, 0}, {0, 0, 0, 0})
        Dim mf = TheMainForm()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".wav")
        WriteWav(file, New ZMaestro.Codecs.WaveFormat(take.Format.nSamplesPerSec, 16, 2), {100, -100, 200, -200, 300, -300})
        take.OriginalFile = file
        Try
            PartMenu(Arrangement(mf), take, "UpdateToolStripMenuItem")
        Finally
            IO.File.Delete(file)
        End Try
        Assert.Equal(New Short() {100, 200, 300}, take.ReadOnlyChannel(0).ToArray)
        Assert.Equal(New Short() {-100, -200, -300}, take.ReadOnlyChannel(1).ToArray)
    End Sub

    ''' <summary>
    ''' F10: in merge mode, a click on one part and then on another puts one part holding the notes
    ''' of both, the second's after the first's, on the clipboard, and merge mode ends.
    ''' </summary>
    <Fact>
    Public Sub MergeModeJoinsTwoClickedPartsOnTheClipboard()
        Dim a = Riff("A", 0, 60, 62)
        Dim b = Riff("B", 2, 67)
        Dim mf = FormWithParts(a, b)
        Dim tv = Arrangement(mf)
        Item(Of ToolStripItem)(mf, "MergePartsToolStripButton").PerformClick()
        Assert.Equal(TrackView.SpecialModeEnum.MergeParts, tv.SpecialMode)
        Press(tv, Middle(tv, a).X, Middle(tv, a).Y)
        Assert.Equal(1, CountMessageBoxes(Sub() Press(tv, Middle(tv, b).X, Middle(tv, b).Y)))
        Assert.Equal(TrackView.SpecialModeEnum.None, tv.SpecialMode)
        Dim merged = CType(Clipboard.GetData("Z-MaestroPart"), MIDIPart)
        Assert.Equal(2.0, merged.Length)
        Assert.Equal({60, 62, 67}, Pitches(merged))
        Assert.Equal(1.0, merged.Notes(2).Start)
        Assert.Equal(2, mf.Project.Tracks(0).Parts.Count)
    End Sub
#End Region

#Region "View"
    ''' <summary>
    ''' Whether the control is the one shown among its siblings. The tests never show the main
    ''' form, so Visible is False throughout; this reads the control's own flag (Mono's).
    ''' </summary>
    Private Shared Function Shown(ByVal c As Control) As Boolean
        Return CBool(GetType(Control).GetField("is_visible", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(c))
    End Function

    ''' <summary>
    ''' J1: View › Library shows the part browser in the bottom panel and a second click collapses
    ''' the panel; View › Editor opens it again at its height with the editor; a double-click on
    ''' the play strip collapses it.
    ''' </summary>
    <Fact>
    Public Sub ViewMenuShowsLibraryOrEditorAndCollapsesTheBottomPanel()
        Dim mf = FormWithParts()
        Dim bottom = Item(Of Panel)(mf, "BottomPanel")
        Dim browser = Item(Of Control)(mf, "pBrowser")
        Dim editors = Item(Of Control)(mf, "RollEditorContainer1")
        Dim library = Item(Of ToolStripMenuItem)(mf, "LibraryToolStripMenuItem")
        Dim editor = Item(Of ToolStripMenuItem)(mf, "EditorToolStripMenuItem")
        Dim height As Integer = bottom.Height
        Assert.True(height > 0)
        library.PerformClick()
        Assert.Equal(height, bottom.Height)
        Assert.True(Shown(browser))
        Assert.False(Shown(editors))
        library.PerformClick()
        Assert.Equal(0, bottom.Height)
        editor.PerformClick()
        Assert.Equal(height, bottom.Height)
        Assert.True(Shown(editors))
        Assert.False(Shown(browser))
        Run(Member(mf, "playControls"), "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        Assert.Equal(0, bottom.Height)
        editor.PerformClick()
        Assert.Equal(height, bottom.Height)
    End Sub

    ''' <summary>
    ''' J2: a click on the zoom bar sets the arrangement's measure width, and the time slider
    ''' follows.
    ''' </summary>
    <Fact>
    Public Sub ZoomBarScalesTheArrangement()
        Dim mf = FormWithParts()
        Dim zoom = CType(Member(mf, "zomBar"), ZoomTrackBar)
        Dim tv = Arrangement(mf)
        Dim before As Integer = tv.MeasureSize
        Dim target As Integer = If(before > 150, 60, 200)
        ' The bar's track starts 19 pixels in and is 26 pixels narrower than the bar.
        Dim x As Integer = 19 + CInt((target - zoom.Minimum) / (zoom.Maximum - zoom.Minimum) * (zoom.Width - 26))
        Try
            Press(zoom, x, 5)
            Assert.InRange(tv.MeasureSize, target - 3, target + 3)
            Assert.Equal(zoom.Value, tv.MeasureSize)
            Assert.Equal(CDbl(tv.MeasureSize), CType(Member(mf, "timSlider"), TimeSlider).UnitSize)
        Finally
            zoom.Value = before
            Run(mf, "zomBar_ValueChanged", zoom, EventArgs.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' J3: a click on the time readout of the play strip switches it from measures to seconds and
    ''' back.
    ''' </summary>
    <Fact>
    Public Sub TimeReadoutSwitchesBetweenMeasuresAndSeconds()
        Dim mf = FormWithParts()
        Dim readout = Item(Of TempoControl)(Member(mf, "playControls"), "tmpo")
        readout.Mode = TempoControl.TimeDisplayMode.Measures
        mf.SetPosition(2)
        Assert.Equal("03.0000", readout.TimeText)
        ' The time readout spans x 93 to 198.
        Press(readout, 120, 5)
        Assert.Equal(TempoControl.TimeDisplayMode.Seconds, readout.Mode)
        Assert.Equal(4.0.ToString("00.0000"), readout.TimeText)
        Press(readout, 120, 5)
        Assert.Equal(TempoControl.TimeDisplayMode.Measures, readout.Mode)
    End Sub
#End Region

#Region "Edit menu"
    ''' <summary>
    ''' K2: with the arrangement focused, Edit › Copy and Edit › Paste put a copy of the selected
    ''' part at the play position in its track, and the Cut tool button takes a part out; the
    ''' Edit menu enables each as it opens.
    ''' </summary>
    <Fact>
    Public Sub EditMenuCopiesPastesAndCutsParts()
        Dim a = Riff("A", 0, 60, 62)
        Dim mf = FormWithParts(a)
        Dim tv = Arrangement(mf)
        Dim parts = mf.Project.Tracks(0).Parts
        Dim openEdit = Sub() Run(mf, "EditToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
        Press(tv, Middle(tv, a).X, Middle(tv, a).Y)
        Run(tv, "OnGotFocus", EventArgs.Empty)
        openEdit()
        Item(Of ToolStripItem)(mf, "CopyToolStripMenuItem").PerformClick()
        mf.SetPosition(2)
        openEdit()
        Item(Of ToolStripItem)(mf, "PasteToolStripMenuItem").PerformClick()
        Dim copy As Part = parts.Single(Function(p) p IsNot a)
        Assert.Equal(2.0, copy.Start)
        Assert.Equal({60, 62}, Pitches(copy))
        a.Selection.IsSelected = False
        openEdit()
        Item(Of ToolStripItem)(mf, "CutToolStripButton").PerformClick()
        Assert.Same(a, parts.Single())
    End Sub

    ''' <summary>
    ''' K2: with the audio editor focused on a selected audio part, Edit › Select All and Edit ›
    ''' Copy take its samples, and Edit › Paste inserts them at the caret.
    ''' </summary>
    <Fact>
    Public Sub EditMenuCopiesAndPastesAudioInTheAudioEditor()
        Dim take = AudioTake({1, 2, 3, 4}, {-1, -2, -3, -4})
        Dim mf = TheMainForm()
        Dim tv = Arrangement(mf)
        Press(tv, Middle(tv, take).X, Middle(tv, take).Y)
        ' The arrangement reports its selection as it paints.
        PaintNow(tv, "OnFullPaint")
        Dim editor = Item(Of AudioEditor)(Member(mf, "audEditor"), "audEdit")
        Assert.Same(take, editor.Part)
        Run(editor, "OnGotFocus", EventArgs.Empty)
        Item(Of ToolStripItem)(mf, "SelectAllToolStripMenuItem").PerformClick()
        Run(mf, "EditToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
        Item(Of ToolStripItem)(mf, "CopyToolStripMenuItem").PerformClick()
        Run(mf, "EditToolStripMenuItem_DropDownOpening", Nothing, EventArgs.Empty)
        Item(Of ToolStripItem)(mf, "PasteToolStripMenuItem").PerformClick()
        Assert.Equal(New Short() {1, 2, 3, 4, 1, 2, 3, 4}, take.ReadOnlyChannel(0).ToArray)
        Assert.Equal(New Short() {-1, -2, -3, -4, -1, -2, -3, -4}, take.ReadOnlyChannel(1).ToArray)
    End Sub
#End Region

#Region "Application"
    ''' <summary>
    ''' L6: an unhandled exception is written to the application's log and reported; answering Yes
    ''' keeps the program running.
    ''' </summary>
    <Fact>
    Public Sub UnhandledExceptionIsLoggedAndTheUserMayContinue()
        TheMainForm()
        Dim app As Object = TheApplication()
        Dim message = "Test failure " & Guid.NewGuid.ToString
        Dim args As New ApplicationServices.UnhandledExceptionEventArgs(True, New InvalidOperationException(message))
        Assert.Equal(1, CountMessageBoxes(Sub() Run(app, "OnUnhandledException", args), "Yes"))
        Assert.False(args.ExitApplication)
        Dim log As Logging.Log = CType(app.GetType().GetProperty("Log").GetValue(app, Nothing), Logging.Log)
        log.DefaultFileLogWriter.Flush()
        Assert.Contains(message, IO.File.ReadAllText(log.DefaultFileLogWriter.FullLogFileName))
    End Sub
#End Region

End Class
