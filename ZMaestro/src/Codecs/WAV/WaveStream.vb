Imports System.IO

Namespace Codecs.WAV
''' <summary>
''' Reads a RIFF/WAVE file: the format from its "fmt " chunk and the sample frames of its "data"
''' chunk, as they are stored (AudioPart.FromAudioFile converts them).
''' </summary>
Public Class WaveStream
    Inherits AudioStream

    Private ReadOnly _stream As Stream
    Private ReadOnly _ownsStream As Boolean
    Private _format As WaveFormat
    Private _length As Long
    Private _position As Long

    Public Sub New(ByVal file As String)
        Me.New(New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read))
        _ownsStream = True
    End Sub

    ''' <summary>
    ''' Reads the header from the stream, which is left at the start of the samples.
    ''' </summary>
    Public Sub New(ByVal s As Stream)
        _stream = s
        ' The reader is not disposed, since that would close the stream.
        Dim r As New BinaryReader(s)
        If ReadId(r) <> "RIFF" Then Throw New FormatException("The file is not a WAV file.")
        r.ReadUInt32()
        If ReadId(r) <> "WAVE" Then Throw New FormatException("The file is not a WAV file.")
        Do
            Dim id = ReadId(r)
            Dim size As Long = r.ReadUInt32()
            If id = "fmt " Then
                Dim tag = r.ReadInt16()
                Dim channels = r.ReadInt16()
                Dim rate = r.ReadInt32()
                r.ReadInt32()
                r.ReadInt16()
                Dim bits = r.ReadInt16()
                Dim rest = size - 16
                ' WAVE_FORMAT_EXTENSIBLE: the real tag is the start of the sub-format GUID.
                If tag = &HFFFES AndAlso rest >= 24 Then
                    r.ReadBytes(8)
                    tag = r.ReadInt16()
                    rest -= 10
                End If
                r.ReadBytes(CInt(rest + size Mod 2))
                _format = New WaveFormat(rate, bits, channels)
                _format.wFormatTag = tag
            ElseIf id = "data" Then
                If _format Is Nothing Then Throw New FormatException("The WAV file has no format chunk before its data.")
                _length = size
                ' A length left open by a writer that could not seek is taken to run to the end.
                If s.CanSeek AndAlso s.Position + size > s.Length Then _length = s.Length - s.Position
                Exit Do
            Else
                r.ReadBytes(CInt(size + size Mod 2))
            End If
        Loop
    End Sub

    Private Shared Function ReadId(ByVal r As BinaryReader) As String
        Dim b = r.ReadBytes(4)
        If b.Length < 4 Then Throw New FormatException("The WAV file ends before its data chunk.")
        Return Text.Encoding.ASCII.GetString(b)
    End Function

    Public Overrides ReadOnly Property Format() As WaveFormat
        Get
            Return _format
        End Get
    End Property

    ''' <summary>
    ''' The length of the sample data in bytes.
    ''' </summary>
    Public Overrides ReadOnly Property Length() As Long
        Get
            Return _length
        End Get
    End Property

    Public Overrides Property Position() As Long
        Get
            Return _position
        End Get
        Set(ByVal value As Long)
            Throw New NotSupportedException()
        End Set
    End Property

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim n = _stream.Read(buffer, offset, CInt(Math.Min(count, _length - _position)))
        _position += n
        Return n
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _ownsStream Then _stream.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
