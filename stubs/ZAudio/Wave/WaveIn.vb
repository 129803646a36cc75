' Plain stand-in for ZAudio's WaveIn (the waveIn recording device): records from the input file
' named by ZMAESTRO_CAPTURE_WAV (see CaptureStandIn), or silence.
Namespace ZAudio.Wave

    Public Class WaveIn
        Implements IWaveIn

        Public Event DataAvailable As EventHandler(Of WaveInEventArgs) Implements IWaveIn.DataAvailable

        Private ReadOnly _capture As CaptureStandIn

        Public Sub New()
            Me.New(WaveCallbackInfo.FunctionCallback())
        End Sub

        Public Sub New(ByVal callbackInfo As WaveCallbackInfo)
            _capture = New CaptureStandIn(Sub(b, n) RaiseEvent DataAvailable(Me, New WaveInEventArgs(b, n)))
        End Sub

        ''' <summary>
        ''' Length of each recorded buffer in milliseconds.
        ''' </summary>
        Public Property BufferMillisconds As Integer
            Get
                Return _capture.BufferMilliseconds
            End Get
            Set(ByVal value As Integer)
                _capture.BufferMilliseconds = value
            End Set
        End Property

        Public Property WaveFormat As WaveFormat Implements IWaveIn.WaveFormat
            Get
                Return _capture.Format
            End Get
            Set(ByVal value As WaveFormat)
                _capture.Format = value
            End Set
        End Property

        Public Sub StartRecording() Implements IWaveIn.StartRecording
            _capture.Start()
        End Sub

        Public Sub StopRecording() Implements IWaveIn.StopRecording
            _capture.Stop()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _capture.Stop()
        End Sub

    End Class

    ''' <summary>
    ''' How a waveIn/waveOut device reports back; only function callbacks (a background thread) exist here.
    ''' </summary>
    Public Class WaveCallbackInfo

        Private Sub New()
        End Sub

        Public Shared Function FunctionCallback() As WaveCallbackInfo
            Return New WaveCallbackInfo()
        End Function

    End Class

End Namespace
