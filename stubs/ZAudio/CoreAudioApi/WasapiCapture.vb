' Plain stand-in for ZAudio's WasapiCapture (the WASAPI recording device): records from the input
' file named by ZMAESTRO_CAPTURE_WAV (see ZAudio.Wave.CaptureStandIn), or silence.
Imports ZAudio.Wave

Namespace ZAudio.CoreAudioApi

    Public Class WasapiCapture
        Implements IWaveIn

        Public Event DataAvailable As EventHandler(Of WaveInEventArgs) Implements IWaveIn.DataAvailable

        Private ReadOnly _capture As CaptureStandIn

        Public Sub New()
            _capture = New CaptureStandIn(Sub(b, n) RaiseEvent DataAvailable(Me, New WaveInEventArgs(b, n)))
        End Sub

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

    Public Enum AudioClientShareMode
        [Shared]
        Exclusive
    End Enum

End Namespace
