Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.DOM
Imports ZMaestro.Playback
Imports ZMaestroApp

''' <summary>
''' Jobs of the program's main window (003 MainForm) that no dialog or editor test reaches: the
''' media keys, saving and opening a project, and the audio export, each through MainForm's own
''' handlers.
''' </summary>
Public Class AppJobTests

    Private Const SoundFontFile As String = "/usr/share/sounds/sf2/TimGM6mb.sf2"

    Private Shared Sub Run(ByVal mf As MainForm, ByVal menuHandler As String)
        TestHelpers.Run(mf, menuHandler, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The default project with a part of three notes on its track, from measure 0 to 1.
    ''' </summary>
    Private Shared Function ProjectWithNotes(ByVal mf As MainForm) As Project
        Dim p = mf.GetDefaultProject()
        Dim part As New MIDIPart("Riff", 0, 1)
        For Each n In {60, 64, 67}
            part.Notes.Add(New Note((n - 60) / 16, 0.25, n, 100))
        Next
        p.Tracks(0).Parts.Add(part)
        Return p
    End Function

    ''' <summary>
    ''' C4, D1: the media Play key (WM_APPCOMMAND) starts playback, the play position moves on in
    ''' the views, and the Pause key stops it where it is.
    ''' </summary>
    <Fact>
    Public Sub MediaKeysPlayAndPauseTheProject()
        Dim mf = TheMainForm()
        mf.Project = ProjectWithNotes(mf)
        Dim player = CType(Member(mf, "player"), ProjectPlayer)
        player.DefaultSoundFont = SoundFontFile
        Dim wndProc = GetType(MainForm).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim key = Sub(command As AppCommands) wndProc.Invoke(mf, New Object() {Message.Create(mf.Handle, &H319, mf.Handle, New IntPtr(CInt(command) << 16))})
        key(AppCommands.APPCOMMAND_MEDIA_PLAY)
        Try
            Assert.True(player.Playing)
            Assert.True(WaitFor(Function() CType(Member(mf, "timSlider"), TimeSlider).CurrentPosition > 0.1))
        Finally
            key(AppCommands.APPCOMMAND_MEDIA_PAUSE)
        End Try
        Assert.False(player.Playing)
        Assert.True(player.PlayPosition > 0.1)
    End Sub

    ''' <summary>
    ''' A5, A3: File › Save of a project never saved asks for a file, writes the project there,
    ''' named after it, and lists it among the recent documents; File › Open brings its instrument,
    ''' drum and audio tracks back as the current project.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensAgainAndIsListedAsRecent()
        Dim mf = TheMainForm()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".zmm")
        Dim p = ProjectWithNotes(mf)
        Dim beat As New MIDIDrumPart("Beat", 0, 1)
        beat.Notes.Add(New Note(0, 0.0625, 36, 100))
        beat.Notes.Add(New Note(0.25, 0.0625, 38, 100))
        Dim take As New AudioPart("Take", 0, 1)
        take.EditableChannel(0) = New Short() {100, -200, 300, -400}
        take.EditableChannel(1) = New Short() {-5, 6, -7, 8}
        p.Tracks.Add(New MIDIDrumTrack)
        p.Tracks(1).Parts.Add(beat)
        p.Tracks.Add(New AudioTrack)
        p.Tracks(2).Parts.Add(take)
        mf.Project = p
        mf.Filename = ""
        Try
            Assert.Equal(0, AnswerDialogs(Sub() Run(mf, "SaveToolStripMenuItem_Click"), ChooseFile(file)))
            Assert.Equal(Path.GetFileNameWithoutExtension(file), p.Name)
            Dim recent = CType(Member(mf, "RecentDocumentsToolStripMenuItem"), ToolStripMenuItem).DropDownItems(0)
            Assert.Equal(file, CStr(recent.Tag))
            mf.Project = mf.GetDefaultProject()
            Assert.Equal(0, AnswerDialogs(Sub() Run(mf, "OpenToolStripMenuItem_Click"), ChooseFile(file)))
            Assert.Equal(file, mf.Filename)
            Dim q = mf.Project
            Assert.Equal({TrackPartType.MIDI, TrackPartType.MIDIDrum, TrackPartType.Audio}, q.Tracks.Select(Function(t) t.Type).ToArray)
            Assert.Equal({60, 64, 67}, CType(q.Tracks(0).Parts(0), MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray)
            Assert.Equal({36, 38}, CType(q.Tracks(1).Parts(0), MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray)
            Dim ap = CType(q.Tracks(2).Parts(0), AudioPart)
            Assert.Equal(44100, ap.Format.nSamplesPerSec)
            Assert.Equal(New Short() {100, -200, 300, -400}, ap.ReadOnlyChannel(0).ToArray)
            Assert.Equal(New Short() {-5, 6, -7, 8}, ap.ReadOnlyChannel(1).ToArray)
        Finally
            IO.File.Delete(file)
            mf.Filename = ""
        End Try
    End Sub

    ''' <summary>
    ''' B6: File › Export › Audio asks for a file, then for the options; the notes are rendered
    ''' through the SoundFont into a WAV file at the rate chosen, as long as the song plus the
    ''' extra seconds chosen, with sound where the notes are.
    ''' </summary>
    <Fact>
    Public Sub ExportToAudioWritesTheSongWithTheChosenOptions()
        Dim mf = TheMainForm()
        mf.Project = ProjectWithNotes(mf)
        CType(Member(mf, "player"), ProjectPlayer).DefaultSoundFont = SoundFontFile
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".wav")
        Try
            Dim boxes = AnswerDialogs(Sub() Run(mf, "ExportToAudioToolStripMenuItem_Click"),
                                      ChooseFile(file),
                                      Sub(dlg)
                                          CType(dlg.Controls.Find("cmbRate", True).Single(), ComboBox).SelectedItem = "48000"
                                          CType(dlg.Controls("numExtraSeconds"), NumericUpDown).Value = 1
                                          CType(dlg.Controls("btnOK"), Button).PerformClick()
                                      End Sub)
            Assert.Equal(0, boxes)
            Dim bytes = IO.File.ReadAllBytes(file)
            Assert.Equal(48000, BitConverter.ToInt32(bytes, 24))
            Dim data = Text.Encoding.ASCII.GetString(bytes).IndexOf("data") + 8
            ' 2 s (one measure at 120) and 1 s more, 16-bit stereo.
            Assert.Equal(3 * 48000 * 4, BitConverter.ToInt32(bytes, data - 4))
            Dim peak = 0
            For i = data To data + 48000 * 4 - 2 Step 2
                peak = Math.Max(peak, Math.Abs(CInt(BitConverter.ToInt16(bytes, i))))
            Next
            Assert.True(peak > 1000, "peak " & peak)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
