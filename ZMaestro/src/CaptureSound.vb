' Records audio from an input device, using WASAPI capture when the Windows major version is above
' 6 and the older wave-in API otherwise. Each captured buffer goes through waveIn_DataAvailable.
' That handler advances the byte position, can compute per-channel peaks and raise RenderBitmap
' with the raw bytes, and appends the bytes to the output stream when one was given.
' StartRecording and StopRecording use a flag so repeated calls do nothing, and Dispose stops
' recording before releasing the device.
Imports ZAudio.Wave

Public Class CaptureSound
    Implements IDisposable

    Public Event RenderBitmap(ByRef data As Byte(), ByVal dataLength As Integer)

    Dim WithEvents _waveIn As IWaveIn = Nothing
    Dim outStream As IO.Stream
    Private CaptureBufferSize As Integer = 0
    Private NextCaptureOffset As Integer = 0
    Private inputFormat As WaveFormat
    Private pos As Long = 0
    Dim MaxVolumes() As Double

    Public Sub New(ByVal s As IO.Stream, ByVal format As WaveFormat)
        outStream = s
        inputFormat = format

        ' Windows 7 and 8 report major version 6 and therefore take the wave-in branch.
        If System.Environment.OSVersion.Version.Major > 6 Then
            'Newer Windows versions use WASAPI capture.
            _waveIn = New ZAudio.CoreAudioApi.WasapiCapture()
        Else
            'Older Windows versions
            _waveIn = New WaveIn(WaveCallbackInfo.FunctionCallback())
            CType(_waveIn, WaveIn).BufferMillisconds = 200
        End If
        _waveIn.WaveFormat = format
    End Sub

    Private Sub waveIn_DataAvailable(ByVal sender As Object, ByVal e As WaveInEventArgs) Handles _waveIn.DataAvailable
        pos += e.BytesRecorded
        Dim channels = Format.Channels
        If CaptureVolume Then
            ' Sized for the device's channel count. Peaks restart at zero for every callback, so
            ' they describe the latest buffer only.
            Dim tempBuffer(channels - 1) As Double 'one per channel

            ' Peaks assume 16-bit interleaved samples: byte offset i belongs to channel (i \ 2)
            ' Mod channels, so in stereo offsets 0, 4 and 8 are left and 2, 6 and 10 are right.
            ' Dividing by 32767 and clipping to 1 makes -32768 read as 1.
            For i = 0 To e.BytesRecorded - 2 Step 2
                Dim channel = (i \ 2) Mod channels
                'Get max volume in this buffer
                Dim v = BitConverter.ToInt16(e.Buffer, i) / 32767.0R

                If v < 0 Then v = -v

                If v > 1 Then
                    v = 1
                End If
                If v > tempBuffer(channel) Then tempBuffer(channel) = v
            Next
            MaxVolumes = tempBuffer
        End If

        If CaptureBitmap Then
            RaiseEvent RenderBitmap(e.Buffer, e.BytesRecorded)
        End If

        If outStream IsNot Nothing Then
            'While recording
            outStream.Write(e.Buffer, 0, e.BytesRecorded)
        End If
    End Sub

    Public ReadOnly Property Format As WaveFormat
        Get
            'Can be different from the format if the wave wasn't supported.
            Return _waveIn.WaveFormat
        End Get
    End Property

    Public ReadOnly Property RecordingStarted As Boolean
        Get
            Return _recordingStarted
        End Get
    End Property

    ReadOnly Property ChannelVolumes As Double()
        Get
            If MaxVolumes IsNot Nothing Then
                Return MaxVolumes
            End If
            ' Before the first buffer arrives, reports two silent channels whatever the format.
            Return New Double() {0, 0}
        End Get
    End Property

    ReadOnly Property Position As Double
        Get
            ' Converts recorded bytes to seconds: 176400 bytes at BlockAlign 4 and 44100 Hz give
            ' 1.0.
            Return pos / Format.BlockAlign / Format.SampleRate
        End Get
    End Property

    Public Property CaptureVolume As Boolean = True
    Public Property CaptureBitmap As Boolean = True

    Private _recordingStarted As Boolean
    Public Sub StartRecording()
        ' The flag keeps the device from being started or stopped twice.
        If Not RecordingStarted Then
            _recordingStarted = True
            _waveIn.StartRecording()
        End If
    End Sub
    Public Sub StopRecording()
        If RecordingStarted Then
            _recordingStarted = False
            _waveIn.StopRecording()
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Stops capture before disposing the device; the output stream is only released,
                ' not disposed, so whoever supplied it must close it.
                If RecordingStarted = True Then
                    StopRecording()
                End If
                outStream = Nothing
                If _waveIn IsNot Nothing Then
                    _waveIn.Dispose()
                    _waveIn = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
