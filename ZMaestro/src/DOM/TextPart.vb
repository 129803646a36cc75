Namespace DOM

    ''' <summary>
    ''' Provides an object structure to create a single segment of a text track.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlType(), Serializable()> _
    Public Class TextPart
        Inherits Part

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal old As TextPart)
            MyBase.New(old)
        End Sub

        Public Overrides Function Clone() As Object
            Dim _t As New TextPart(Me)
            Return _t
        End Function

        Public Overrides Sub Transpose(ByVal difference As Integer)
        End Sub

        Public Overrides ReadOnly Property Type() As TrackPartType
            Get
                Return TrackPartType.Text
            End Get
        End Property

    End Class

End Namespace
