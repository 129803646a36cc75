Namespace DOM

    ''' <summary>
    ''' Provides an object structure to store temporary information about a program, such as currently selected
    ''' tracks/notes, the current position of recording operations, and what timeline is being edited.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class RuntimeData
        Implements ICloneable

        ''' <summary>
        ''' Gets or sets the position of the cursor that is editing a timeline.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property StartingPoints() As Double()
            Get
                Return _startPoint
            End Get
            Set(ByVal value As Double())
                _startPoint = value
            End Set
        End Property
        Private _startPoint(2) As Double

        ''' <summary>
        ''' Gets or sets whether or not the currently selected objects are selected.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property IsSelected() As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal value As Boolean)
                _isSelected = value
            End Set
        End Property
        Private _isSelected As Boolean

        ''' <summary>
        ''' Gets or sets a rectangle that represents the locations where notes are currently selected.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Rect() As System.Drawing.Rectangle
            Get
                Return _rect
            End Get
            Set(ByVal value As System.Drawing.Rectangle)
                _rect = value
            End Set
        End Property
        Private _rect As Drawing.Rectangle

        ''' <summary>
        ''' Gets or sets a value that represents the timeline that is currently being edited by the user.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property TimelineOpen() As TimelineType
            Get
                Return _timeline
            End Get
            Set(ByVal value As TimelineType)
                _timeline = value
            End Set
        End Property
        Private _timeline As TimelineType

        ''' <summary>
        ''' Gets or sets a value that represents whether the track is currently performing a recording action.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property IsRecording() As Boolean
            Get
                Return _isRecording
            End Get
            Set(ByVal value As Boolean)
                _isRecording = value
            End Set
        End Property
        Private _isRecording As Boolean

        ''' <summary>
        ''' Gets or sets a <see cref="Bitmap"/> object that represents the visual representation of an object.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Bitmap() As System.Drawing.Bitmap
            Get
                Return _bitmap
            End Get
            Set(ByVal value As System.Drawing.Bitmap)
                _bitmap = value
            End Set
        End Property
        <NonSerialized()> _
        Private _bitmap As Drawing.Bitmap

        ''' <summary>
        ''' Gets or sets a value that represents whether the stored <see cref="Bitmap" /> object is synchronized with its
        ''' parent object.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property NeedsRefresh() As Boolean
            Get
                Return _needRefresh
            End Get
            Set(ByVal value As Boolean)
                _needRefresh = value
            End Set
        End Property
        Private _needRefresh As Boolean = True

        ''' <summary>
        ''' Gets or sets whether or not to inhibit the
        ''' <see cref="NeedsRefresh" /> boolean applied targets.
        ''' <remarks>
        ''' This is a hack in order to ensure the Track bitmaps properly reflect
        ''' the Parts in the InsertPart method.
        ''' </remarks>
        ''' </summary>
        ''' <value>Whether or not to inhibit the <see cref="NeedsRefresh" />
        ''' boolean applied targets.</value>
        ''' <remarks></remarks>
        Public Property SupressRefresh() As Boolean
            Get
                Return _supressRefresh
            End Get
            Set(ByVal value As Boolean)
                _supressRefresh = value
            End Set
        End Property
        Private _supressRefresh As Boolean = False

        ''' <summary>
        ''' Keeps a copy of the original track
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OriginalTrack() As Track
            Get
                If _origTrack Is Nothing OrElse Not _origTrack.IsAlive Then Return Nothing
                Return DirectCast(_origTrack.Target, Track)
            End Get
            Set(ByVal value As Track)
                _origTrack = New WeakReference(value, False)
            End Set
        End Property
        Private _origTrack As WeakReference

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim rd = New RuntimeData()
            rd.Bitmap = Bitmap
            rd.IsRecording = IsRecording
            rd.IsSelected = IsSelected
            rd.NeedsRefresh = NeedsRefresh
            rd.Rect = Rect
            rd.StartingPoints = StartingPoints
            rd.TimelineOpen = TimelineOpen
            Return rd
        End Function

    End Class

End Namespace
