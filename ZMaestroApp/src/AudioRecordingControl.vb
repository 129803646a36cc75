Imports ZMaestro
Imports ZMaestro.DOM

''' <summary>
''' Records the sound card's input into an audio track. While recording, the track shows a growing
''' part (Track.RecordingPart) and the meters show the input level; at the stop the audio becomes
''' a part of the track at the position where recording started.
''' </summary>
Public Class AudioRecordingControl
    Implements ITrackRecorder

    Private ReadOnly _track As Track
    Private _capture As CaptureSound
    Private _stream As IO.MemoryStream
    Private _start As Double
    Private _tempo As Double

    ''' <summary>
    ''' The format asked of the capture device: CD quality stereo.
    ''' </summary>
    Public Shared ReadOnly RecordFormat As New ZAudio.Wave.WaveFormat(44100, 16, 2)

    Public Sub New(ByVal t As Track)
        ' This call is required by the designer.
        InitializeComponent()

        _track = t
        HeadingControl1.Text = If(String.IsNullOrEmpty(t.Name), "Audio", t.Name)
    End Sub

    Public ReadOnly Property Track() As Track Implements ITrackRecorder.Track
        Get
            Return _track
        End Get
    End Property

    Public Sub StartRecording(ByVal position As Double, ByVal tempo As Double) Implements ITrackRecorder.StartRecording
        _start = position
        _tempo = tempo
        _stream = New IO.MemoryStream
        _capture = New CaptureSound(_stream, RecordFormat)
        _capture.CaptureBitmap = False
        _track.RecordingPart = New AudioPart("Recording", position, 1 / 16)
        _capture.StartRecording()
        levelTimer.Start()
        lblStatus.Text = "Recording..."
    End Sub

    ''' <summary>
    ''' The recording part grows with the play position.
    ''' </summary>
    Public Sub UpdateStep(ByVal position As Double) Implements ITrackRecorder.UpdateStep
        If _track.RecordingPart IsNot Nothing Then _track.RecordingPart.Length = Math.Max(1 / 16, position - _start)
    End Sub

    ''' <summary>
    ''' Turns what was captured into an audio part. Nothing is added when nothing was captured.
    ''' </summary>
    Public Sub StopRecording() Implements ITrackRecorder.StopRecording
        If _capture Is Nothing Then Exit Sub
        levelTimer.Stop()
        _capture.StopRecording()
        Dim format As ZAudio.Wave.WaveFormat = _capture.Format
        _capture.Dispose()
        _capture = Nothing
        _track.RecordingPart = Nothing
        mtrLeft.Level = 0
        mtrRight.Level = 0

        Dim part As AudioPart = CreatePart(_stream.ToArray(), format, _start, _tempo)
        _stream = Nothing
        If part Is Nothing Then
            lblStatus.Text = "Nothing was recorded."
            Exit Sub
        End If
        Dim length As Double = part.Length
        part.Length = 1 / 16
        _track.Parts.Add(part)
        ' The part is fitted between the parts already in the track.
        TrackView.SetPartValues(part.Start, length, 0, _track, part)
        lblStatus.Text = "Recorded " & Math.Round(part.ReadOnlyChannel(0).Count / part.Format.nSamplesPerSec, 1).ToString() & " seconds."
    End Sub

    ''' <summary>
    ''' Splits interleaved 16-bit samples into the channels of a new part; its length in measures
    ''' comes from the duration at the tempo, four beats to the measure.
    ''' </summary>
    Private Shared Function CreatePart(ByVal data As Byte(), ByVal format As ZAudio.Wave.WaveFormat, ByVal start As Double, ByVal tempo As Double) As AudioPart
        Dim frames As Integer = data.Length \ format.BlockAlign
        If frames = 0 Then Return Nothing
        Dim part As New AudioPart("Recording", start)
        part.Format = New ZMaestro.Codecs.WaveFormat(format.SampleRate, 16, format.Channels)
        For ch = 0 To format.Channels - 1
            Dim samples(frames - 1) As Short
            For i = 0 To frames - 1
                samples(i) = BitConverter.ToInt16(data, i * format.BlockAlign + ch * 2)
            Next
            part.EditableChannel(ch) = samples
        Next
        part.RecordedTempo = tempo
        part.Length = tempo / 60 / 4 * (frames / format.SampleRate)
        Return part
    End Function

    Private Sub levelTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles levelTimer.Tick
        If _capture Is Nothing Then Exit Sub
        Dim levels As Double() = _capture.ChannelVolumes
        mtrLeft.Level = levels(0)
        mtrRight.Level = levels(Math.Min(1, levels.Length - 1))
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.AudioRecorder
    End Sub

End Class
