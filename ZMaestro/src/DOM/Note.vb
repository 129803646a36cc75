' Represents a single MIDI note with a start, length, pitch and velocity, plus per-note selection
' data that is kept out of XML. Every setter clamps its value, so a Note holds in-range numbers
' whichever constructor or Clone built it.
Namespace DOM
<Serializable(), System.Xml.Serialization.XmlTypeAttribute()>
Public Class Note
    Implements ICloneable
    Public Sub New()
    End Sub
    Public Sub New(ByVal s As Double, Optional ByVal l As Double = 0.25, Optional ByVal p As Integer = 60, Optional ByVal v As Integer = 127)
        Me.Start = s
        Me.Length = l
        Me.Pitch = p
        Me.Velocity = v
    End Sub
    Private _pitch As Integer = 60
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Pitch() As Integer
        Get
            Return _pitch
        End Get
        Set(ByVal value As Integer)
            ' Pitch is clamped to the MIDI range 0 to 127, so setting 200 stores 127 and setting
            ' -5 stores 0.
            _pitch = value
            If _pitch < 0 Then _pitch = 0
            If _pitch > 127 Then _pitch = 127
        End Set
    End Property
    Private _velocity As Integer = 127
    <System.Xml.Serialization.XmlAttributeAttribute()> Public Property Velocity() As Integer
        Get
            Return _velocity
        End Get
        Set(ByVal value As Integer)
            ' Velocity uses the same 0 to 127 clamp.
            _velocity = value
            If _velocity < 0 Then _velocity = 0
            If _velocity > 127 Then _velocity = 127
        End Set
    End Property
    ''' <summary>
    ''' The length in PPQ.
    ''' </summary>
    ''' <remarks></remarks>
    Private _length As Decimal = 0.25
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Length() As Double
        Get
            Return _length
        End Get
        Set(ByVal value As Double)
            ' The Double is stored as a Decimal and floored at 0.015625, so 0.01 becomes 0.015625.
            ' A Double too large for Decimal makes CDec throw OverflowException.
            _length = CDec(value)
            If _length < 0.015625 Then _length = 0.015625
        End Set
    End Property
    Private _start As Decimal = 0
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Start() As Double
        Get
            Return _start
        End Get
        Set(ByVal value As Double)
            ' Start is also kept as a Decimal, and negative values become 0.
            _start = CDec(value)
            If _start < 0 Then _start = 0
        End Set
    End Property

    Private _select As New RuntimeData
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Selection As RuntimeData
        Get
            Return _select
        End Get
        Set(ByVal value As RuntimeData)
            _select = value
        End Set
    End Property
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim n As New Note
        n.Length = Me.Length
        n.Pitch = Me.Pitch
        ' Selection is cloned rather than shared, so selecting notes in the copy does not select
        ' them in the original.
        n.Selection = CType(Me.Selection.Clone, RuntimeData)
        n.Start = Me.Start
        n.Velocity = Me.Velocity
        Return n
    End Function
End Class
End Namespace
