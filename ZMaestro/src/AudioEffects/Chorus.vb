' Mixes each channel with Extras delayed copies of its own dry input, voice e lagging by e times
' Delay milliseconds and scaled by the gain from Decay. Each channel holds one FIFO queue per
' voice. InitializeProcessing rebuilds them from the current settings and SampleRate, and
' ProcessBufferSections reuses them across calls so a stream can be fed in pieces. ProcessBuffers
' runs both in order for a one-shot pass.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents a digital chorus effect.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Chorus", "Mixes a signal with itself multiple times with a delay to sound as though there are two or more signals at the same time.")>
Public Class Chorus
	Inherits LiveAudioEffect

	Private _chorBuff As New ObjectModel.Collection(Of ObjectModel.Collection(Of Queue(Of Integer)))
	Private _delay As Double = 40
	Private _extras As Double = 2
	Private _decay As Double = -6

	Public Overrides Sub InitializeProcessing(Optional channels As Integer = 1)
		_chorBuff.Clear()
		For i As Integer = 1 To channels
			_chorBuff.Add(New ObjectModel.Collection(Of Queue(Of Integer)))
			' Extras is a Double, and CInt rounds it, so 2.4 gives two voices.
			For j As Integer = 1 To CInt(Extras)
				' The constructor argument only sets an initial capacity; the queue starts empty
				' and fills during processing.
				_chorBuff(i - 1).Add(New Queue(Of Integer)(CInt(_delay / 1000 * j * SampleRate - 1)))
			Next
		Next
	End Sub

	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		InitializeProcessing(buffer.Length)
		ProcessBufferSections(buffer, start, len)
	End Sub

	Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)
		Dim factor = AudioVisualization.DecibelToFactor(Decay)
		For c As Integer = 0 To buffer.Length - 1
			For i As Integer = start To start + len - 1
				' The dry sample is captured before any voice is mixed in, so every voice queues
				' the original input and the chorus has no feedback.
				Dim samp As Integer = buffer(c)(i)
				For e As Integer = 1 To CInt(Extras)
					_chorBuff(c)(e - 1).Enqueue(samp)
					' Voice e fills to e times the delay, CLng(_delay / 1000 * e * SampleRate); 40
					' ms at 44100 Hz is 1764 samples for voice 1. After that, each new sample
					' releases the one that many samples back. The queues persist between calls,
					' so the channel count must match InitializeProcessing.
					If _chorBuff(c)(e - 1).Count = CLng(_delay / 1000 * e * SampleRate) Then
						buffer(c)(i) = CInt(buffer(c)(i) + _chorBuff(c)(e - 1).Dequeue * factor)
					End If
				Next
			Next
		Next
	End Sub

	<AudioEffectPropertyAttribute("The delay time for each extra.", 50, 30, 0, "ms")>
	Public Property Delay() As Double
		Get
			Return _delay
		End Get
		Set(value As Double)
			_delay = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The number of extra voices.", 10, 1, 0)>
	Public Property Extras() As Double
		Get
			Return _extras
		End Get
		Set(value As Double)
			_extras = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The amount to decay the voices by.", 20, -60, 1, "dB", 1)>
	Public Property Decay() As Double
		Get
			Return _decay
		End Get
		Set(value As Double)
			_decay = value
		End Set
	End Property

	''' <summary>
	''' Copies settings only; the clone's queues are empty, so InitializeProcessing must run before
	''' its ProcessBufferSections.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim e As New Chorus
		e.Decay = Decay
		e.Delay = Delay
		e.Extras = Extras
		e.SampleRate = SampleRate
		Return e
	End Function

End Class
End Namespace
