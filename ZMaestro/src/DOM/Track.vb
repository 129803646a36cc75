' Models one track of a project as an abstract base: name, icon, headphones flag, volume and pan
' with optional automation timelines, the track's parts, and runtime selection state. Subclasses
' supply the track type and Clone, and build their copies through the protected copy constructor.
' Volume and pan queries use a timeline's interpolated value only when its Use flag is set.
' Package load and save visit the parts first and then the volume and pan timelines, in the same
' order both ways. The XmlInclude attributes let the XML serializer write and read the listed
' subclasses through this base type.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System.IO.Packaging

Namespace DOM
<XmlType()> _
<Serializable()> _
<XmlInclude(GetType(MIDIDrumTrack))> _
<XmlInclude(GetType(MIDITrack))> _
<XmlInclude(GetType(AudioTrack))> _
<XmlInclude(GetType(VideoTrack))> _
<XmlInclude(GetType(TextTrack))> _
Public MustInherit Class Track
	Implements ICloneable
	Implements IPackageSerializable

	Public MustOverride ReadOnly Property Type() As TrackPartType
	Public MustOverride Shadows Function Clone() As Object Implements System.ICloneable.Clone

	''' <summary>
	''' Field initializers run before this body, so Parts starts as a fresh empty collection and is
	''' filled with clones of the source's parts. The timelines and selection are also replaced by
	''' clones, while RecordingPart is not copied.
	''' </summary>
	Protected Sub New(ByVal t As Track)
		Name = t.Name
		Icon = t.Icon
		Headphones = t.Headphones

		Pan = t.Pan
		Volume = t.Volume
		UsePanTimeline = t.UsePanTimeline
		UseVolumeTimeline = t.UseVolumeTimeline

		_volumeTimeline = DirectCast(t._volumeTimeline.Clone(), Timeline)
		_panTimeline = DirectCast(t._panTimeline.Clone(), Timeline)
		_select = DirectCast(t.Selection.Clone(), RuntimeData)
		For Each p As Part In t.Parts
			Parts.Add(DirectCast(p.Clone(), Part))
		Next
	End Sub

	Public Sub New()
	End Sub

	Private _parts As New Collection(Of Part)
	Private _name As String = "New Track"
	Private _icon As InstrumentIcon
	Private _select As New RuntimeData
	''' <summary>
	''' Volume defaults to 75 and pan to 50. The setters only clamp values above 100, and values
	''' below zero are stored as given.
	''' </summary>
	Private _volume As Double = 75.0
	Private _pan As Double = 50.0
	Private _headphones As Boolean
	Private _volumeTimeline As New Timeline
	Private _panTimeline As New Timeline
	Private _useVolumeTimeline As Boolean = False
	Private _usePanTimeline As Boolean = False

	<XmlAttribute()> _
	Public Property Volume() As Double
		Get
			Return _volume
		End Get
		Set(ByVal value As Double)
			_volume = value
			' For example, setting 120 stores 100.
			If _volume > 100 Then _volume = 100
		End Set
	End Property

	<XmlArray()> _
	Public ReadOnly Property VolumeTimeline() As Timeline
		Get
			Return _volumeTimeline
		End Get
	End Property

	<XmlAttribute()> _
	Public Property UseVolumeTimeline() As Boolean
		Get
			Return _useVolumeTimeline
		End Get
		Set(ByVal value As Boolean)
			_useVolumeTimeline = value
		End Set
	End Property

	<XmlAttribute()> _
	Public Property Pan() As Double
		Get
			Return _pan
		End Get
		Set(ByVal value As Double)
			_pan = value
			If _pan > 100 Then _pan = 100
		End Set
	End Property

	<XmlArray()> _
	Public ReadOnly Property PanTimeline() As Timeline
		Get
			Return _panTimeline
		End Get
	End Property

	<XmlAttribute()> _
	Public Property UsePanTimeline() As Boolean
		Get
			Return _usePanTimeline
		End Get
		Set(ByVal value As Boolean)
			_usePanTimeline = value
		End Set
	End Property

	<XmlAttribute()> _
	Public Property Headphones() As Boolean
		Get
			Return _headphones
		End Get
		Set(ByVal value As Boolean)
			_headphones = value
		End Set
	End Property

	<XmlArray()> _
	<XmlArrayItem(GetType(AudioPart))> _
	<XmlArrayItem(GetType(MidiPart))> _
	<XmlArrayItem(GetType(MIDIDrumPart))> _
	Public ReadOnly Property Parts() As Collection(Of Part)
		Get
			Return _parts
		End Get
	End Property

	<XmlAttribute()> _
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(ByVal value As String)
			_name = value
		End Set
	End Property

	<XmlAttribute()> _
	Public Property Icon() As InstrumentIcon
		Get
			Return _icon
		End Get
		Set(ByVal value As InstrumentIcon)
			_icon = value
		End Set
	End Property

	''' <summary>
	''' Returns the fixed Volume unless UseVolumeTimeline is set, in which case Volume is ignored
	''' and the timeline is interpolated at the given time.
	''' </summary>
	Public Function GetVolumeAtPoint(ByVal time As Double) As Double
		If UseVolumeTimeline Then
			Return VolumeTimeline.GetInterpolatedValue(time)
		End If
		Return Volume
	End Function

	Public Function GetPanAtPoint(ByVal time As Double) As Double
		If UsePanTimeline Then
			Return PanTimeline.GetInterpolatedValue(time)
		End If
		Return Pan
	End Function

	Public ReadOnly Property Selection() As RuntimeData
		Get
			Return _select
		End Get
	End Property

	''' <summary>
	''' Each entry pairs a timeline with its use flag, display name and type. GetOpenTimeline
	''' searches this list, so an override that adds timelines also makes them findable there.
	''' </summary>
	Public Overridable Function GetTimelines() As IEnumerable(Of TimelineInfo)
		Return New TimelineInfo() {
			New TimelineInfo(VolumeTimeline, UseVolumeTimeline, "Volume", TimelineType.Volume),
			New TimelineInfo(PanTimeline, UsePanTimeline, "Pan", TimelineType.Pan)
		}
	End Function

	Public Overridable Function GetOpenTimeline() As TimelineInfo
		' None means no timeline is open and yields Nothing without a search.
		If Selection.TimelineOpen = TimelineType.None Then Return Nothing
		' First throws InvalidOperationException if no listed timeline has the open type.
		Return GetTimelines.Where(Function(ti) ti.Type = Selection.TimelineOpen).First
	End Function

	Public Overridable Sub LoadFromPackage(ByVal package As IO.Packaging.Package) Implements IPackageSerializable.LoadFromPackage
		For Each p As Part In Parts
			p.LoadFromPackage(package)
		Next
		VolumeTimeline.LoadFromPackage(package)
		PanTimeline.LoadFromPackage(package)
	End Sub

	''' <summary>
	''' Uses the same order as LoadFromPackage: the parts first, then volume, then pan.
	''' </summary>
	Public Overridable Sub SaveToPackage(ByVal package As IO.Packaging.Package) Implements IPackageSerializable.SaveToPackage
		For Each p As Part In Parts
			p.SaveToPackage(package)
		Next
		VolumeTimeline.SaveToPackage(package)
		PanTimeline.SaveToPackage(package)
	End Sub

	<XmlIgnore()> _
	Public Property RecordingPart() As Part
		Get
			Return _recordPart
		End Get
		Set(ByVal value As Part)
			_recordPart = value
		End Set
	End Property
	''' <summary>
	''' The in-progress recording part is kept out of binary serialization here, and out of XML by
	''' XmlIgnore on the property.
	''' </summary>
	<NonSerialized()> _
	Private _recordPart As Part
End Class
End Namespace
