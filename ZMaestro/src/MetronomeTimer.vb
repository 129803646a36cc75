' Advances a position in sixteenth steps on a thread-pool timer and raises PositionChanged on each
' tick, on the timer's thread. Start fires the first tick at once and then repeats at a quarter of
' the beat length at the current Tempo, so a tempo change only takes effect at the next Start.
Imports System.Threading

Public Class MetronomeTimer
	Private WithEvents timer As Threading.Timer = New Threading.Timer(AddressOf timer_Tick, Nothing, -1, -1)

	Private _tempo As Integer = 100
	Private _pos As Double
	Private _isplaying As Boolean

	Public Event PositionChanged(ByVal sender As Object)

	Private Const Metronome As Byte = 75

	Public Sub Start()
		_isplaying = True
		' For example, 100 bpm gives 600 ms per beat and a tick every 150 ms.
		timer.Change(0, CInt((60 / Tempo * 1000) / 4))
	End Sub

	Public Sub [Stop]()
		timer.Change(-1, -1)
		_isplaying = False
	End Sub

	Public Property Position() As Double
		Get
			Return _pos
		End Get
		Set(ByVal value As Double)
			_pos = value
			RaiseEvent PositionChanged(Me)
		End Set
	End Property

	Private Sub timer_Tick(ByVal state As Object)
		' Four ticks per beat each add 1/16, so Position grows by 0.25 per beat.
		Position += 1 / 16
		If Position Mod 0.25 = 0 Then
		End If
	End Sub

	Public Property Tempo() As Integer
		Get
			Return _tempo
		End Get
		Set(ByVal value As Integer)
			_tempo = value
		End Set
	End Property

	Public ReadOnly Property IsPlaying() As Boolean
		Get
			Return _isplaying
		End Get
	End Property
End Class
