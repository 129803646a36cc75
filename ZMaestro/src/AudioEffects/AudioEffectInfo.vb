Namespace AudioEffects
''' <summary>
''' Represents an audio effect.
''' </summary>
Public Class AudioEffectInfo

	Private t As Type

	''' <summary>
	''' The effect type.
	''' </summary>
	Public ReadOnly Property Type As Type
		Get
			Return t
		End Get
	End Property

	''' <summary>
	''' The name of the effect.
	''' </summary>
	Public ReadOnly Property Name As String
		Get
			' Only attributes declared on the type itself are searched; the type name is used when
			' there is no AudioEffectAttribute.
			For Each a In t.GetCustomAttributes(False)
				If TypeOf a Is AudioEffectAttribute Then
					Return CType(a, AudioEffectAttribute).Name
				End If
			Next
			Return t.Name
		End Get
	End Property

	''' <summary>
	''' The description of the effect.
	''' </summary>
	Public ReadOnly Property Description As String
		Get
			For Each a In t.GetCustomAttributes(False)
				If TypeOf a Is AudioEffectAttribute Then
					Return CType(a, AudioEffectAttribute).Description
				End If
			Next
			' An effect without the attribute has an empty description.
			Return String.Empty
		End Get
	End Property

	''' <summary>
	''' Determines if the audio effect is live.
	''' </summary>
	Public ReadOnly Property IsLive As Boolean
		Get
			Return GetType(LiveAudioEffect).IsAssignableFrom(t)
		End Get
	End Property

	Friend Sub New(t As Type)
		Me.t = t
		' Rejects interfaces, abstract classes and types not derived from AudioEffect, so only
		' concrete effect classes are described.
		If Not GetType(AudioEffect).IsAssignableFrom(t) OrElse t.IsAbstract OrElse Not t.IsClass Then
			Throw New ArgumentException("Type is not an audio effect.")
		End If
	End Sub

End Class
End Namespace
