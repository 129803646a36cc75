Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports Xunit
Imports ZMaestro
Imports ZMaestro.AudioEffects
Imports ZMaestro.Codecs
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestro.PartLibraries
Imports ZMaestro.Playback.LowLevel
Imports ZMaestroApp

''' <summary>
''' The program's jobs from its start: start-up, the command line, the File menu's revert, exit and
''' imports, the part menu's audio import and part exports, and the limits of the Lite edition; each
''' through My.Application or the handlers the main form joins, answered as a user would.
''' </summary>
Public Class ProgramJobTests

#Region "Helpers"
    ''' <summary>
    ''' A designer item of the main form or of one of its controls, Friend to the program.
    ''' </summary>
    Private Shared Function Item(ByVal owner As Control, ByVal name As String) As ToolStripItem
        Return CType(Member(owner, name), ToolStripItem)
    End Function

    Private Shared Function TempFile(ByVal ext As String) As String
        Return Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ext)
    End Function

    ''' <summary>
    ''' A standard MIDI file of one track, 96 ticks to the quarter: a one-byte SysEx escape packet
    ''' (F7, its length, its data), a tempo of 400 beats a minute, then C4 and E4, a quarter each.
    ''' </summary>
    Private Shared Function MidiFile() As String
        Dim file = TempFile(".mid")
        IO.File.WriteAllBytes(file, New Byte() {&H4D, &H54, &H68, &H64, 0, 0, 0, 6, 0, 0, 0, 1, 0, 96, &H4D, &H54, &H72, &H6B, 0, 0, 0, 31,
                                                 0, &HF7, 1, &HF7, 0, &HFF, &H51, 3, &H2, &H49, &HF0, 0, &H90, 60, 100, 96, &H80, 60, 0, 0, &H90, 64, 100, 96, &H80, 64, 0, 0, &HFF, &H2F, 0})
        Return file
    End Function

    ''' <summary>
    ''' One second of a 22.05 kHz 16-bit stereo square wave, written by the program's WAV encoder.
    ''' </summary>
    Private Shared Function WavFile() As String
        Dim file = TempFile(".wav")
        Dim frames = Enumerable.Range(0, 22050 * 2).Select(Function(i) CShort(If((i \ 2 \ 100) Mod 2 = 0, 6000, -6000))).ToArray
        WriteWav(file, New WaveFormat(22050, 16, 2), frames)
        Return file
    End Function

    ''' <summary>
    ''' Right-clicks the arrangement, painted first, where the function of it says, which opens the
    ''' menu of that name as for the user (closed again here); gives the arrangement.
    ''' </summary>
    Private Shared Function RightClick(ByVal mf As MainForm, ByVal at As Func(Of TrackView, Point), ByVal menu As String) As TrackView
        Dim trkView = Arrangement(mf)
        PaintNow(trkView, "OnFullPaint")
        Dim p = at(trkView)
        Run(trkView, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0))
        CType(Member(trkView, menu), ContextMenuStrip).Close()
        Return trkView
    End Function

    ''' <summary>
    ''' Clicks the menu item of the owner, choosing the file in the file dialog it opens; gives
    ''' the file's bytes then, and deletes it.
    ''' </summary>
    Private Shared Function Chosen(ByVal owner As Control, ByVal menuItem As String, ByVal file As String) As Byte()
        Try
            Answering(Sub() Item(owner, menuItem).PerformClick(), DialogResult.OK, file)
            Return IO.File.ReadAllBytes(file)
        Finally
            IO.File.Delete(file)
        End Try
    End Function

    ''' <summary>
    ''' The main window coming on screen with the command line given, as MainForm.Shown takes it.
    ''' </summary>
    Private Shared Sub ShownWith(ByVal mf As MainForm, ByVal arg As String)
        TheApplication(arg)
        AwaitingAudio(mf, Sub() Run(mf, "MainForm_Shown", mf, EventArgs.Empty))
    End Sub

    ''' <summary>
    ''' Runs the action, which raises MainForm.Shown. Shown starts the preview synthesizer on a pool
    ''' thread; this waits for it, so that no two starts overlap, and closes it after, so that
    ''' other tests open it with their SoundFont.
    ''' </summary>
    Private Shared Sub AwaitingAudio(ByVal mf As MainForm, ByVal action As Action)
        Dim synth = CType(GetType(MainForm).GetField("FluidSynthPlayBack", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(mf), FluidSynthSynthesizer)
        synth.Close()
        action()
        WaitFor(Function() synth.Engaged)
        synth.Close()
    End Sub

    ''' <summary>
    ''' A project of n instrument tracks, the first holding a part named "Saved".
    ''' </summary>
    Private Shared Function ProjectOfTracks(ByVal n As Integer) As Project
        Dim p As New Project With {.Name = "Song"}
        For i = 1 To n
            p.Tracks.Add(New MIDITrack)
        Next
        p.Tracks(0).Parts.Add(New MIDIPart("Saved", 0, 1))
        Return p
    End Function

    ''' <summary>
    ''' A file of a process in /proc, or nothing where it is gone or not ours to read.
    ''' </summary>
    Private Shared Function ProcFile(ByVal dir As String, ByVal name As String) As String
        Try
            Return IO.File.ReadAllText(Path.Combine(dir, name))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shows the main window as at the program's start, with no command line: it comes up with the
    ''' welcome dialog, closed here. Mono raises Shown once a form, so its flag is cleared first.
    ''' </summary>
    Private Shared Sub ShowWindow(ByVal mf As MainForm)
        TheApplication()
        GetType(Form).GetField("shown_raised", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(mf, False)
        Using closeWelcome As New Timer With {.Interval = 100}
            AddHandler closeWelcome.Tick, Sub()
                                              For Each f In Application.OpenForms.OfType(Of WelcomeForm)().ToArray
                                                  f.Close()
                                              Next
                                          End Sub
            closeWelcome.Start()
            AwaitingAudio(mf, AddressOf mf.Show)
        End Using
    End Sub

    ''' <summary>
    ''' Sets the main form back to a fresh project with nothing to save.
    ''' </summary>
    Private Shared Sub Fresh(ByVal mf As MainForm)
        mf.Project = mf.GetDefaultProject()
        mf.Filename = ""
        UndoRedo.SaveNeeded = False
    End Sub
