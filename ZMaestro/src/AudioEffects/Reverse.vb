Namespace AudioEffects
''' <summary>
''' Represents an effect that inverts a sound horizontally.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Reverse", "Inverts a signal horizontally, causing it to play backwards.")>
Public Class Reverse
	Inherits AudioEffect

	''' <summary>
	''' Inverts the audio.
	''' </summary>
	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		For Each chan() As Integer In buffer
			' Only start..start+len-1 is reversed in place in each channel. Reversing needs the
			' whole section at once.
			Array.Reverse(chan, start, len)
		Next
	End Sub

End Class
End Namespace
