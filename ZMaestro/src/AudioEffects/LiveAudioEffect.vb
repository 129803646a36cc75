Namespace AudioEffects
''' <summary>
''' Represents an audio effect that can be used in real-time.
''' </summary>
<Serializable()>
Public MustInherit Class LiveAudioEffect
	Inherits AudioEffect
	Implements ICloneable

	''' <summary>
	''' Initializes processing.
	''' </summary>
	Public MustOverride Sub InitializeProcessing(Optional channels As Integer = 1)

	''' <summary>
	''' Processes single-channel buffer sections.
	''' </summary>
	Public MustOverride Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)

	''' <summary>
	''' Copies the <see cref="AudioEffect"/>.
	''' </summary>
	Public MustOverride Function Clone() As Object Implements ICloneable.Clone

End Class
End Namespace
