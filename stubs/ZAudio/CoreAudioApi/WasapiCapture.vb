' Plain stand-in for ZAudio's WasapiCapture (the WASAPI recording device): records from the input
' file named by ZMAESTRO_CAPTURE_WAV (see ZAudio.Wave.CaptureStandIn), or silence.
Imports ZAudio.Wave

Namespace ZAudio.CoreAudioApi

    Public Class WasapiCapture
        Inherits CaptureStandIn

    End Class

    Public Enum AudioClientShareMode
        [Shared]
    End Enum

End Namespace
