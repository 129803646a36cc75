Imports System.IO
Imports Xunit
Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestro.Codecs
Imports ZMaestro.AudioEffects
Imports ZMaestro.Progress
Imports ZMaestro.Core

''' <summary>
''' The jobs of the core library (004), each through its own code, then the rules they rest on.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' A project with a MIDI track (C-E-G), a drum track (bass drum, snare) and a stereo audio track.
    ''' </summary>
    Private Shared Function NewProject() As Project
        ' Later tests pick tracks by position (0 piano, 1 drums, 2 audio) and compare against
        ' these exact pitches, starts and samples, so reordering or changing anything here means
        ' changing those assertions too.
        Dim p As New Project
        p.Name = "Song"
        p.Tempo = 120
        Dim mt As New MIDITrack
        mt.Name = "Piano"
        Dim mp As New MIDIPart("Chords", 0, 1)
        mp.Notes.Add(New Note(0, 0.25, 60, 100))
        mp.Notes.Add(New Note(0.25, 0.25, 64, 100))
        mp.Notes.Add(New Note(0.5, 0.25, 67, 100))
        mt.Parts.Add(mp)
        p.Tracks.Add(mt)
        Dim dt As New MIDIDrumTrack
        dt.Name = "Drums"
        Dim dp As New MIDIDrumPart("Beat", 0, 1)
        dp.Notes.Add(New Note(0, 0.0625, 36, 100))
        dp.Notes.Add(New Note(0.25, 0.0625, 38, 100))
        dt.Parts.Add(dp)
        p.Tracks.Add(dt)
        Dim at As New AudioTrack
        at.Name = "Voice"
        Dim ap As New AudioPart("Take", 0, 1)
        ' Four samples per channel on two channels; the undo and part library tests expect exactly
        ' these values back.
        ap.EditableChannel(0) = New Short() {100, -200, 300, -400}
        ap.EditableChannel(1) = New Short() {-5, 6, -7, 8}
        at.Parts.Add(ap)
        p.Tracks.Add(at)
        Return p
    End Function

    ''' <summary>
    ''' CType throws InvalidCastException if the part is not a MIDIPart, such as an audio part.
    ''' </summary>
    Private Shared Function Pitches(ByVal p As Part) As Integer()
        Return CType(p, MIDIPart).Notes.Select(Function(n) n.Pitch).ToArray
    End Function

    ''' <summary>
    ''' A fresh Guid per call keeps file names apart; nothing is created here, and each caller
    ''' deletes the file in its own Finally.
    ''' </summary>
    Private Shared Function TempFile(ByVal ext As String) As String
        Return Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ext)
    End Function

