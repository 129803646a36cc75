Namespace DOM

    ''' <summary>
    ''' Read-only bundle of a timeline, its enable flag, label and kind; Project.GetTimelines makes
    ''' one for each master timeline, and GetOpenTimeline picks one by matching Type.
    ''' </summary>
    Public Class TimelineInfo

        ''' <summary>
        ''' The enable flag is copied here, so Enabled won't follow later project changes, but the
        ''' timeline is the same object, so edits made through it reach the project.
        ''' </summary>
        Friend Sub New(ByVal timeline As Timeline, ByVal enabled As Boolean, ByVal name As String, ByVal type As TimelineType)
            _timeline = timeline
            _enabled = enabled
            _name = name
            _type = type
        End Sub

        Public ReadOnly Property Timeline() As Timeline
            Get
                Return _timeline
            End Get
        End Property
        Private _timeline As Timeline

        Public ReadOnly Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
        End Property
        Private _enabled As Boolean

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        Private _name As String

        Public ReadOnly Property Type() As TimelineType
            Get
                Return _type
            End Get
        End Property
        Private _type As TimelineType

    End Class

End Namespace
