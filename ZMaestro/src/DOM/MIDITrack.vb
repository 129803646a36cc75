' Defines a MIDI track that keeps an instrument, a bank number and a sound font name. The
' instrument is held as an object but written to XML only as its MIDI code, which is turned back
' into an object through the InstrumentCode setter when reading.
Namespace DOM
<System.Serializable(), System.Xml.Serialization.XmlTypeAttribute()>
Public Class MIDITrack
    Inherits Track
    Protected Sub New(ByVal mt As MIDITrack)
        MyBase.new(mt)
        ' Copying InstrumentCode rather than the object makes the copy look up its instrument
        ' again from Instruments.Instruments.
        Me.InstrumentBank = mt.InstrumentBank
        Me.InstrumentCode = mt.InstrumentCode
        Me.SoundFont = mt.SoundFont
    End Sub
    Public Sub New()
        MyBase.new()
        Me.Icon = InstrumentIcon.keyboard
    End Sub
    ''' <summary>
    ''' New tracks start with the first entry of Instruments.Instruments.
    ''' </summary>
    Private _instrument As Instrument = Instruments.Instruments(0)
    Private _bank As Integer = 0
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overridable Property Instrument() As Instrument
        Get
            Return _instrument
        End Get
        Set(ByVal value As Instrument)
            _instrument = value
        End Set
    End Property
    ''' <summary>
    ''' Setting the code takes the entry at that index in Instruments.Instruments. Reading it back
    ''' gives that entry's MIDICode rather than the value that was written.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Overridable Property InstrumentCode() As Byte
        Get
            Return _instrument.MIDICode
        End Get
        Set(ByVal value As Byte)
            _instrument = Instruments.Instruments(CInt(value))
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Overridable Property InstrumentBank() As Integer
        Get
            Return _bank
        End Get
        Set(ByVal value As Integer)
            _bank = value
        End Set
    End Property
    Private _soundfont As String
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property SoundFont() As String
        Get
            Return _soundfont
        End Get
        Set(ByVal value As String)
            _soundfont = value
        End Set
    End Property
    Public Overrides ReadOnly Property Type As TrackPartType
        Get
            Return TrackPartType.MIDI
        End Get
    End Property


    Public Overrides Function Clone() As Object
        Return New MIDITrack(Me)
    End Function
End Class
End Namespace
