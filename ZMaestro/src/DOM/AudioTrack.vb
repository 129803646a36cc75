' Represents an audio track in the document model. It keeps an ordered list of live effects and a
' Frequency value that starts at 1, and it reports its kind as Audio. Clone goes through the
' protected copy constructor, which deep-copies the effects.
Imports ZMaestro.AudioEffects

Namespace DOM

<Serializable(), System.Xml.Serialization.XmlTypeAttribute()>
Public Class AudioTrack
    Inherits Track
    Private ReadOnly _effect As New Collections.ObjectModel.Collection(Of LiveAudioEffect)
    ''' <summary>
    ''' Each effect is cloned, so editing the copy's effects leaves the original track's effects
    ''' untouched.
    ''' </summary>
    Protected Sub New(ByVal at As AudioTrack)
        MyBase.new(at)
        Me.Frequency = at.Frequency
        For Each a As LiveAudioEffect In at.LiveEffects
            LiveEffects.Add(CType(a.Clone(), LiveAudioEffect))
        Next
    End Sub
    Public Sub New()
        MyBase.new()
        Me.Icon = InstrumentIcon.audio
    End Sub
    Public ReadOnly Property LiveEffects As Collections.ObjectModel.Collection(Of LiveAudioEffect)
        Get
            Return _effect
        End Get
    End Property
    Private _frequency As Decimal = 1
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Frequency() As Decimal
        Get
            Return _frequency
        End Get
        Set(ByVal value As Decimal)
            _frequency = value
        End Set
    End Property
    Public Overrides ReadOnly Property Type As TrackPartType
        Get
            Return TrackPartType.Audio
        End Get
    End Property

    Public Overrides Function Clone() As Object
        Return New AudioTrack(Me)
    End Function
End Class
End Namespace
