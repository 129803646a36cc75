' Defines the common base of every part on a track: name, start, length, repeat time, selection
' data and an identifier, along with the cloning and transposition each kind of part must supply.
' The setters clamp start and length, and every constructor assigns through them, so the clamping
' holds from construction on. The package load and save hooks do nothing here. Library forwards
' its package calls to them, so a subclass that stores extra data in the package overrides both.
Imports System.IO.Packaging
Namespace DOM
''' <summary>
''' XmlInclude lists the concrete part types so XmlSerializer can write and read a Part-typed value
''' as its actual subclass.
''' </summary>
<Serializable(),
System.Xml.Serialization.XmlTypeAttribute(),
System.Xml.Serialization.XmlIncludeAttribute(GetType(AudioPart)),
System.Xml.Serialization.XmlIncludeAttribute(GetType(VideoPart)),
System.Xml.Serialization.XmlIncludeAttribute(GetType(TextPart)),
System.Xml.Serialization.XmlIncludeAttribute(GetType(MIDIPart)),
System.Xml.Serialization.XmlIncludeAttribute(GetType(MIDIDrumPart))>
Public MustInherit Class Part
    Implements ICloneable, IPackageSerializable

    Private _name As String
    ''' <summary>
    ''' Gets or Sets the Name for this part.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Private _start As Double = 0.0
    ''' <summary>
    ''' Gets or Sets the start time for this Part.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Overridable Property Start() As Double
        Get
            Return _start
        End Get
        Set(ByVal value As Double)
            ' Negative starts are stored as 0.
            If value < 0 Then _start = 0 Else _start = value
        End Set
    End Property
    Private _length As Double = 1
    ''' <summary>
    ''' Gets or Sets the Length of this part.
    ''' The length in PPQ.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Overridable Property Length() As Double
        Get
            Return _length
        End Get
        Set(ByVal value As Double)
            ' Lengths below 0.0625 are raised to it, so 0 is stored as 0.0625 and a part never has
            ' zero length.
            If value < 0.0625 Then _length = 0.0625 Else _length = value
        End Set
    End Property
    Private _select As New RuntimeData
    ''' <summary>
    ''' Gets or Sets which Notes, in a selection, that are selected for editing.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property Selection() As RuntimeData
        Get
            Return _select
        End Get
        Set(ByVal value As RuntimeData)
            _select = value
        End Set
    End Property

    Public MustOverride ReadOnly Property Type As TrackPartType

    Private _repeats As Double
    ''' <summary>
    ''' Gets or Sets the time when this part is repeating.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Overridable Property Repeats() As Double
        Get
            Return _repeats
        End Get
        Set(ByVal value As Double)
            ' Unlike Start and Length, Repeats is stored exactly as given, negative values
            ' included.
            _repeats = value
        End Set
    End Property

    ''' <summary>
    ''' Every new instance draws a fresh Guid, and the copy constructor does not copy Id, so a clone
    ''' gets its own identifier. XML reading sets Id back through the setter.
    ''' </summary>
    Private _id As Guid = Guid.NewGuid
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Id() As Guid
        Get
            Return _id
        End Get
        Set(ByVal value As Guid)
            _id = value
        End Set
    End Property
    Public Sub New()
    End Sub
    Public Sub New(ByVal n As String)
        Me.Name = n
    End Sub
    Public Sub New(ByVal n As String, ByVal s As Double, Optional ByVal l As Double = 1, Optional ByVal r As Double = 0.0)
        Me.Name = n
        Me.Start = s
        Me.Length = l
        Me.Repeats = r
    End Sub
    Public MustOverride Overloads Sub Transpose(ByVal difference As Integer)
    Public Overloads Sub Transpose(ByVal oldKey As Key, ByVal newKey As Key)
        ' The shift is the difference of the two keys' numeric values. Moving from a key valued 2
        ' to one valued 5 passes 3 to the subclass's Transpose.
        Me.Transpose(CInt(newKey) - CInt(oldKey))
    End Sub
    Protected Sub New(ByVal p As Part)
        Me.Name = p.Name
        Me.Start = p.Start
        Me.Length = p.Length
        Me.Selection = CType(p.Selection.Clone(), RuntimeData)
        Me.Repeats = p.Repeats
    End Sub

    Public Overridable Sub LoadFromPackage(package As Package) Implements IPackageSerializable.LoadFromPackage
    End Sub

    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

    Public Overridable Sub SaveToPackage(package As Package) Implements IPackageSerializable.SaveToPackage
    End Sub
End Class
End Namespace
