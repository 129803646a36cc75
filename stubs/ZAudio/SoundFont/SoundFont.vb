' Stand-in for ZAudio's SoundFont reader: hands on to NAudio's SoundFont parser, which reads the
' SoundFont 2 file and its INFO chunk (bank name, author, copyright, comments).
Namespace ZAudio.SoundFont

    Public Class SoundFont

        Private ReadOnly _sf As NAudio.SoundFont.SoundFont

        Public Sub New(ByVal fileName As String)
            _sf = New NAudio.SoundFont.SoundFont(fileName)
        End Sub

        ''' <summary>
        ''' The INFO chunk: BankName, Author, Copyright, Comments, ...
        ''' </summary>
        Public ReadOnly Property FileInfo As NAudio.SoundFont.InfoChunk
            Get
                Return _sf.FileInfo
            End Get
        End Property

    End Class

End Namespace
