' Plain stand-in for the CD drive, a device these machines lack: it reports no drive, so there is
' no table of contents to read and no track to open. Only the members CDImportForm calls.

''' <summary>
''' An audio track in a CD's table of contents.
''' </summary>
Public Class CDTrack
    Public Number As Integer
    ''' <summary>
    ''' The length in sectors (75 a second).
    ''' </summary>
    Public Sectors As Integer
End Class

Public Class CDDrive

    ''' <summary>
    ''' The names of the CD drives: none here.
    ''' </summary>
    Public Shared Function GetDrives() As String()
        Return New String() {}
    End Function

    ''' <summary>
    ''' The audio tracks of the CD in the drive.
    ''' </summary>
    Public Shared Function ReadTracks(ByVal drive As String) As List(Of CDTrack)
        Throw New IO.IOException("There is no CD drive " & drive & ".")
    End Function

    ''' <summary>
    ''' A track's audio as WAV data (44.1 kHz, 16-bit stereo).
    ''' </summary>
    Public Shared Function OpenTrack(ByVal drive As String, ByVal number As Integer) As IO.Stream
        Throw New IO.IOException("There is no CD drive " & drive & ".")
    End Function

End Class
