Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' Jobs that run through MainForm's record mode and its window: recording from the capture
''' device into an armed track, and a project file dropped on the window.
''' </summary>
Public Class MiscJobTests

    ''' <summary>
    ''' A WAV file of 3 s of a 440 Hz tone at amplitude 8000, 44.1 kHz 16-bit stereo.
    ''' </summary>
    Private Shared Function ToneFile() As String
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".wav")
        ' Interleaved: value i belongs to frame i \ 2, the same in both channels.
        WriteWav(file, New ZMaestro.Codecs.WaveFormat(44100, 16, 2), Enumerable.Range(0, 44100 * 3 * 2).Select(Function(i) CShort(8000 * Math.Sin(2 * Math.PI * 440 * (i \ 2) / 44100))).ToArray)
        Return file
    End Function

    ''' <summary>
    ''' H1: an armed audio track puts the arrangement in record mode; Play records the capture
    ''' device's sound until Play is pressed again, which adds it as a part and leaves record mode.
    ''' </summary>
    <Fact>
    Public Sub ArmedAudioTrackRecordsTheCaptureFromPlayToStop()
        Dim mf = TheMainForm()
        Dim wav = ToneFile()
        Environment.SetEnvironmentVariable("ZMAESTRO_CAPTURE_WAV", wav)
        Dim p = mf.GetDefaultProject()
        Dim t As New AudioTrack
        p.Tracks.Add(t)
        mf.Project = p
        Dim trkView = CType(Member(mf, "trkView"), TrackView)
        Try
            t.Selection.IsRecording = True
            UIEvents.RaiseEnterRecordMode(t)
            Assert.Equal(TrackView.SpecialModeEnum.Recording, trkView.SpecialMode)
            Run(mf, "playControls_PlayClicked")
            Assert.True(WaitFor(Function() t.RecordingPart IsNot Nothing AndAlso t.RecordingPart.Length >= 0.5))
            Run(mf, "playControls_PlayClicked")
        Finally
            If UIEvents.IsRecording Then UIEvents.RaiseLeaveAllRecordMode()
            Environment.SetEnvironmentVariable("ZMAESTRO_CAPTURE_WAV", Nothing)
            IO.File.Delete(wav)
        End Try
        Assert.False(UIEvents.IsRecording)
        Assert.Equal(TrackView.SpecialModeEnum.None, trkView.SpecialMode)
        Dim part = CType(t.Parts.Single(), AudioPart)
        Assert.True(part.Length >= 0.5)
        Assert.True(part.EditableChannel(0).Max() > 4000)
    End Sub

    ''' <summary>
    ''' A3: one project file dropped on the main window opens it; any other file is refused.
    ''' </summary>
    <Fact>
    Public Sub ProjectFileDroppedOnTheWindowOpens()
        Dim mf = TheMainForm()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".zmm")
        Dim p = mf.GetDefaultProject()
        p.Tracks(0).Parts.Add(New MIDIPart("Dropped", 0, 1))
        mf.Project = p
        mf.Filename = file
        Try
            mf.Save()
            mf.Project = mf.GetDefaultProject()
            UndoRedo.ClearUndos()
            Dim drag = Function(f As String) New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {f}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
            Dim wav = drag("song.wav")
            Run(mf, "OnDragEnter", wav)
            Assert.Equal(DragDropEffects.None, wav.Effect)
            Dim zmm = drag(file)
            Run(mf, "OnDragEnter", zmm)
            Assert.Equal(DragDropEffects.Copy, zmm.Effect)
            Run(mf, "OnDragDrop", zmm)
            Assert.Equal("Dropped", mf.Project.Tracks(0).Parts(0).Name)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Help › Sample Projects hands the Samples folder beside the program, with its sample project,
    ''' to the shell's opener (here a script in its place that writes down what it was given).
    ''' </summary>
    <Fact>
    Public Sub SampleProjectsMenuOpensTheSamplesFolder()
        Dim mf = TheMainForm()
        Dim bin = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)).FullName
        Dim opener = Path.Combine(bin, "xdg-open"), given = Path.Combine(bin, "given")
        IO.File.WriteAllText(opener, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & given & """" & vbLf)
        Process.Start("chmod", "+x """ & opener & """").WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Run(mf, "SampleProjectsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.True(WaitFor(Function() IO.File.Exists(given) AndAlso IO.File.ReadAllText(given) <> ""))
            Dim folder = IO.File.ReadAllText(given).Trim()
            Assert.Equal("Samples", Path.GetFileName(folder))
            Assert.NotEmpty(Directory.GetFiles(folder, "*.zmm"))
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Directory.Delete(bin, True)
        End Try
    End Sub

End Class
