' Stand-in for ZAudio's IWaveIn: an audio capture device that raises recorded buffers.
Namespace ZAudio.Wave

    Public Interface IWaveIn
        Inherits IDisposable

        Property WaveFormat As WaveFormat
        Sub StartRecording()
        Sub StopRecording()
        Event DataAvailable As EventHandler(Of WaveInEventArgs)
    End Interface

    Public Class WaveInEventArgs
        Inherits EventArgs

        Private ReadOnly _buffer() As Byte
        Private ReadOnly _bytes As Integer

        Public Sub New(ByVal buffer() As Byte, ByVal bytes As Integer)
            _buffer = buffer
            _bytes = bytes
        End Sub

        Public ReadOnly Property Buffer As Byte()
            Get
                Return _buffer
            End Get
        End Property

        Public ReadOnly Property BytesRecorded As Integer
            Get
                Return _bytes
            End Get
        End Property
    End Class

End Namespace
