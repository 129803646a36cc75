Namespace AudioEffects
''' <summary>
''' Represents a class that the program will recognize as a filter.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class AudioEffectAttribute
	Inherits Attribute

	Private _name As String
	Private _desc As String

	''' <summary>
	''' The name of the <see cref="AudioEffect"/>.
	''' </summary>
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(value As String)
			_name = value
		End Set
	End Property

	''' <summary>
	''' The description of the <see cref="AudioEffect"/>.
	''' </summary>
	Public Property Description() As String
		Get
			Return _desc
		End Get
		Set(value As String)
			_desc = value
		End Set
	End Property

	''' <summary>
	''' Creates a new <see cref="AudioEffectAttribute"/>.
	''' </summary>
	Public Sub New(name As String, description As String)
		' AudioEffectInfo returns these values as given. The type-name fallback applies only when
		' the attribute is absent, not when Name is Nothing.
		Me.Name = name
		Me.Description = description
	End Sub
End Class
End Namespace
