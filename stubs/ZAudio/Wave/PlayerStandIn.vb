' Plain stand-in for a sound-card output device (shared by WasapiOut and DirectSoundOut): there is
' no sound device here, so it pulls the provider's bytes at real-time pace on a background thread
' and drops them. Positions that the program derives from the bytes read advance as in playback.
Namespace ZAudio.Wave

    Public MustInherit Class PlayerStandIn
        Implements IWavePlayer

        Private ReadOnly _latency As Integer
        Private _provider As IWaveProvider
        Private _thread As Threading.Thread
        Private _playing As Boolean

        Public Property Volume As Single = 1 Implements IWavePlayer.Volume
        Public Property AutoStop As Boolean = True Implements IWavePlayer.AutoStop

        Protected Sub New(ByVal latency As Integer)
            _latency = Math.Max(latency, 10)
        End Sub

        Public Sub Init(ByVal provider As IWaveProvider) Implements IWavePlayer.Init
            _provider = provider
        End Sub

        Public Sub Play() Implements IWavePlayer.Play
            If _playing OrElse _provider Is Nothing Then Exit Sub
            _playing = True
            _thread = New Threading.Thread(AddressOf Run) With {.IsBackground = True, .Name = "Output stand-in"}
            _thread.Start()
        End Sub

        Public Sub [Stop]() Implements IWavePlayer.Stop
            _playing = False
            ' Like a real device, Stop returns once the provider is no longer being read.
            If _thread IsNot Nothing AndAlso _thread IsNot Threading.Thread.CurrentThread Then _thread.Join()
            _thread = Nothing
        End Sub

        Private Sub Run()
            Dim fmt = _provider.WaveFormat
            ' The provider is read ahead by the latency, in blocks of a third of it.
            Dim blockMs = Math.Max(_latency \ 3, 5)
            Dim bytes = CInt(CLng(fmt.AverageBytesPerSecond) * blockMs \ 1000)
            bytes = Math.Max(bytes - bytes Mod fmt.BlockAlign, fmt.BlockAlign)
            Dim buffer(bytes - 1) As Byte
            Dim clock = Diagnostics.Stopwatch.StartNew()
            Dim readMs As Double = 0
            While _playing
                If readMs - clock.ElapsedMilliseconds > _latency Then
                    Threading.Thread.Sleep(blockMs)
                    Continue While
                End If
                Dim n = _provider.Read(buffer, 0, bytes)
                If n <= 0 AndAlso AutoStop Then Exit While
                readMs += blockMs
            End While
            _playing = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

    End Class

End Namespace
