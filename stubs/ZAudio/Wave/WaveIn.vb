' Plain stand-in for ZAudio's WaveIn (the waveIn recording device): records from the input file
' named by ZMAESTRO_CAPTURE_WAV (see CaptureStandIn), or silence.
Namespace ZAudio.Wave

    Public Class WaveIn
        Inherits CaptureStandIn

        Public Sub New(ByVal callbackInfo As WaveCallbackInfo)
        End Sub

        ''' <summary>
        ''' Length of each recorded buffer in milliseconds.
        ''' </summary>
        Public Property BufferMillisconds As Integer
            Get
                Return BufferMilliseconds
            End Get
            Set(ByVal value As Integer)
                BufferMilliseconds = value
            End Set
        End Property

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
