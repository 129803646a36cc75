Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' Faults of the program's jobs, each through the job's own handler: dialogs that
''' refuse input, the undo steps option, the save question, the bottom panel buttons, Trim to
''' Selection, Delete of timeline points and Merge Parts.
''' </summary>
Public Class AppFaultTests

    ''' <summary>
    ''' Once a handler shows the dialog, runs the user's steps, each on a tick of a timer, so that
    ''' the dialog's message loop turns between them, and only while it is still open; gives how
    ''' many steps ran.
    ''' </summary>
    Private Shared Function WhenShown(ByVal dlg As Form, ByVal ParamArray steps As Action()) As Func(Of Integer)
        Dim ran As Integer = 0
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               If Not dlg.Visible OrElse ran = steps.Length Then Exit Sub
                               ran += 1
                               steps(ran - 1)()
                               t.Start()
                           End Sub
        Dim onShow As EventHandler = Nothing
        onShow = Sub(s, e)
                     If Not dlg.Visible Then Exit Sub
                     RemoveHandler dlg.VisibleChanged, onShow
                     t.Start()
                 End Sub
        AddHandler dlg.VisibleChanged, onShow
        Return Function()
                   t.Dispose()
                   Return ran
               End Function
    End Function

    ''' <summary>
    ''' 1: File › Project Properties with an empty name says so and stays open; the name given
    ''' then, OK keeps the other edits made before.
    ''' </summary>
    <Fact>
    Public Sub ProjectPropertiesStaysOpenOnAnEmptyNameAndKeepsTheEdits()
        Dim mf = TheMainForm()
        mf.Project = mf.GetDefaultProject()
        Dim dlg = DefaultForm("ProjectPropertiesForm")
        Dim ran = WhenShown(dlg, Sub()
                                     dlg.Controls("txtName").Text = ""
                                     CType(dlg.Controls("numTempo"), NumericUpDown).Value = 200
                                     CType(dlg.Controls("btnOK"), Button).PerformClick()
                                 End Sub,
                                 Sub()
                                     dlg.Controls("txtName").Text = "Song"
                                     CType(dlg.Controls("btnOK"), Button).PerformClick()
                                 End Sub)
        Assert.Equal(1, CountMessageBoxes(Sub() Run(mf, "ProjectPropertiesToolStripMenuItem_Click", Nothing, EventArgs.Empty)))
        Assert.Equal(2, ran())
        Assert.Equal("Song", mf.Project.Name)
        Assert.Equal(200, mf.Project.Tempo)
        mf.Project = mf.GetDefaultProject()
    End Sub

    ''' <summary>
    ''' 1: Export to Part Library stays open on an empty name, on No to replacing a part, and on a
    ''' failed write.
    ''' </summary>
    <Fact>
    Public Sub PartLibraryExportStaysOpenOnARefusedName()
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        Dim part As New MIDIPart("Riff", 0, 1)
        part.Selection.IsSelected = True
        p.Tracks(0).Parts.Add(part)
        mf.Project = p
        ' The libraries are loaded before the part named Existing is made, as at start-up.
        Assert.NotNull(ZMaestro.PartLibraries.PartLibraries.Libraries)
        Dim existing = Path.Combine(ZMaestro.PartLibraries.PartLibraries.GetUserFolderPath(), "Existing " & Guid.NewGuid.ToString("N"))
        File.WriteAllText(existing & ".zmp", "")
        Dim dlg = DefaultForm("PartLibraryExportForm")
        Try
            Dim ran = WhenShown(dlg, Sub()
                                         dlg.Controls("txtName").Text = ""
                                         CType(dlg.Controls("btnOK"), Button).PerformClick()
                                     End Sub,
                                     Sub()
                                         dlg.Controls("txtName").Text = Path.GetFileName(existing)
                                         CType(dlg.Controls("btnOK"), Button).PerformClick()
                                     End Sub,
                                     Sub()
                                         dlg.Controls("txtName").Text = New String("x"c, 300)
                                         CType(dlg.Controls("btnOK"), Button).PerformClick()
                                     End Sub,
                                     Sub() CType(dlg.Controls("btnCancel"), Button).PerformClick())
            Assert.Equal(3, CountMessageBoxes(Sub() Run(Member(mf, "trkView"), "ExportToPartLibraryToolStripMenuItem_Click", Nothing, EventArgs.Empty)))
            Assert.Equal(4, ran())
        Finally
            File.Delete(existing & ".zmp")
            mf.Project = mf.GetDefaultProject()
        End Try
    End Sub

    ''' <summary>
    ''' 2: with 1 undo step set in Tools › Options, only the last of two edits is undone.
    ''' </summary>
    <Fact>
    Public Sub OptionsUndoStepsLimitTheHistory()
        Dim mf = TheMainForm()
        mf.Project = mf.GetDefaultProject()
        Dim settings = GetType(MainForm).Assembly.GetType("ZMaestroApp.My.MySettings").GetProperty("Default").GetValue(Nothing, Nothing)
        Dim old As Decimal = settings("MaxUndos")
        GalneRia.GraphiteStyle.GraphiteStyle.Provider = CType(settings, GalneRia.GraphiteStyle.IUIColorProvider)
        Dim dlg = DefaultForm("OptionsForm")
        Dim ran = WhenShown(dlg, Sub()
                                     CType(dlg.Controls.Find("numUndos", True)(0), NumericUpDown).Value = 1
                                     CType(dlg.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                 End Sub)
        Try
            Run(mf, "OptionsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal(1, ran())
            Dim newTrack = New ToolStripItemClickedEventArgs(CType(Member(mf, "NewAudioTrackToolStripMenuItem"), ToolStripItem))
            Run(mf, "NewTrackToolStripButton_DropDownItemClicked", Nothing, newTrack)
            Run(mf, "NewTrackToolStripButton_DropDownItemClicked", Nothing, newTrack)
            Run(mf, "UndoToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Run(mf, "UndoToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, mf.Project.Tracks.Count)
        Finally
            settings("MaxUndos") = old
            settings.Save()
            UndoRedo.MaxUndos = Integer.MaxValue
            GalneRia.GraphiteStyle.GraphiteStyle.Provider = Nothing
            mf.Project = mf.GetDefaultProject()
        End Try
    End Sub

    ''' <summary>
    ''' 3: New Project on the welcome screen leaves nothing to save and nothing to undo.
    ''' </summary>
    <Fact>
    Public Sub WelcomeNewProjectLeavesNothingToSave()
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        p.Tempo = 90
        mf.Project = p
        UndoRedo.ClearUndos()
        Using welcome As New WelcomeForm
            ShowAndDo(welcome, Sub() CType(welcome.Controls.Find("btnNew", True)(0), Button).PerformClick(), mf)
        End Using
        Assert.Equal(120, mf.Project.Tempo)
        Assert.False(UndoRedo.CanUndo)
        Assert.Equal(0, CountMessageBoxes(Sub() mf.AskToSave()))
    End Sub

    ''' <summary>
    ''' 4: a save that fails leaves the project to be saved, and Yes to the save question then
    ''' does not let New go on.
    ''' </summary>
    <Fact>
    Public Sub FailedSaveLeavesTheProjectToSave()
        Dim mf = TheMainForm()
        mf.Project = mf.GetDefaultProject()
        mf.Filename = "/nonexistent/song.zmm"
        UndoRedo.SaveUndo(mf.Project, "Edit")
        Try
            Assert.Equal(1, CountMessageBoxes(Sub() Run(mf, "SaveToolStripMenuItem_Click", Nothing, EventArgs.Empty)))
            Assert.True(UndoRedo.SaveNeeded)
            Dim goOn As Boolean = True
            Assert.Equal(2, CountMessageBoxes(Sub() goOn = mf.AskToSave(), "Yes"))
            Assert.False(goOn)
            Assert.True(UndoRedo.SaveNeeded)
        Finally
            mf.Filename = ""
            UndoRedo.ClearUndos()
        End Try
    End Sub

    ''' <summary>
    ''' 5: View › Editor or View › Part Library, closing the bottom panel, leaves neither button of
    ''' the play strip checked.
    ''' </summary>
    <Fact>
    Public Sub ClosingTheBottomPanelUnchecksBothButtons()
        Dim mf = TheMainForm()
        Dim strip = Member(mf, "playControls")
        For Each item In {"EditorToolStripMenuItem", "LibraryToolStripMenuItem"}
            Dim menu = CType(Member(mf, item), ToolStripMenuItem)
            If Not menu.Checked Then Run(mf, item & "_Click", Nothing, EventArgs.Empty)
            Run(mf, item & "_Click", Nothing, EventArgs.Empty)
            Assert.False(CType(Member(strip, "EditButton"), ControlButton).Checked, item)
            Assert.False(CType(Member(strip, "LibraryButton"), ControlButton).Checked, item)
        Next
        Run(mf, "EditorToolStripMenuItem_Click", Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 6: Trim to Selection with only the right channel selected keeps the selected samples of the
    ''' right channel, as a mono part.
    ''' </summary>
    <Fact>
    Public Sub TrimToSelectionKeepsTheSelectedChannel()
        Dim mf = TheMainForm()
        Dim part As New AudioPart("Take", 0, 1)
        part.EditableChannel(0) = New Short() {1, 2, 3, 4}
        part.EditableChannel(1) = New Short() {5, 6, 7, 8}
        Dim p = mf.GetDefaultProject()
        p.Tracks.Add(New AudioTrack)
        p.Tracks(1).Parts.Add(part)
        mf.Project = p
        Dim ed = CType(Member(Member(mf, "audEditor"), "audEdit"), AudioEditor)
        ed.Part = part
        GetType(AudioEditor).GetField("_channelSelected", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(ed, New Boolean() {False, True})
        ed.Selection = New AudioEditor.Range With {.Start = 1, .Length = 2}
        Run(ed, "TrimToSelectionToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, CInt(part.Format.nChannels))
        Assert.Equal(New Short() {6, 7}, part.EditableChannel(0))
        ed.Part = Nothing
        mf.Project = mf.GetDefaultProject()
    End Sub

    ''' <summary>
    ''' 7: Delete in the arrangement with a point of the open volume timeline selected, and no part,
    ''' deletes the point.
    ''' </summary>
    <Fact>
    Public Sub DeleteKeyDeletesASelectedTimelinePoint()
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        Dim t = p.Tracks(0)
        t.UseVolumeTimeline = True
        t.Selection.TimelineOpen = TimelineType.Volume
        Dim ev As New TimelineEvent(1, 50)
        t.VolumeTimeline.Add(ev)
        t.VolumeTimeline.Add(New TimelineEvent(2, 80))
        ev.Selection.IsSelected = True
        mf.Project = p
        Run(Member(mf, "trkView"), "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Assert.Equal({2.0}, t.VolumeTimeline.Select(Function(x) x.Position).ToArray)
        mf.Project = mf.GetDefaultProject()
    End Sub

    ''' <summary>
    ''' 8: Merge Parts of a 44.1 kHz and a 22.05 kHz audio part leaves each part its own rate.
    ''' </summary>
    <Fact>
    Public Sub MergeOfAudioPartsKeepsTheirRates()
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        Dim t As New AudioTrack
        Dim first As New AudioPart("A", 0, 1), second As New AudioPart("B", 2, 1)
        second.Format = New ZMaestro.Codecs.WaveFormat(22050, 16, 2)
        For Each ap In {first, second}
            ap.EditableChannel(0) = New Short() {1, 2}
            ap.EditableChannel(1) = New Short() {3, 4}
            t.Parts.Add(ap)
        Next
        p.Tracks.Add(t)
        mf.Project = p
        Dim tv = CType(Member(mf, "trkView"), TrackView)
        Using b As New Bitmap(tv.Width, tv.Height), g As Graphics = Graphics.FromImage(b)
            Run(tv, "OnFullPaint", New PaintEventArgs(g, tv.ClientRectangle))
        End Using
        Run(mf, "MergePartsToolStripButton_Click", Nothing, EventArgs.Empty)
        CountMessageBoxes(Sub()
                              For Each ap In {first, second}
                                  Dim r = ap.Selection.Rect
                                  Dim click As New MouseEventArgs(MouseButtons.Left, 1, r.X + 2 + tv.AutoScrollPosition.X, r.Y + 2 + tv.AutoScrollPosition.Y, 0)
                                  Run(tv, "OnMouseDown", click)
                                  Run(tv, "OnMouseUp", click)
                              Next
                          End Sub)
        Assert.Equal(TrackView.SpecialModeEnum.None, tv.SpecialMode)
        Assert.Equal(44100, first.Format.nSamplesPerSec)
        Assert.Equal(22050, second.Format.nSamplesPerSec)
        mf.Project = mf.GetDefaultProject()
    End Sub

    ''' <summary>
    ''' A colour style and an undo snapshot read back what was saved; a file of the same kind that
    ''' holds some other type is refused before that type is made.
    ''' </summary>
    <Fact>
    Public Sub StyleAndProjectFilesReadOnlyTheirOwnTypes()
        Dim style As New ColorChooser With {.ButtonCheckedGradientBegin = Color.FromArgb(255, 10, 20, 30)}
        Dim m As New MemoryStream
        style.SaveStyle(m, False)
        m.Position = 0
        Dim read As New ColorChooser
        read.OpenStyle(m)
        Assert.Equal(Color.FromArgb(255, 10, 20, 30), read.ButtonCheckedGradientBegin)
        Dim other = Function()
                        Dim s As New MemoryStream
                        Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(s, New Hashtable From {{"a", 1}})
                        s.Position = 0
                        Return s
                    End Function
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Sub() read.OpenStyle(other()))
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() Project.OpenBinary(other()))
    End Sub

End Class
