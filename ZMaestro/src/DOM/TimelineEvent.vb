Namespace DOM

    ''' <summary>
    ''' Provides an object structure to create position and data information that is indicated at a specific
    ''' position in a timeline.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), System.Xml.Serialization.XmlType()> _
    Public Class TimelineEvent
        Implements IComparable(Of TimelineEvent), ICloneable

        ''' <summary>
        ''' Creates a new timeline event.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a new timeline event at the specified point with the specified data.
        ''' </summary>
        ''' <param name="pos">The position to create the event.</param>
        ''' <param name="val">The data for the event.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal pos As Double, ByVal val As Double)
            Me.New(pos, val, FadeType.Cosine)
        End Sub

        ''' <summary>
        ''' Creates a new timeline event at the specified point with the specified data
        ''' and fade type.
        ''' </summary>
        ''' <param name="pos">The position to create the event.</param>
        ''' <param name="val">The data for the event.</param>
        ''' <param name="fade">How the timeline data transitions from here to the next event's position.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal pos As Double, ByVal val As Double, ByVal fade As FadeType)
            _position = pos : _value = val : _fade = fade
        End Sub

        ''' <summary>
        ''' Compares two timeline events.
        ''' </summary>
        ''' <param name="other">A timeline event.</param>
        ''' <returns>A negative value if this timeline event is ahead of other, where other comes later
        ''' in the timeline. 0 if both timeline events have the same position. A positive value
        ''' if other is ahead of this timeline event.</returns>
        ''' <remarks></remarks>
        Public Function CompareTo(ByVal other As TimelineEvent) As Integer Implements System.IComparable(Of TimelineEvent).CompareTo
            If other Is Me Then
                Return 0
            Else
                If Me.Position < other.Position Then
                    Return -1
                ElseIf Me.Position > other.Position Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        End Function

        ''' <summary>
        ''' Gets or sets the data value indicated by this timeline event.
        ''' </summary>
        ''' <value>A <see cref="Double"/> containing the value.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Value() As Double
            Get
                Return _value
            End Get
            Set(ByVal val As Double)
                _value = val
            End Set
        End Property
        Private _value As Double

        ''' <summary>
        ''' Gets or sets the point on the timeline that this timeline event takes place.
        ''' </summary>
        ''' <value>A <see cref="Double"/> representing the position.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Position() As Double
            Get
                Return _position
            End Get
            Set(ByVal value As Double)
                _position = value
            End Set
        End Property
        Private _position As Double

        ''' <summary>
        ''' Gets or sets the pattern of how the timeline event data smoothly fades into the value of the next event.
        ''' </summary>
        ''' <value>A <see cref="FadeType"/> value that determines the pattern.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Fade() As FadeType
            Get
                Return _fade
            End Get
            Set(ByVal value As FadeType)
                _fade = value
            End Set
        End Property
        Private _fade As FadeType = FadeType.Cosine

        ''' <summary>
        ''' Gets or sets whether this timeline event is selected in the user interface.
        ''' </summary>
        ''' <value>A <see cref="RuntimeData"/> that holds the selection state.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property Selection() As RuntimeData
            Get
                Return _selection
            End Get
            Set(ByVal value As RuntimeData)
                _selection = value
            End Set
        End Property
        Private _selection As New RuntimeData

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim t = New TimelineEvent(Me.Position, Me.Value, Me.Fade)
            t.Selection = Selection
            Return t
        End Function
    End Class

End Namespace
