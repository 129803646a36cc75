' Builds shared lookup tables of melodic instruments, instrument group names and percussion names
' from an embedded XML resource. The first read of Instruments, Groups or Drums, or a call to
' Init, loads all three tables together, and later reads return the same shared objects.
' Instrument is a serializable record of name, MIDI program number, group and icon, keyed in the
' table by that program number.
Imports System.Xml

Public Class Instruments
	Private Shared _insts As Generic.Dictionary(Of Integer, Instrument)
	Private Shared _groups As Specialized.StringCollection
	Private Shared _drums As Generic.Dictionary(Of Integer, String)

	''' <summary>
	''' Each instrumentgroup element adds its name to Groups and one Instrument for each child
	''' element. Each child of percussioninstruments maps its code to a drum name. A repeated code
	''' makes Dictionary.Add throw.
	''' </summary>
	Protected Shared Sub LoadInstruments()
		_insts = New Generic.Dictionary(Of Integer, Instrument)
		_groups = New Specialized.StringCollection
		_drums = New Generic.Dictionary(Of Integer, String)
		Dim doc As New XmlDocument
		doc.LoadXml(My.Resources.Instruments)

		For Each n As XmlNode In doc.GetElementsByTagName("instrumentgroup")
			Dim inst_g As String = n.Attributes.GetNamedItem("name").Value
			_groups.Add(inst_g)
			For Each inst_n As XmlNode In n.ChildNodes
				Dim inst As String = inst_n.Attributes.GetNamedItem("name").Value
				' Instrument codes in the resource are lowered by one to zero-based program
				' numbers, so code 1 becomes program 0. Drum codes below are stored unchanged.
				Dim code As Integer = CInt(inst_n.Attributes.GetNamedItem("code").Value) - 1
				Dim group As String = n.Attributes.GetNamedItem("name").Value
				Dim icon As InstrumentIcon
				If inst_n.Attributes.GetNamedItem("icon") IsNot Nothing Then
					icon = InstrumentIconFromString(inst_n.Attributes.GetNamedItem("icon").Value)
				Else
					icon = InstrumentIcon.generic
				End If
				Dim z As New Instrument(inst, CByte(code), group, icon)
				_insts.Add(CInt(z.MIDICode), z)
			Next
		Next

		For Each n As XmlNode In doc.GetElementsByTagName("percussioninstruments")
			For Each drum_n As XmlNode In n.ChildNodes
				Dim drum As String = drum_n.Attributes.GetNamedItem("name").Value
				Dim code As Integer = CInt(drum_n.Attributes.GetNamedItem("code").Value)
				_drums.Add(code, drum)
			Next
		Next
	End Sub

	''' <summary>
	''' Matches an enum name ignoring case and casts its index in GetNames to the enum. This gives
	''' the right value only when the enum values run 0, 1, 2 in order. With no match, the function
	''' ends without a Return and yields the enum's default value 0.
	''' </summary>
	Public Shared Function InstrumentIconFromString(ByVal s As String) As InstrumentIcon
		Dim names() As String = [Enum].GetNames(GetType(InstrumentIcon))
		For i As Integer = 0 To names.Length - 1
			If LCase(names(i)) = LCase(s) Then
				Return DirectCast(i, InstrumentIcon)
			End If
		Next
	End Function

	Public Shared ReadOnly Property Instruments() As Generic.Dictionary(Of Integer, Instrument)
		Get
			If _insts Is Nothing Then
				LoadInstruments()
			End If
			Return _insts
		End Get
	End Property

	Public Shared ReadOnly Property Groups() As Specialized.StringCollection
		Get
			If _groups Is Nothing Then
				LoadInstruments()
			End If
			Return _groups
		End Get
	End Property

	Public Shared ReadOnly Property Drums() As Generic.Dictionary(Of Integer, String)
		Get
			If _groups Is Nothing Then
				LoadInstruments()
			End If
			Return _drums
		End Get
	End Property

	Public Shared Sub Init()
		If _groups Is Nothing Then
			LoadInstruments()
		End If
	End Sub
End Class

<Serializable()> _
Public Class Instrument
	Private _name As String
	Private _code As Byte
	Private _group As String
	Private _icon As InstrumentIcon
	<Xml.Serialization.XmlAttribute()> _
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(ByVal value As String)
			_name = value
		End Set
	End Property

	<Xml.Serialization.XmlAttribute()> _
	Public Property MIDICode() As Byte
		Get
			Return _code
		End Get
		Set(ByVal value As Byte)
			_code = value
		End Set
	End Property

	<Xml.Serialization.XmlAttribute()> _
	Public Property GroupName() As String
		Get
			Return _group
		End Get
		Set(ByVal value As String)
			_group = value
		End Set
	End Property

	<Xml.Serialization.XmlAttribute()> _
	Public Property Icon() As InstrumentIcon
		Get
			Return _icon
		End Get
		Set(ByVal value As InstrumentIcon)
			_icon = value
		End Set
	End Property

	Public Sub New(ByVal n As String, ByVal c As Byte, ByVal g As String, Optional ByVal i As InstrumentIcon = InstrumentIcon.generic)
		Name = n
		MIDICode = c
		GroupName = g
		Icon = i
	End Sub

	''' <summary>
	''' XmlSerializer needs a parameterless constructor to create instances.
	''' </summary>
	Public Sub New()
	End Sub
End Class
