' Negates every sample in the given range of each channel. It keeps no state, so
' InitializeProcessing does nothing and ProcessBufferSections just forwards to ProcessBuffers.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents an effect that inverts a sound vertically.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Invert", "Inverts a signal vertically.")>
Public Class Invert
	Inherits LiveAudioEffect


	''' <summary>
	''' Inverts the audio.
	''' </summary>
	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		For Each chan() As Integer In buffer
			For j As Integer = start To start + len - 1
				' Through the base Short overload, -(-32768) gives 32768, which that overload
				' clamps to 32767.
				chan(j) = -chan(j)
			Next
		Next
	End Sub

	Public Overrides Sub InitializeProcessing(Optional channels As Integer = 1)
	End Sub

	Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)
		ProcessBuffers(buffer, start, len)
	End Sub

	Public Overrides Function Clone() As Object
		Dim i As New Invert
		i.SampleRate = SampleRate
		Return i
	End Function
End Class
End Namespace
