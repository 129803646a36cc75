' Holds the MIDI notes of a part. Copying deep-clones every note, and Transpose shifts pitches in
' place, dropping any note that would leave the MIDI range.
Namespace DOM
<Serializable(), System.Xml.Serialization.XmlTypeAttribute()> _
Public Class MIDIPart
    Inherits Part
    Protected Sub New(ByVal mp As MIDIPart)
        MyBase.new(mp)
        For Each n As Note In mp.Notes
            Me.Notes.Add(CType(n.Clone(), Note))
        Next
    End Sub
    Private ReadOnly _notes As New Collections.ObjectModel.Collection(Of Note)
    <System.Xml.Serialization.XmlArrayAttribute()> _
    Public ReadOnly Property Notes() As Collections.ObjectModel.Collection(Of Note)
        Get
            Return _notes
        End Get
    End Property
    Public Overrides ReadOnly Property Type As TrackPartType
        Get
            Return TrackPartType.MIDI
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

    ''' <summary>
    ''' Notes whose shifted pitch would fall below 0 or above 127 are removed instead of clamped.
    ''' With a difference of 10, a pitch of 60 becomes 70, while 120 would become 130 and is
    ''' dropped.
    ''' </summary>
    Public Overrides Sub Transpose(ByVal difference As Integer)
        Dim l As Collections.ObjectModel.Collection(Of Note) = New Collections.ObjectModel.Collection(Of Note)
        For Each n As Note In Me.Notes
            If n.Pitch + difference < 0 Or n.Pitch + difference > 127 Then
                l.Add(n)
            Else
                n.Pitch += difference
            End If
        Next
        ' Removal waits until after the first loop because changing Notes while For Each walks it
        ' would throw.
        For Each n As Note In l
            Me.Notes.Remove(n)
        Next
    End Sub

    Public Overrides Function Clone() As Object
        Return New MIDIPart(Me)
    End Function
End Class
End Namespace