#End Region

#Region "Start-up, revert, exit"
    ''' <summary>
    ''' A1: My.Application's start-up loads the codecs and effects, makes the main form with the
    ''' default project, and the window then comes on screen (the welcome dialog closed) with the
    ''' splash gone.
    ''' </summary>
    <Fact>
    Public Sub StartUpReadiesTheProgramAndShowsTheMainWindow()
        Dim app = TheApplication()
        Dim codecsInited = GetType(CodecManager).GetField("_inited", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim effectsInited = GetType(AudioEffectManager).GetField("hasInited", BindingFlags.Static Or BindingFlags.NonPublic)
        ' As before the first start: nothing loaded.
        CodecManager.Decoders.Clear()
        CodecManager.Encoders.Clear()
        AudioEffectManager.Effects.Clear()
        codecsInited.SetValue(Nothing, False)
        effectsInited.SetValue(Nothing, False)
        Run(app, "OnStartup", New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {})))
        Assert.True(CBool(codecsInited.GetValue(Nothing)))
        Assert.True(CBool(effectsInited.GetValue(Nothing)))
        Assert.NotNull(CodecManager.DecoderFromFilename("a.wav"))
        Assert.NotEmpty(AudioEffectManager.Effects)
        Assert.Equal(128, Instruments.Instruments.Count)
        Run(app, "OnCreateMainForm")
        Dim mf = CType(app.GetType.GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(app, Nothing), MainForm)
        Assert.Same(TheMainForm(), mf)
        Assert.IsType(Of MIDITrack)(mf.Project.Tracks.Single())
        ShowWindow(mf)
        Try
            Assert.True(WaitFor(Function() Not CType(app.GetType.GetProperty("SplashThread").GetValue(app, Nothing), Threading.Thread).IsAlive))
            Assert.True(mf.Visible)
            Assert.Contains("New Project", mf.Text)
        Finally
            mf.Hide()
        End Try
    End Sub

    ''' <summary>
    ''' A4: File › Revert to Last Saved, answered Yes, puts the saved project back in place of the
    ''' changes made since.
    ''' </summary>
    <Fact>
    Public Sub RevertBringsBackTheSavedProject()
        Dim mf = TheMainForm()
        Dim file = TempFile(".zmm")
        mf.Project = ProjectOfTracks(1)
        mf.Filename = file
        Try
            mf.Save()
            mf.Project.Tracks(0).Parts(0).Name = "Changed"
            mf.Project.Tracks.Add(New AudioTrack)
            Assert.Equal(1, Answering(Sub() Item(mf, "RevertToLastSavedToolStripMenuItem").PerformClick(), DialogResult.Yes))
            Assert.Equal("Saved", mf.Project.Tracks.Single().Parts(0).Name)
        Finally
            IO.File.Delete(file)
            Fresh(mf)
        End Try
    End Sub

    ''' <summary>
    ''' A7: File › Exit with unsaved changes asks to save: No lets the window close without
    ''' writing the file; Cancel keeps it open.
    ''' </summary>
    <Fact>
    Public Sub ExitAsksToSaveAndNoClosesUnsavedCancelStays()
        Dim mf = TheMainForm()
        Fresh(mf)
        Dim file = TempFile(".zmm")
        mf.Filename = file
        Dim closing As Boolean?
        Dim keepOpen As FormClosingEventHandler = Sub(s, e)
                                                      closing = Not e.Cancel
                                                      e.Cancel = True
                                                  End Sub
        AddHandler mf.FormClosing, keepOpen
        ShowWindow(mf)
        Try
            For Each answer In {DialogResult.No, DialogResult.Cancel}
                UndoRedo.SaveNeeded = True
                closing = Nothing
                Assert.Equal(1, Answering(Sub() Item(mf, "ExitToolStripMenuItem").PerformClick(), answer))
                Assert.Equal(answer = DialogResult.No, closing)
                Assert.False(IO.File.Exists(file))
            Next
        Finally
            RemoveHandler mf.FormClosing, keepOpen
            mf.Hide()
            Fresh(mf)
        End Try
    End Sub
#End Region

#Region "Imports and exports"
    ''' <summary>
    ''' B1: File › Import › From MIDI makes a new unsaved project of the chosen file, named after
    ''' it, with its notes and tempo (faster than the tempo box goes).
    ''' </summary>
    <Fact>
    Public Sub ImportFromMIDIMakesAProjectOfTheFile()
        Dim mf = TheMainForm()
        Fresh(mf)
        Dim file = MidiFile()
        Chosen(mf, "ImportFromMIDIToolStripMenuItem", file)
        Assert.Equal(Path.GetFileNameWithoutExtension(file), mf.Project.Name)
        Assert.Equal("", mf.Filename)
        Assert.Equal({60, 64}, CType(mf.Project.Tracks.Single().Parts.Single(), MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray)
        Assert.Equal(400, mf.Project.Tempo)
        Fresh(mf)
    End Sub

    ''' <summary>
    ''' B2: File › Import › From Audio makes a project of one audio track holding the file's sound
    ''' as a part as long as the file (1 s at tempo 120 is half a measure).
    ''' </summary>
    <Fact>
    Public Sub ImportFromAudioMakesAnAudioProjectOfTheFile()
        Dim mf = TheMainForm()
        Fresh(mf)
        Dim file = WavFile()
        Chosen(mf, "ImportFromAudioToolStripMenuItem", file)
        Dim part = CType(CType(mf.Project.Tracks.Single(), AudioTrack).Parts.Single(), AudioPart)
        Assert.Equal(file, part.OriginalFile)
        Assert.Equal(0.5, part.Length, 3)
        Assert.Equal(22050, part.ReadOnlyChannel(1).Count)
        Assert.Equal(-6000S, part.ReadOnlyChannel(1)(100))
        Fresh(mf)
    End Sub

    ''' <summary>
    ''' B4: a right-click on an empty spot of an audio track, then Import › Import from Audio,
    ''' adds the chosen file there as a part as long as its sound.
    ''' </summary>
    <Fact>
    Public Sub TrackMenuImportsAnAudioFileAsAPartWhereClicked()
        Dim mf = TheMainForm()
        Dim p As New Project
        p.Tracks.Add(New AudioTrack)
        mf.Project = p
        Dim trkView = RightClick(mf, Function(tv) New Point(CInt(tv.MeasureSize * 2), 5), "TrackMenu")
        Dim file = WavFile()
        Chosen(trkView, "ImportAudioFileToolStripMenuItem", file)
        Dim part = CType(p.Tracks(0).Parts.Single(), AudioPart)
        Assert.Equal(2.0, part.Start)
        Assert.Equal(0.5, part.Length, 3)
        Assert.Equal(file, part.OriginalFile)
        Fresh(mf)
    End Sub

    ''' <summary>
    ''' B7: the part menu's Export › Export to Audio File writes the selected audio part's samples,
    ''' interleaved, as a 16-bit WAV file.
    ''' </summary>
    <Fact>
    Public Sub PartMenuExportsAnAudioPartToWav()
        Dim mf = TheMainForm()
        Dim p As New Project
        Dim part As New AudioPart("Take", 1, 1)
        part.EditableChannel(0) = New Short() {100, -200, 300}
        part.EditableChannel(1) = New Short() {-5, 6, -7}
        part.Selection.IsSelected = True
        p.Tracks.Add(New AudioTrack)
        p.Tracks(0).Parts.Add(part)
        mf.Project = p
        Dim bytes = Chosen(RightClick(mf, Function(tv) Middle(tv, part), "PartMenu"), "ExportToAudioFileToolStripMenuItem", TempFile(".wav"))
        Dim samples(5) As Short
        Buffer.BlockCopy(bytes, bytes.Length - 12, samples, 0, 12)
        Assert.Equal(New Short() {100, -5, -200, 6, 300, -7}, samples)
        Fresh(mf)
    End Sub

    ''' <summary>
    ''' B8: the part menu's Export › Export to MIDI File writes the selected part as a MIDI file of
    ''' its notes, starting at 0; the part stays where it is.
    ''' </summary>
    <Fact>
    Public Sub PartMenuExportsAPartToMidi()
        Dim mf = TheMainForm()
        Dim p = ProjectOfTracks(1)
        Dim part = CType(p.Tracks(0).Parts(0), MIDIPart)
        part.Start = 2
        part.Notes.Add(New Note(0, 0.25, 62, 100))
        part.Notes.Add(New Note(0.5, 0.25, 69, 100))
        part.Selection.IsSelected = True
        mf.Project = p
        Dim bytes = Chosen(RightClick(mf, Function(tv) Middle(tv, part), "PartMenu"), "ExportToMIDIFileToolStripMenuItem", TempFile(".mid"))
        Dim read = CType(MIDIReader.MIDIToProject(New MemoryStream(bytes)).Tracks.Single().Parts.Single(), MIDIPart)
        Assert.Equal(0.0, read.Start)
        Assert.Equal({62, 69}, read.Notes.Select(Function(n) n.Pitch).ToArray)
        Assert.Equal(2.0, part.Start)
        Fresh(mf)
    End Sub
#End Region

#Region "Command line"
    ''' <summary>
    ''' C1: a file on the command line, when the main window shows: a .zmm opens, a .mid is
    ''' imported as a new project, and a .zmp is copied into the user's part library once the user
    ''' agrees.
    ''' </summary>
    <Fact>
    Public Sub CommandLineFilesOpenImportOrJoinTheLibrary()
        Dim mf = TheMainForm()
        Fresh(mf)
        Dim zmm = TempFile(".zmm"), mid = MidiFile(), zmp = TempFile(".zmp")
        Dim joined = Path.Combine(PartLibraries.GetUserFolderPath(), Path.GetFileName(zmp))
        ProjectOfTracks(2).SavePackage(zmm)
        IO.File.WriteAllText(zmp, "library")
        Try
            ShownWith(mf, zmm)
            Assert.Equal(zmm, mf.Filename)
            Assert.Equal("Saved", mf.Project.Tracks(0).Parts.Single().Name)
            ShownWith(mf, mid)
            Assert.Equal("", mf.Filename)
            Assert.Equal(2, CType(mf.Project.Tracks.Single().Parts.Single(), MIDIPart).Notes.Count)
            Assert.Equal(1, Answering(Sub() ShownWith(mf, zmp), DialogResult.Yes))
            Assert.Equal("library", IO.File.ReadAllText(joined))
        Finally
            For Each f In {zmm, mid, zmp, joined}
                IO.File.Delete(f)
            Next
            TheApplication()
            Fresh(mf)
        End Try
    End Sub

    ''' <summary>
    ''' C1: /task activate (the jump list's Buy Pro task) starts the program again with /activate,
    ''' for the activation form, and ends at once, without a main window.
    ''' </summary>
    <Fact>
    Public Sub TaskActivateRestartsTheProgramToActivate()
        Dim mark = Guid.NewGuid.ToString
        Dim info As New ProcessStartInfo("mono", """" & New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath & """ /task activate") With {.UseShellExecute = False}
        info.EnvironmentVariables("ZMAESTRO_TEST_MARK") = mark
        Using first = Process.Start(info)
            Dim ended = first.WaitForExit(30000)
            If Not ended Then first.Kill()
            Assert.True(ended)
            Assert.Equal(0, first.ExitCode)
        End Using
        ' The program started again inherits the mark.
        Dim again = Directory.GetDirectories("/proc").Where(Function(d) ProcFile(d, "cmdline").Contains("ZMaestroApp.exe") AndAlso ProcFile(d, "environ").Contains(mark)).ToArray
        Try
            Assert.Equal(1, again.Length)
            Assert.EndsWith(vbNullChar & "/activate" & vbNullChar, ProcFile(again(0), "cmdline"))
        Finally
            For Each d In again
                Process.GetProcessById(CInt(Path.GetFileName(d))).Kill()
            Next
        End Try
    End Sub
#End Region

#Region "Lite limits"
    ''' <summary>
    ''' Lite: in a project of three tracks, New Track › Instrument Track is refused with a message;
    ''' the project keeps three.
    ''' </summary>
    <Fact>
    Public Sub LiteRefusesAFourthTrack()
        Dim mf = TheMainForm()
        mf.Project = ProjectOfTracks(3)
        Try
            Assert.Equal(1, CountMessageBoxes(Sub() Item(mf, "NewSoftwareInstrumentTrackToolStripMenuItem").PerformClick()))
            Assert.Equal(3, mf.Project.Tracks.Count)
        Finally
            Fresh(mf)
        End Try
    End Sub

    ''' <summary>
    ''' Lite: File › Open of a project of four tracks asks to open it read-only; Yes opens it with
    ''' saving turned off and "(Read-Only)" in the title.
    ''' </summary>
    <Fact>
    Public Sub LiteOpensAProjectOfFourTracksReadOnly()
        Dim mf = TheMainForm()
        Fresh(mf)
        Dim file = TempFile(".zmm")
        ProjectOfTracks(4).SavePackage(file)
        Try
            Assert.Equal(1, Answering(Sub() Item(mf, "OpenToolStripMenuItem").PerformClick(), DialogResult.Yes, file))
            Assert.Equal(4, mf.Project.Tracks.Count)
            Assert.True(mf.ReadOnly)
            Assert.False(Item(mf, "SaveToolStripMenuItem").Enabled)
            Assert.Contains("(Read-Only)", mf.Text)
        Finally
            IO.File.Delete(file)
            Fresh(mf)
        End Try
    End Sub

    ''' <summary>
    ''' Lite: with a track on the clipboard and three in the project, the project menu offers Paste
    ''' Track, which is refused with a message; the project keeps three.
    ''' </summary>
    <Fact>
    Public Sub LiteRefusesToPasteAFourthTrack()
        Dim mf = TheMainForm()
        mf.Project = ProjectOfTracks(3)
        Clipboard.SetData("Z-MaestroTrack", New MIDITrack With {.Name = "Copied"})
        Try
            Run(mf, "ProjectMenu_Opening", Nothing, New CancelEventArgs)
            Assert.Equal(1, CountMessageBoxes(Sub() Item(mf, "PasteTrackToolStripMenuItem").PerformClick()))
            Assert.Equal(3, mf.Project.Tracks.Count)
        Finally
            Clipboard.Clear()
            Fresh(mf)
        End Try
    End Sub
#End Region

End Class
