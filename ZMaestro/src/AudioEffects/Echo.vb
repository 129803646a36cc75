' Adds a delayed, decayed copy of each channel's output back into itself, using one FIFO queue per
' channel. InitializeProcessing empties and sizes the queues from Delay and SampleRate,
' ProcessBufferSections keeps them across calls, and ProcessBuffers does both for a single pass.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents a digital echo effect.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Echo", "Echoes the signal with its output after a delay at a decay. The echo will echo itself.")>
Public Class Echo
	Inherits LiveAudioEffect

	Private _delay As Double = 1
	Private _decay As Double = -6
	Private _echBuff As New ObjectModel.Collection(Of Queue(Of Integer))

	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		InitializeProcessing(buffer.Length)
		ProcessBufferSections(buffer, start, len)
	End Sub

	<AudioEffectPropertyAttribute("A amount to decay the echo's volume.", 20, -60, 1, "dB", 1)>
	Public Property Decay() As Double
		Get
			Return _decay
		End Get
		Set(value As Double)
			_decay = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The number of seconds the echo is delayed.", 100, 0.01, 2, "seconds")>
	Public Property Delay() As Double
		Get
			Return _delay
		End Get
		Set(value As Double)
			_delay = value
		End Set
	End Property

	Public Overrides Sub InitializeProcessing(Optional channels As Integer = 1)
		_echBuff.Clear()
		For i As Integer = 1 To channels
			' The argument only sets the initial capacity; the queue starts empty.
			_echBuff.Add(New Queue(Of Integer)(CInt(_delay * SampleRate)))
		Next
	End Sub

	Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)
		' Recomputed on each call, so a changed Decay applies to the next section without
		' re-initializing.
		Dim factor As Double = AudioVisualization.DecibelToFactor(Decay)
		For c As Integer = 0 To buffer.Length - 1
			For i As Integer = start To start + len - 1
				' Nothing is mixed in until the queue holds _delay * SampleRate samples, rounded; 1 s
				' at 44100 Hz is 44100.
				If _echBuff(c).Count >= CInt(_delay * SampleRate) Then
					buffer(c)(i) = CInt(buffer(c)(i) + _echBuff(c).Dequeue * factor)
				End If
				' The already-mixed sample is queued, so echoes feed back: an impulse returns
				' scaled by the decay factor f, then f², then f³, each one delay apart.
				_echBuff(c).Enqueue(buffer(c)(i))
			Next
		Next
	End Sub

	''' <summary>
	''' Copies settings only; the clone's queues need InitializeProcessing.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim e As New Echo
		e.Decay = Decay
		e.Delay = Delay
		e.SampleRate = SampleRate
		Return e
	End Function
End Class
End Namespace
