Namespace Codecs
''' <summary>
''' An encoder: writes raw sample frames to a stream in its file format. CodecManager finds the
''' concrete classes by reflection; each needs public constructors taking (Stream, WaveFormat) and
''' (Stream, its AudioWriterConfigType).
''' </summary>
Public MustInherit Class AudioWriter
    Implements IDisposable

    Private _closed As Boolean

    Public MustOverride Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)

    Public Sub Write(ByVal buffer() As Byte)
        Write(buffer, 0, buffer.Length)
    End Sub

    ''' <summary>
    ''' Finishes the file and closes the stream. Calls after the first do nothing.
    ''' </summary>
    Public Sub Close()
        If _closed Then Return
        _closed = True
        OnClose()
    End Sub

    Protected MustOverride Sub OnClose()

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

End Namespace
