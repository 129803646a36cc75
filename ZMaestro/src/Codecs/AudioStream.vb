Imports System.IO

Namespace Codecs
''' <summary>
''' A decoder: reads the audio of a file as raw sample frames in the given Format. CodecManager
''' finds the concrete classes by reflection; each needs a public constructor taking a file name.
''' </summary>
Public MustInherit Class AudioStream
    Inherits Stream

    ''' <summary>
    ''' The format of the samples Read returns.
    ''' </summary>
    Public MustOverride ReadOnly Property Format() As WaveFormat

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Flush()
    End Sub

    Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
        Throw New NotSupportedException()
    End Function

    Public Overrides Sub SetLength(ByVal value As Long)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Throw New NotSupportedException()
    End Sub
End Class
End Namespace
