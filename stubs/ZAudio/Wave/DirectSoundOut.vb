' Plain stand-in for ZAudio's DirectSoundOut (DirectSound output): plays into no device; see PlayerStandIn.
Namespace ZAudio.Wave

    Public Class DirectSoundOut
        Implements IWavePlayer

        Private ReadOnly _out As PlayerStandIn

        Public Sub New(ByVal latency As Integer)
            _out = New PlayerStandIn(latency)
        End Sub

        Public Sub Init(ByVal waveProvider As IWaveProvider) Implements IWavePlayer.Init
            _out.Init(waveProvider)
        End Sub

        Public Sub Play() Implements IWavePlayer.Play
            _out.Play()
        End Sub

        Public Sub [Stop]() Implements IWavePlayer.Stop
            _out.Stop()
        End Sub

        Public Property Volume As Single Implements IWavePlayer.Volume
            Get
                Return _out.Volume
            End Get
            Set(ByVal value As Single)
                _out.Volume = value
            End Set
        End Property

        Public Property AutoStop As Boolean Implements IWavePlayer.AutoStop
            Get
                Return _out.AutoStop
            End Get
            Set(ByVal value As Boolean)
                _out.AutoStop = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _out.Stop()
        End Sub

    End Class

End Namespace