#Region "Jobs"

    <Fact>
    Public Sub WritesAProjectToMIDIAndReadsItBack()
        Dim p = NewProject()
        Dim ms As New MemoryStream
        Dim mw As New MIDIWriter
        mw.Project = p
        mw.MIDIStream = ms
        ' The header must come before the tracks. The drum track goes to zero-based channel 9,
        ' which is MIDI channel 10, the General MIDI drum channel; that is why the reader gives
        ' back a MIDIDrum track.
        mw.WriteHeader()
        mw.WriteMIDITrack(CType(p.Tracks(0), MIDITrack), 0)
        mw.WriteMIDITrack(CType(p.Tracks(1), MIDITrack), 9)
        ' The reader starts from the stream's current position, so the stream is rewound after
        ' writing.
        ms.Position = 0
        Dim q = MIDIReader.MIDIToProject(ms)
        Assert.Equal({TrackPartType.MIDI, TrackPartType.MIDIDrum}, q.Tracks.Select(Function(t) t.Type).ToArray)
        Assert.Equal({60, 64, 67}, Pitches(q.Tracks(0).Parts(0)))
        Assert.Equal({0.0, 0.25, 0.5}, CType(q.Tracks(0).Parts(0), MIDIPart).Notes.Select(Function(n) n.Start).ToArray)
        Assert.Equal({36, 38}, Pitches(q.Tracks(1).Parts(0)))
    End Sub

    <Fact>
    Public Sub ImportsAndExportsWavThroughTheCodecManager()
        Dim f = TempFile(".wav")
        Try
            ' Samples are interleaved left then right, so channel 0 gets 1000, 2000, 32767 and
            ' channel 1 gets -1000, -2000, -32768.
            WriteWav(f, New WaveFormat(22050, 16, 2), New Short() {1000, -1000, 2000, -2000, 32767, -32768})
            Dim s = CodecManager.DecoderFromFilename(f).GetStream(f)
            Dim ap As AudioPart
            ' The decoder stream is closed in Finally even if FromAudioFile throws, so the file
            ' can still be deleted at the end.
            Try
                ap = AudioPart.FromAudioFile(s)
            Finally
                s.Close()
            End Try
            Assert.Equal(22050, ap.Format.nSamplesPerSec)
            Assert.Equal(2, CInt(ap.Format.nChannels))
            ' 1000 survives the 32767 / 32768 scaling because 999.97 rounds back to 1000.
            Assert.Equal(New Short() {1000, 2000, 32766}, ap.ReadOnlyChannel(0).ToArray)
            ' Samples are scaled by 32767 / 32768, so full scale becomes 32766 and -32767.
            Assert.Equal(New Short() {-1000, -2000, -32767}, ap.ReadOnlyChannel(1).ToArray)
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub RendersASegmentThroughTheSoundFontSynthesizer()
        Dim p = NewProject()
        ' With the audio track removed, the peak comes only from the synthesized MIDI and drum
        ' tracks.
        p.Tracks.RemoveAt(2)
        ' Half a second: the first note and the bass drum.
        Dim peak = RenderedPeak(p, 0, 0.5)
        Assert.True(peak > 1000, "peak " & peak)
    End Sub

    <Fact>
    Public Sub AppliesEachOfflineAudioEffectToTheSelection()
        ' The selection covers samples 2000 to 26999, leaving 2000 samples before it and 3000
        ' after it that must stay unchanged.
        Const n As Integer = 30000, st As Integer = 2000, ln As Integer = 25000
        ' The sine has a period of 100 samples (441 Hz at 44100 Hz), an amplitude of 8000, and is
        ' the same on both channels.
        Dim sine As Func(Of Integer, Integer, Integer) = Function(c, i) CInt(8000 * Math.Sin(2 * Math.PI * i / 100))
        Dim checked As New List(Of String)
        ' Case Else throws for any registered effect without a check, and the final count ties the
        ' list to the fourteen names handled below.
        For Each info In AudioEffectManager.Effects
            Dim fx = CType(Activator.CreateInstance(info.Type), AudioEffect)
            fx.SampleRate = 44100
            Dim input As Func(Of Integer, Integer, Integer) = sine
            Dim check As Action(Of Short()(), Short()())
            Select Case info.Type.Name
                Case "Invert"
                    ' Channel 1 is checked so that an effect touching only channel 0 fails.
                    check = Sub(a, b) Assert.Equal(-a(1)(st + 25), CInt(b(1)(st + 25)))
                Case "Reverse"
                    ' Reversal maps offset k of the selection to offset ln - 1 - k, so offset 10
                    ' lands at ln - 11.
                    check = Sub(a, b) Assert.Equal(a(0)(st + 10), b(0)(st + ln - 11))
                Case "Normalize"
                    check = Sub(a, b) Assert.InRange(b(0).Skip(st).Take(ln).Max(Function(x) Math.Abs(CInt(x))), 32766, 32767)
                Case "HighPassFilter"
                    CType(fx, HighPassFilter).Frequency = 1000
                    ' A constant 10000 is pure DC, so after 25000 samples through a 1 kHz high
                    ' pass the end of the selection should sit near zero.
                    input = Function(c, i) 10000
                    check = Sub(a, b) Assert.InRange(CInt(b(0)(st + ln - 1)), -100, 100)
                Case "LowPassFilter"
                    CType(fx, LowPassFilter).Frequency = 100
                    ' Alternating signs are the Nyquist frequency (22050 Hz), far above the 100 Hz
                    ' cutoff, so the output must fall under a tenth of the input.
                    input = Function(c, i) If(i Mod 2 = 0, 10000, -10000)
                    check = Sub(a, b) Assert.InRange(CInt(b(0)(st + ln - 1)), -1000, 1000)
                Case "Level"
                    ' Scaled to a 6400 peak, the output must exceed 8320 (1.3 times that peak)
                    ' while leaving room below full scale.
                    input = Function(c, i) CInt(sine(c, i) * 0.8)
                    check = Sub(a, b) Assert.True(b(0).Skip(st).Take(ln).Max > 1.3 * a(0).Skip(st).Take(ln).Max)
                Case "WhiteNoise", "RedNoise"
                    ' With silent input, any nonzero sample in the selection can only come from
                    ' the generated noise.
                    input = Function(c, i) 0
                    check = Sub(a, b) Assert.Contains(b(0).Skip(st).Take(ln), Function(x) x <> 0)
                Case "PitchShift"
                    CType(fx, PitchShift).Semitones = 12
                    check = Sub(a, b)
                                ' An octave up doubles the frequency, so the zero crossings.
                                Dim ratio = Crossings(b(0), st + 2000, ln - 4000) / Crossings(a(0), st + 2000, ln - 4000)
                                Assert.InRange(ratio, 1.8, 2.2)
                            End Sub
                Case "StereoWiden"
                    input = Function(c, i) If(c = 0, 1000, 200)
                    check = Sub(a, b)
                                Assert.Equal(1200S, b(0)(st))
                                Assert.Equal(0S, b(1)(st))
                            End Sub
                Case "Chorus"
                    ' The impulse sits at the first selected sample, so its delayed copies land
                    ' inside the selection.
                    input = Function(c, i) If(i = st, 10000, 0)
                    ' Each voice repeats the impulse 40 ms after the one before at -6 dB.
                    check = Sub(a, b) Assert.InRange(CInt(b(0)(st + 3527)), 4950, 5050)
                Case "Echo"
                    ' 0.25 s at 44100 Hz is 11025 samples; each repeat halves, so 10000 becomes
                    ' about 5000 and then about 2500 at 22050.
                    CType(fx, Echo).Delay = 0.25
                    input = Function(c, i) If(i = st, 10000, 0)
                    check = Sub(a, b)
                                Assert.InRange(CInt(b(0)(st + 11025)), 4950, 5050)
                                Assert.InRange(CInt(b(0)(st + 22050)), 2450, 2550)
                            End Sub
                Case "Compressor"
                    ' A sine near full scale gives the compressor something to reduce; its peak
                    ' must fall below 85% of the input's.
                    input = Function(c, i) CInt(32000 * Math.Sin(2 * Math.PI * i / 100))
                    check = Sub(a, b) Assert.True(b(0).Skip(st).Take(ln).Max < 0.85 * a(0).Skip(st).Take(ln).Max)
                Case "Decimator"
                    ' Rate 0.5 holds every second input sample for two samples.
                    check = Sub(a, b)
                                ' Offset 11 is a held sample and matches the input within
                                ' rounding; offset 12 repeats it.
                                Assert.InRange(b(0)(st + 11) - a(0)(st + 11), -1, 1)
                                Assert.Equal(b(0)(st + 11), b(0)(st + 12))
                            End Sub
                Case Else
                    Throw New Xunit.Sdk.XunitException("No check for the effect " & info.Type.Name)
            End Select
            Dim before(1)() As Short, after(1)() As Short
            For c = 0 To 1
                before(c) = New Short(n - 1) {}
                For i = 0 To n - 1
                    before(c)(i) = CShort(input(c, i))
                Next
                ' Clone copies the Short values, so before keeps the input while after is changed
                ' in place.
                after(c) = CType(before(c).Clone, Short())
            Next
            fx.ProcessBuffers(after, st, ln)
            check(before, after)
            ' Only the selection changes.
            For c = 0 To 1
                Assert.Equal(before(c).Take(st), after(c).Take(st))
                Assert.Equal(before(c).Skip(st + ln), after(c).Skip(st + ln))
            Next
            checked.Add(info.Type.Name)
        Next
        Assert.Equal(14, checked.Count)
    End Sub

    ''' <summary>
    ''' A sign change is counted only when the new sample is nonzero, so a pass through an exact
    ''' zero (positive, 0, negative) counts once, not twice.
    ''' </summary>
    Private Shared Function Crossings(ByVal s As Short(), ByVal start As Integer, ByVal len As Integer) As Double
        Dim n = 0
        For i = start + 1 To start + len - 1
            If Math.Sign(CInt(s(i - 1))) <> Math.Sign(CInt(s(i))) AndAlso s(i) <> 0 Then n += 1
        Next
        Return n
    End Function

    <Fact>
    Public Sub UndoesAndRedoesAnEdit()
        ' UndoRedo is shared state: InitUndo and ClearUndos drop steps left by other tests, and
        ' Exit releases it at the end.
        UndoRedo.InitUndo()
        UndoRedo.ClearUndos()
        Dim p = NewProject()
        ' The undo step is saved before the edit, so it holds the three-track state to return to.
        UndoRedo.SaveUndo(p, "Delete Track")
        p.Tracks.RemoveAt(0)
        Assert.Equal("Delete Track", UndoRedo.Undos(UndoRedo.currentUndo).Name)
        Assert.True(UndoRedo.SaveNeeded)

        ' Undo returns the restored project, and the test goes on with that returned object.
        Dim undone = UndoRedo.Undo(p)
        Assert.Equal(3, undone.Tracks.Count)
        Assert.Equal({60, 64, 67}, Pitches(undone.Tracks(0).Parts(0)))
        Assert.Equal(New Short() {100, -200, 300, -400}, CType(undone.Tracks(2).Parts(0), AudioPart).ReadOnlyChannel(0).ToArray)
        ' With a single step undone nothing is left to undo, and the step moves to currentUndo +
        ' 1, where Redo finds it.
        Assert.False(UndoRedo.CanUndo)
        Assert.Equal("Delete Track", UndoRedo.Undos(UndoRedo.currentUndo + 1).Name)

        Dim redone = UndoRedo.Redo(undone)
        Assert.Equal({TrackPartType.MIDIDrum, TrackPartType.Audio}, redone.Tracks.Select(Function(t) t.Type).ToArray)
        Assert.False(UndoRedo.CanRedo)
        UndoRedo.Exit()
    End Sub

    <Fact>
    Public Sub SavesAPartLibraryAndLoadsIt()
        Dim f = TempFile(".zmp")
        Try
            Dim l As New PartLibraries.Library
            l.Part = NewProject().Tracks(2).Parts(0)
            l.Author = "Me"
            l.Key = Key.E
            Using s As New FileStream(f, FileMode.Create)
                l.SavePackage(s)
            End Using
            ' Deferred: the samples are read only by FinishLoad.
            Dim m = PartLibraries.Library.Load(f, True)
            Assert.True(m.DeferredLoad)
            m.FinishLoad()
            Assert.Equal("Me", m.Author)
            Assert.Equal(Key.E, m.Key)
            Assert.Equal(New Short() {-5, 6, -7, 8}, CType(m.Part, AudioPart).ReadOnlyChannel(1).ToArray)
        Finally
            File.Delete(f)
        End Try
    End Sub

