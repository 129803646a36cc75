Namespace DOM

    ''' <summary>
    ''' Provides an object structure to create a track solely
    ''' for annotations.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlType(), Serializable()> _
    Public Class TextTrack
        Inherits Track

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal old As TextTrack)
            MyBase.New(old)
        End Sub

        Public Overrides Function Clone() As Object
            Return New TextTrack(Me)
        End Function

        Public Overrides ReadOnly Property Type() As TrackPartType
            Get
                Return TrackPartType.Text
            End Get
        End Property
    End Class

End Namespace
