Namespace AudioEffects
''' <summary>
''' Manages a list of AudioEffects.
''' </summary>
Public Class AudioEffectManager

	Private Shared hasInited As Boolean
	Private Shared _effects As New ObjectModel.Collection(Of AudioEffectInfo)

	Private Sub New()
	End Sub

	''' <summary>
	''' The current <see cref="AudioEffect"/>s.
	''' </summary>
	Public Shared ReadOnly Property Effects() As ObjectModel.Collection(Of AudioEffectInfo)
		Get
			If Not hasInited Then
				Init()
			End If
			Return _effects
		End Get
	End Property

	''' <summary>
	''' Initializes the manager.
	''' </summary>
	Public Shared Sub Init()
		' The scan runs once. Assemblies loaded after the first call to Effects or Init are never
		' searched.
		If Not hasInited Then
			For Each asm As Reflection.Assembly In My.Application.Info.LoadedAssemblies
				For Each t As Type In asm.GetTypes
					' Interfaces also count as abstract here, so only concrete AudioEffect types
					' are added.
					If Not t.IsAbstract AndAlso GetType(AudioEffect).IsAssignableFrom(t) Then
						_effects.Add(New AudioEffectInfo(t))
					End If
				Next
			Next
			hasInited = True
		End If
	End Sub

End Class
End Namespace
