' Plain stand-in for ZAudio's DirectSoundOut (DirectSound output): plays into no device; see PlayerStandIn.
Namespace ZAudio.Wave

    Public Class DirectSoundOut
        Inherits PlayerStandIn

        Public Sub New(ByVal latency As Integer)
            MyBase.New(latency)
        End Sub

    End Class

End Namespace