#End Region

#Region "Rules and error paths"

    <Fact>
    Public Sub TaskProgressSplitsEachTaskIntoItsSubTasks()
        Dim tp As New TaskProgress
        Dim w As New ProgressWrapper
        Dim last As New SingleProgressProvider
        w.Receiver = last
        w.Provider = tp
        ' The whole job is split into halves; the first half is then split into two even
        ' sub-tasks, so halfway through the first sub-task is 0.5 × 0.5 × 0.5 = 0.125.
        tp.StartFractionedTask({0.5, 0.5})
        tp.StartEvenFractionedTask(2)
        tp.SetProgress(0.5)
        Assert.Equal(0.125, last.GetProgress, 6)
        tp.NextTask()
        tp.NextTask()
        ' The last sub-task done, the parent moves on to its second half.
        Assert.Equal(0.5, last.GetProgress, 6)
        tp.SetProgress(0.5)
        ' Halfway through the second half gives 0.5 + 0.5 × 0.5 = 0.75; the 6 is the number of
        ' decimal places compared.
        Assert.Equal(0.75, last.GetProgress, 6)
    End Sub

    <Fact>
    Public Sub ExtensibleFloatWavIsReadAsFloat()
        Dim m As New MemoryStream
        Dim b As New BinaryWriter(m)
        b.Write("RIFF".ToCharArray) : b.Write(0UI) : b.Write("WAVE".ToCharArray)
        ' A LIST chunk of odd size 3 is followed by its pad byte, as RIFF requires, so the reader
        ' must skip the pad to find the fmt chunk.
        b.Write("LIST".ToCharArray) : b.Write(3UI) : b.Write(New Byte() {1, 2, 3, 0})
        b.Write("fmt ".ToCharArray) : b.Write(40UI)
        ' This is the extensible format tag followed by one channel, 48000 Hz, 192000 bytes per
        ' second, 4-byte blocks and 32 bits; the sub-format's leading value 3 is what the reader
        ' must report as the format tag.
        b.Write(&HFFFES) : b.Write(1S) : b.Write(48000) : b.Write(192000) : b.Write(4S) : b.Write(32S)
        b.Write(22S) : b.Write(32S) : b.Write(4) : b.Write(3S) : b.Write(New Byte(13) {})
        ' Two floats fill 8 bytes: 0.5 becomes 16384, and -2.0, beyond full scale, is held at
        ' -32767.
        b.Write("data".ToCharArray) : b.Write(8UI) : b.Write(0.5F) : b.Write(-2.0F)
        m.Position = 0
        Dim s As New Codecs.WAV.WaveStream(m)
        Assert.Equal(3S, s.Format.wFormatTag)
        Dim ap = AudioPart.FromAudioFile(s)
        Assert.Equal(New Short() {16384, -32767}, ap.ReadOnlyChannel(0).ToArray)
    End Sub

    <Fact>
    Public Sub WaveStreamRefusesDataThatIsNotWav()
        ' The bytes begin with a MIDI header, not RIFF, so the constructor must throw
        ' FormatException.
        Assert.Throws(Of FormatException)(Function() New Codecs.WAV.WaveStream(New MemoryStream(Text.Encoding.ASCII.GetBytes("MThd not a wave file"))))
    End Sub

    <Fact>
    Public Sub CodecsAreChosenByExtensionIgnoringCase()
        ' An upper-case extension on a full path still finds the wave encoder, while an unknown
        ' extension gives Nothing instead of throwing.
        Assert.Equal("WaveWriter", CodecManager.EncoderFromFilename("/tmp/SONG.WAV").GetWriter(New MemoryStream, New WaveFormat).GetType.Name)
        Assert.Null(CodecManager.DecoderFromFilename("song.xyz"))
        Assert.Equal(44100, CodecManager.Encoders(0).GetBasicConfig(New WaveFormat(44100, 16, 2)).Format.nSamplesPerSec)
    End Sub

    <Fact>
    Public Sub ANewUndoDropsTheStepsUndone()
        UndoRedo.ClearUndos()
        Dim p = NewProject()
        UndoRedo.SaveUndo(p, "One")
        ' After two saves and one undo, "Two" is redoable; saving "Three" discards it, leaving One
        ' and Three.
        UndoRedo.SaveUndo(p, "Two")
        p = UndoRedo.Undo(p)
        Assert.True(UndoRedo.CanRedo)
        UndoRedo.SaveUndo(p, "Three")
        Assert.False(UndoRedo.CanRedo)
        Assert.Equal({"One", "Three"}, UndoRedo.Undos.Select(Function(u) u.Name).ToArray)
        UndoRedo.ClearUndos()
        Assert.False(UndoRedo.CanUndo)
        Assert.False(UndoRedo.SaveNeeded)
        UndoRedo.Exit()
    End Sub

    <Fact>
    Public Sub VolumeChangesCarryTheirContext()
        Dim ctx = Guid.NewGuid
        Dim seen As New List(Of String)
        ' The handlers compare the volume and the Guid as they arrive, so the recorded strings
        ' show whether both reached each event unchanged.
        Dim onPlayback As New Playback.VolumeManager.PlaybackVolumeChangedEventHandler(Sub(s, e) seen.Add("playback " & (e.NewVolume = 0.5F) & " " & (e.EventContext = ctx)))
        Dim onUI As New Playback.VolumeManager.UIVolumeChangedEventHandler(Sub(s, e) seen.Add("ui " & (e.NewVolume = 0.5F) & " " & (e.EventContext = ctx)))
        AddHandler Playback.VolumeManager.PlaybackVolumeChanged, onPlayback
        AddHandler Playback.VolumeManager.UIVolumeChanged, onUI
        ' A single UI volume call raises both events, playback first, as the expected order shows.
        Playback.VolumeManager.SetUIVolume(0.5F, ctx)
        ' The handlers are removed before asserting, so a failure cannot leave them attached to
        ' the shared events.
        RemoveHandler Playback.VolumeManager.PlaybackVolumeChanged, onPlayback
        RemoveHandler Playback.VolumeManager.UIVolumeChanged, onUI
        Assert.Equal({"playback True True", "ui True True"}, seen.ToArray)
    End Sub

    <Fact>
    Public Sub APartMovesByTheSemitonesBetweenTwoKeys()
        Dim mp = CType(NewProject().Tracks(0).Parts(0), MIDIPart)
        ' C to E is four semitones, so 60, 64, 67 become 64, 68, 71.
        mp.Transpose(Key.C, Key.E)
        Assert.Equal({64, 68, 71}, Pitches(mp))
    End Sub

#End Region

End Class
