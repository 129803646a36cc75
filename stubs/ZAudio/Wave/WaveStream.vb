' Stand-in for ZAudio's WaveStream: a read-only, seekable stream of PCM bytes that is also an IWaveProvider.
Namespace ZAudio.Wave

    Public MustInherit Class WaveStream
        Inherits IO.Stream
        Implements IWaveProvider

        Public MustOverride ReadOnly Property WaveFormat As WaveFormat Implements IWaveProvider.WaveFormat

        Private Function ReadWave(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer Implements IWaveProvider.Read
            Return Read(buffer, offset, count)
        End Function

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As IO.SeekOrigin) As Long
            Select Case origin
                Case IO.SeekOrigin.Begin
                    Position = offset
                Case IO.SeekOrigin.Current
                    Position += offset
                Case IO.SeekOrigin.End
                    Position = Length + offset
            End Select
            Return Position
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub

    End Class

End Namespace
