' Holds the metadata for one adjustable effect property: its description, allowed range, decimal
' places, unit and step interval, all set once by the constructor. The constructor takes the
' maximum before the minimum, so attributes list the upper bound first.
Namespace AudioEffects
''' <summary>
''' Represents an adjustable property of an <see cref="AudioEffect"/>.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class AudioEffectPropertyAttribute
	Inherits Attribute

	Private _desc As String
	Private _maxValue As Double
	Private _minValue As Double
	Private _decPlaces As Double
	Private _unit As String
	Private _interval As Double

	Public Property Description() As String
		Get
			Return _desc
		End Get
		Set(value As String)
			_desc = value
		End Set
	End Property

	Public Property MaxValue() As Double
		Get
			Return _maxValue
		End Get
		Set(value As Double)
			_maxValue = value
		End Set
	End Property

	Public Property MinValue() As Double
		Get
			Return _minValue
		End Get
		Set(value As Double)
			_minValue = value
		End Set
	End Property

	Public Property DecPlaces() As Double
		Get
			Return _decPlaces
		End Get
		Set(value As Double)
			_decPlaces = value
		End Set
	End Property

	Public Property Unit() As String
		Get
			Return _unit
		End Get
		Set(value As String)
			_unit = value
		End Set
	End Property

	Public Property Interval() As Double
		Get
			Return _interval
		End Get
		Set(value As Double)
			_interval = value
		End Set
	End Property

	Public Sub New(description As String, maxValue As Double, minValue As Double, decplaces As Integer, Optional unit As String = "", Optional interval As Double = 0)
		Me.Description = description
		Me.MaxValue = maxValue
		Me.MinValue = minValue
		Me.DecPlaces = decplaces
		Me.Unit = unit
		If interval = 0 Then
			' An interval of 0 means the step comes from the decimal places: 0 places gives 10^0 =
			' 1 and 2 places gives 10^-2 = 0.01. Chorus's Decay attribute has 1 place but passes 1
			' explicitly, so it steps by 1 rather than 0.1.
			Me.Interval = 10 ^ -decplaces
		Else : Me.Interval = interval
		End If
	End Sub

End Class
End Namespace
