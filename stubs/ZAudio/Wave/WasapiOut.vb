' Plain stand-in for ZAudio's WasapiOut (WASAPI sound output): plays into no device; see PlayerStandIn.
Imports ZAudio.CoreAudioApi

Namespace ZAudio.Wave

    Public Class WasapiOut
        Inherits PlayerStandIn

        Public Sub New(ByVal shareMode As AudioClientShareMode, ByVal useEventSync As Boolean, ByVal latency As Integer, ByVal audioSession As Guid)
            MyBase.New(latency)
        End Sub

        ''' <summary>
        ''' WASAPI exists on Windows Vista (NT 6) and later.
        ''' </summary>
        Public Shared ReadOnly Property IsSupported As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
            End Get
        End Property

    End Class

End Namespace
