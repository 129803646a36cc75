Namespace Playback
''' <summary>
''' The program's playback volume. A change made through SetUIVolume is announced to the
''' playback side (PlaybackVolumeChanged) and to the other volume controls (UIVolumeChanged), with
''' the context of the caller so that it can recognise its own change.
''' </summary>
Public Module VolumeManager
    Private _sessionId As Guid

    Public Event PlaybackVolumeChanged(ByVal sender As Object, ByVal e As VolumeChangedEventArgs)
    Public Event UIVolumeChanged(ByVal sender As Object, ByVal e As VolumeChangedEventArgs)

    ''' <summary>
    ''' Opens the program's audio session.
    ''' </summary>
    Public Sub Init()
        If _sessionId = Guid.Empty Then _sessionId = Guid.NewGuid
    End Sub

    ''' <summary>
    ''' The id of the program's audio session, handed to the audio output.
    ''' </summary>
    Public Function GetSessionId() As Guid
        Init()
        Return _sessionId
    End Function

    ''' <summary>
    ''' Sets the playback volume, 0 to 1.
    ''' </summary>
    Public Sub SetUIVolume(ByVal volume As Single, ByVal context As Guid)
        Dim e As New VolumeChangedEventArgs(volume, context)
        RaiseEvent PlaybackVolumeChanged(Nothing, e)
        RaiseEvent UIVolumeChanged(Nothing, e)
    End Sub
End Module

Public Class VolumeChangedEventArgs
    Inherits EventArgs

    Private ReadOnly _newVolume As Single
    Private ReadOnly _eventContext As Guid

    Public Sub New(ByVal newVolume As Single, ByVal eventContext As Guid)
        _newVolume = newVolume
        _eventContext = eventContext
    End Sub

    Public ReadOnly Property NewVolume() As Single
        Get
            Return _newVolume
        End Get
    End Property

    Public ReadOnly Property EventContext() As Guid
        Get
            Return _eventContext
        End Get
    End Property
End Class
End Namespace
