' Scales each channel independently so that its loudest sample in the range reaches 32767.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents an audio amplification method.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Normalize", "Amplifies the audio so that the loudest part of the audio is at 0 dB.")>
Public Class Normalize
	Inherits AudioEffect

	''' <summary>
	''' Amplifies the audio.
	''' </summary>
	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		For Each chan() As Integer In buffer
			Dim max As Integer = 0
			For i As Integer = start To start + len - 1
				If Math.Abs(chan(i)) > max Then max = Math.Abs(chan(i))
			Next
			' Silent channels (peak 0) are skipped to avoid dividing by zero, and peaks of 32767
			' or more are left alone; a peak of 16384 gives f = 32767 / 16384 ≈ 1.99994.
			If max < 32767 AndAlso max > 0 Then
				Dim f As Double = 32767 / max
				For i As Integer = start To start + len - 1
					chan(i) = CInt(chan(i) * f)
				Next
			End If
		Next
	End Sub

End Class
End Namespace
