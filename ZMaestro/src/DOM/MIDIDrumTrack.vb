' Defines a MIDI track for drums, which starts in bank 128 with the drum icon and reports MIDIDrum
' as its kind.
Namespace DOM
<Serializable(), System.Xml.Serialization.XmlTypeAttribute()> _
Public Class MIDIDrumTrack
    Inherits MIDITrack
    Protected Sub New(ByVal mt As MIDIDrumTrack)
        MyBase.new(mt)
    End Sub
    Public Sub New()
        MyBase.new()
        Me.InstrumentBank = 128
        Me.Icon = InstrumentIcon.drum
    End Sub
    Private _bank As Integer
    Private _chan10 As Boolean = True
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Instrument() As Instrument
        Get
            ' A new Instrument is built on every read and is always named Drum, carrying whatever
            ' code InstrumentCode currently gives. Assigning still goes to the base field, so only
            ' the MIDI code of the assigned instrument shows through.
            Return New Instrument("Drum", Me.InstrumentCode, "Drums", InstrumentIcon.drum)
        End Get
        Set(ByVal value As Instrument)
            MyBase.Instrument = value
        End Set
    End Property
    Public Overrides ReadOnly Property Type As TrackPartType
        Get
            Return TrackPartType.MIDIDrum
        End Get
    End Property


    Public Overrides Function Clone() As Object
        Return New MIDIDrumTrack(Me)
    End Function
End Class
End Namespace
