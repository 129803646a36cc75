' Holds one channel's playback settings and a list of MIDIEvent values that MIDIWriter fills and
' sorts while building a track.
Namespace Playback.LowLevel
Public Class MIDIChannel

    Public Channel As Byte = 0
    Public Bank As Byte = 0
    Public Patch As Byte = 0
    Public Velocity As Byte = 255
    Public Pan As Byte = 63
    Public CurrentEvent As Integer = 0
    Public SoundFont As String = ""
    Public Track As DOM.MIDITrack

    Public ReadOnly Events As New Generic.List(Of MIDIEvent)

End Class
End Namespace
