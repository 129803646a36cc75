' Marks a MIDI part as a drum part. It adds no data of its own and only reports MIDIDrum as its
' kind. Every constructor passes straight to MIDIPart, so notes, copying and transposition behave
' exactly as they do there.
Namespace DOM
<Serializable(), System.Xml.Serialization.XmlTypeAttribute()>
Public Class MIDIDrumPart
    Inherits MIDIPart
    Protected Sub New(ByVal mp As MIDIDrumPart)
        MyBase.new(mp)
    End Sub

    Public Overrides ReadOnly Property Type As TrackPartType
        Get
            Return TrackPartType.MIDIDrum
        End Get
    End Property
    Public Sub New(ByVal n As String)
        MyBase.new(n)
    End Sub
    Public Sub New(ByVal n As String, ByVal s As Double, Optional ByVal l As Double = 1, Optional ByVal r As Double = 0.0)
        MyBase.new(n, s, l, r)
    End Sub
    Public Sub New()
        MyBase.new()
    End Sub

    Public Overrides Function Clone() As Object
        Return New MIDIDrumPart(Me)
    End Function
End Class
End Namespace
