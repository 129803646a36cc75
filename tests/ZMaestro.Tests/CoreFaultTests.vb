Imports System.IO
Imports Xunit
Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestro.AudioEffects
Imports ZMaestro.Codecs

''' <summary>
''' Slips of the core library (004) in playback, project files, effects, audio parts and MIDI import,
''' each on the input that showed it.
''' </summary>
Public Class CoreFaultTests

    <Fact>
    Public Sub ANoteEndingAtThePlayStartIsNotStruckAgain()
        ' Playback (or a loop) starts at measure 2. A note of measure 1 that ends there is not heard;
        ' one that sounds across the start (0.5 to 1.5) is.
        For Each noteStart In {0.0, 0.5}
            Dim p As New Project
            p.Tempo = 120
            Dim mt As New MIDITrack
            Dim mp As New MIDIPart("A", 0, 2)
            mp.Notes.Add(New Note(noteStart, 1, 60, 100))
            mt.Parts.Add(mp)
            p.Tracks.Add(mt)
            ' One measure, two seconds.
            Dim peak = RenderedPeak(p, 1, 2)
            Assert.True((peak < 100) = (noteStart = 0), "note at " & noteStart & ", peak " & peak)
        Next
    End Sub

    <Fact>
    Public Sub DrumKitsSurviveOpeningIncludingOldDuplicateAttributes()
        Dim p As New Project
        For Each kit As Byte In {25, 26}
            Dim dt As New MIDIDrumTrack
            dt.InstrumentCode = kit
            p.Tracks.Add(dt)
        Next
        Dim m As New MemoryStream
        p.SaveXML(m, False, False)
        ' An old file also carries a second, stale InstrumentCode on the second drum track.
        Dim xml = Text.Encoding.UTF8.GetString(m.ToArray).Replace("InstrumentCode=""26""", "InstrumentCode=""26"" InstrumentCode=""0""")
        Dim q = Project.OpenXML(New MemoryStream(Text.Encoding.UTF8.GetBytes(xml)), True, False)
        Assert.Equal({25, 26}, q.Tracks.Select(Function(t) CInt(CType(t, MIDITrack).InstrumentCode)).ToArray)
    End Sub

    <Fact>
    Public Sub EchoChorusLevelAndNormalizeGiveTheirSetResult()
        Dim impulse = Function(len As Integer) As Short()()
                          Dim b = New Short()() {New Short(len - 1) {}}
                          b(0)(0) = 10000
                          Return b
                      End Function
        ' The echo sounds once the delay, rounded to samples, has passed.
        For Each setting In {Tuple.Create(22050, 0.25, 5512), Tuple.Create(44100, 0.07, 3087)}
            Dim echo As New Echo With {.SampleRate = setting.Item1, .Delay = setting.Item2}
            Dim b = impulse(setting.Item3 + 10)
            echo.ProcessBuffers(b, 0, b(0).Length)
            Assert.InRange(CInt(b(0)(setting.Item3)), 4950, 5050)
        Next
        ' Each voice of the chorus comes 40 ms after the one before.
        Dim chorus As New Chorus With {.SampleRate = 44100, .Extras = 3}
        Dim c = impulse(6000)
        chorus.ProcessBuffers(c, 0, c(0).Length)
        Assert.Equal({1763, 3527, 5291}, Enumerable.Range(1, 5999).Where(Function(x) c(0)(x) <> 0).ToArray)
        Assert.InRange(CInt(c(0)(5291)), 4950, 5050)
        ' An overload keeps its sign.
        Dim level As New Level With {.SampleRate = 44100}
        Dim l = New Short()() {New Short() {-32768}}
        level.ProcessBuffers(l, 0, 1)
        Assert.Equal(-30193S, l(0)(0))
        ' Each channel is brought to full scale by its own peak.
        Dim n = New Short()() {New Short() {16384, -100}, New Short() {8192, 100}}
        Dim norm As New Normalize
        norm.ProcessBuffers(n, 0, 2)
        Assert.Equal({32767S, 32767S}, {n(0)(0), n(1)(0)})
    End Sub

    <Fact>
    Public Sub AudioOfHalfTheRateIsResampledToTheFullLength()
        Dim ap As New AudioPart("Paste", 0, 1)
        ap.Format = New WaveFormat(22050, 16, 1)
        ap.EditableChannel(0) = New Short() {1, 2, 3, 4}
        ap.Resample(44100)
        Assert.Equal(New Short() {1, 1, 2, 2, 3, 3, 4, 4}, ap.ReadOnlyChannel(0).ToArray)
    End Sub

    <Fact>
    Public Sub AnImportedDrumTrackKeepsItsName()
        Dim b As New List(Of Byte)
        b.AddRange(Text.Encoding.ASCII.GetBytes("MThd"))
        b.AddRange({0, 0, 0, 6, 0, 1, 0, 1, 0, 4})
        Dim body As New List(Of Byte) From {0, &HFF, 3, 5}
        body.AddRange(Text.Encoding.ASCII.GetBytes("Drums"))
        ' Bass drum on channel 10 for one quarter note, then the end of the track.
        body.AddRange({0, &H99, 36, 100, 4, &H89, 36, 0, 0, &HFF, &H2F, 0})
        b.AddRange(Text.Encoding.ASCII.GetBytes("MTrk"))
        b.AddRange({0, 0, 0, CByte(body.Count)})
        b.AddRange(body)
        Dim q = MIDIReader.MIDIToProject(New MemoryStream(b.ToArray))
        Assert.Equal(TrackPartType.MIDIDrum, q.Tracks(0).Type)
        Assert.Equal("Drums", q.Tracks(0).Name)
        Assert.Equal({36}, CType(q.Tracks(0).Parts(0), MIDIPart).Notes.Select(Function(x) x.Pitch).ToArray)
    End Sub

    ''' <summary>
    ''' A stereo audio part played into three output channels fills the first two, and the
    ''' project's pan, turned fully right, moves each frame's left into its right.
    ''' </summary>
    <Fact>
    Public Sub AudioIsMixedAndPannedIntoEachFrameOfAThreeChannelOutput()
        Dim p As New Project
        Dim t As New AudioTrack With {.Volume = 100}
        Dim take As New AudioPart("Take", 0, 1) With {.OneShot = True}
        take.EditableChannel(0) = Enumerable.Repeat(1000S, 4410).ToArray
        take.EditableChannel(1) = Enumerable.Repeat(2000S, 4410).ToArray
        t.Parts.Add(take)
        p.Tracks.Add(t)
        p.PanTimeline.Add(New TimelineEvent(0, 100))
        p.UsePanTimeline = True
        Dim buff = Rendered(p, 0, 100, 3)
        Dim frame = Function(i As Integer) Enumerable.Range(0, 3).Select(Function(c) CInt(BitConverter.ToInt16(buff, i * 6 + c * 2))).ToArray
        ' The synthesizer's dither may add a step to the first two channels.
        For Each i In {50, 99}
            Assert.Equal({0, 0}, {frame(i)(0), frame(i)(2)})
            Assert.InRange(frame(i)(1), 2998, 3002)
        Next
    End Sub

    ''' <summary>
    ''' A clone of a project has its own copy of the project's volume and pan timelines, in use as
    ''' in the original.
    ''' </summary>
    <Fact>
    Public Sub ACloneOfAProjectKeepsItsTimelines()
        Dim p As New Project
        p.VolumeTimeline.Add(New TimelineEvent(1, 40))
        p.UseVolumeTimeline = True
        p.PanTimeline.Add(New TimelineEvent(2, 70))
        Dim q = CType(p.Clone(), Project)
        Assert.True(q.UseVolumeTimeline)
        Assert.False(q.UsePanTimeline)
        Assert.Equal(40.0, q.VolumeTimeline.GetInterpolatedValue(1))
        Assert.Equal(70.0, q.PanTimeline.GetInterpolatedValue(2))
        Assert.NotSame(p.VolumeTimeline, q.VolumeTimeline)
    End Sub

End Class
