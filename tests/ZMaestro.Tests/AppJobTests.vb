Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.DOM
Imports ZMaestro.Playback
Imports ZMaestroApp

''' <summary>
''' Jobs of the program's main window (003 MainForm) that no dialog or editor test reaches: the
''' media keys, saving and opening a project, and the audio export, each through MainForm's own
''' members.
''' </summary>
Public Class AppJobTests

    Private Const SoundFontFile As String = "/usr/share/sounds/sf2/TimGM6mb.sf2"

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
    ''' A5, A3: Save writes the project to its file and lists it among the recent documents; Open
    ''' brings the notes back as the current project, named after the file.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensAgainAndIsListedAsRecent()
        Dim mf = TheMainForm()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".zmm")
        mf.Project = ProjectWithNotes(mf)
        mf.Filename = file
        Try
            mf.Save()
            Assert.True(IO.File.Exists(file))
            Dim recent = CType(Member(mf, "RecentDocumentsToolStripMenuItem"), ToolStripMenuItem).DropDownItems(0)
            Assert.Equal(file, CStr(recent.Tag))
            mf.Project = mf.GetDefaultProject()
            Assert.True(mf.Open(file))
            Assert.Equal(file, mf.Filename)
            Assert.Equal({60, 64, 67}, CType(mf.Project.Tracks(0).Parts(0), MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' B6: the audio export renders the notes through the SoundFont into a WAV file as long as the
    ''' song plus the extra seconds, with sound where the notes are.
    ''' </summary>
    <Fact>
    Public Sub AudioExportWritesTheRenderedSongToWav()
        Dim mf = TheMainForm()
        mf.Project = ProjectWithNotes(mf)
        Dim player = CType(Member(mf, "player"), ProjectPlayer)
        player.DefaultSoundFont = SoundFontFile
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".wav")
        Dim argsType = GetType(MainForm).GetNestedType("ExportAudioArgs", BindingFlags.NonPublic)
        Dim args = Activator.CreateInstance(argsType, True)
        Dim values As New Dictionary(Of String, Object) From {{"Filename", file}, {"Project", mf.Project}, {"Player", player}, {"SampleRate", 22050}, {"ExtraSeconds", 1.0},
            {"Config", ZMaestro.Codecs.CodecManager.EncoderFromFilename(file).GetBasicConfig(New ZMaestro.Codecs.WaveFormat(22050, 16, 2))}}
        For Each v In values
            argsType.GetField(v.Key).SetValue(args, v.Value)
        Next
        Try
            Dim work = GetType(MainForm).GetMethod("ExportAudioWork", BindingFlags.Instance Or BindingFlags.NonPublic)
            work.Invoke(mf, New Object() {args, New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}})
            Dim bytes = IO.File.ReadAllBytes(file)
            Dim data = Text.Encoding.ASCII.GetString(bytes).IndexOf("data") + 8
            ' 2 s (one measure at 120) and 1 s more, 16-bit stereo.
            Assert.Equal(3 * 22050 * 4, BitConverter.ToInt32(bytes, data - 4))
            Dim peak = 0
            For i = data To data + 22050 * 4 - 2 Step 2
                peak = Math.Max(peak, Math.Abs(CInt(BitConverter.ToInt16(bytes, i))))
            Next
            Assert.True(peak > 1000, "peak " & peak)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
