' Stand-in for ZAudio's IWaveProvider: a source of PCM bytes in a known format.
Namespace ZAudio.Wave

    Public Interface IWaveProvider
        ReadOnly Property WaveFormat As WaveFormat
        Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
    End Interface

End Namespace
