' Degrades audio per channel by quantizing each sample to Bits of resolution and holding it for
' 1/Rate samples. InitializeProcessing resets each channel's step count and held value, and
' ProcessBufferSections carries that hold state across calls.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents a digital decimator effect.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Decimator", "Lowers the quality of a signal, making it sound rougher.")>
Public Class Decimator
	Inherits LiveAudioEffect

	Private _params As New ObjectModel.Collection(Of ChannelParams)
	Private _bits As Integer = 16
	Private _rate As Double = 0.5

	Private Class ChannelParams
		Public m As Long
		Public y As Double
		Public cnt As Double
	End Class

	Public Overrides Sub InitializeProcessing(Optional channels As Integer = 1)
		_params.Clear()
		For i As Integer = 1 To channels
			Dim cp As New ChannelParams
			' Shift binds looser than subtraction, so this is 1 << (_bits - 1): 16 bits gives
			' 32768 levels per unit of amplitude, and 1 bit gives 1.
			cp.m = 1 << _bits - 1
			cp.y = 0.0
			cp.cnt = 0.0
			_params.Add(cp)
		Next
	End Sub

	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		InitializeProcessing(buffer.Length)
		ProcessBufferSections(buffer, start, len)
	End Sub

	Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)
		For i As Integer = 0 To buffer.Length - 1
			For j As Integer = start To start + len - 1
				Dim x As Double = buffer(i)(j) / 32767
				' Phase accumulator: with Rate 0.5 a new value is taken every second sample, and
				' until the first one the held value is 0, so the output is silent.
				_params(i).cnt += _rate
				If _params(i).cnt >= 1.0 Then
					_params(i).cnt -= 1.0
					' With 1 bit, x rounds to -1, 0 or 1.
					_params(i).y = CLng(x * _params(i).m) / _params(i).m
				End If
				buffer(i)(j) = CInt(_params(i).y * 32767)
			Next
		Next
	End Sub

	<AudioEffectPropertyAttribute("The new bitrate.", 16, 1, 0, "bits")>
	Public Property Bits() As Double
		Get
			Return _bits
		End Get
		Set(value As Double)
			_bits = CInt(value)
		End Set
	End Property

	<AudioEffectPropertyAttribute("A factor to cut the rate by.", 1, 0.1, 1)>
	Public Property Rate() As Double
		Get
			Return _rate
		End Get
		Set(value As Double)
			_rate = value
		End Set
	End Property

	Public Overrides Function Clone() As Object
		Dim e As New Decimator
		e.Bits = Bits
		e.Rate = Rate
		e.SampleRate = SampleRate
		Return e
	End Function

End Class
End Namespace
