' Stand-in for ZAudio's IWavePlayer: an audio output device that plays an IWaveProvider.
Namespace ZAudio.Wave

    Public Interface IWavePlayer
        Inherits IDisposable

        Sub Init(ByVal waveProvider As IWaveProvider)
        Sub Play()
        Sub [Stop]()
        Property Volume As Single
        ''' <summary>
        ''' Whether playback stops by itself when the provider returns no more bytes.
        ''' </summary>
        Property AutoStop As Boolean
    End Interface

End Namespace
