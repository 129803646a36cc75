Imports ZSpeed

Namespace DOM

    ''' <summary>
    ''' Provides an object structure to create a sorted list of position and value data to store at different
    ''' positions of a larger program.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), System.Xml.Serialization.XmlType()> _
    Public Class Timeline
        Inherits ZSpeed.SortedSet(Of TimelineEvent)
        Implements ICloneable, IPackageSerializable

        Private Const SerializationSelection As String = "Selection"

        Private _cache1 As WeakReference
        Private _cache2 As WeakReference

        ''' <summary>
        ''' Enables <see cref="GetInterpolatedValue"/> to cache start and end positions with means to return
        ''' the interpolated value if called again.
        ''' </summary>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Property CachingEnabled() As Boolean = False

        ''' <summary>
        ''' Creates a new timeline.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New(New TimelineEventComparer())
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            _runtime = DirectCast(info.GetValue(SerializationSelection, GetType(RuntimeData)), RuntimeData)
        End Sub
        Protected Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue(SerializationSelection, _runtime)
        End Sub

        Public Function InterpolateValue(ByVal event1 As TimelineEvent, ByVal event2 As TimelineEvent, ByVal pos As Double) As Double
            Select Case event1.Fade
                Case FadeType.Linear
                    Return (pos - event1.Position) / (event2.Position - event1.Position) * (event2.Value - event1.Value) + event1.Value
                Case FadeType.Logarithmic
                    Return Math.Sqrt(1 - Math.Pow((pos - event1.Position) / (event2.Position - event1.Position) - 1, 2)) * (event2.Value - event1.Value) + event1.Value
                Case FadeType.Exponential
                    Return (1 - Math.Sqrt(1 - Math.Pow((pos - event1.Position) / (event2.Position - event1.Position), 2))) * (event2.Value - event1.Value) + event1.Value
                Case FadeType.Cosine
                    Dim init = (Math.Cos((pos - event1.Position) / (event2.Position - event1.Position) * Math.PI) + 1) / 2 * Math.Abs(event1.Value - event2.Value)
                    If event1.Value > event2.Value Then Return init + event2.Value
                    Return event2.Value - init
                Case FadeType.Edge
                    Return event1.Value
            End Select
        End Function

        ''' <summary>
        ''' Returns the interpolated value of the timeline at the specified position.
        ''' </summary>
        ''' <param name="pos">The position to get the interpolated value.</param>
        ''' <returns>The value of the timeline at the specified position.</returns>
        ''' <remarks></remarks>
        Public Function GetInterpolatedValue(ByVal pos As Double) As Double
            SyncLock Me
                If CachingEnabled AndAlso _cache1 IsNot Nothing AndAlso _cache2 IsNot Nothing Then
                    Dim evt1 = TryCast(_cache1.Target, TimelineEvent), evt2 = TryCast(_cache2.Target, TimelineEvent)
                    If evt1 IsNot Nothing AndAlso evt2 IsNot Nothing AndAlso evt1.Position < pos AndAlso evt2.Position > pos Then
                        Return InterpolateValue(evt1, evt2, pos)
                    End If
                End If

                Dim evtPrev As TimelineEvent = Nothing

                For Each curEvt In Me
                    If evtPrev IsNot Nothing AndAlso evtPrev.Position < pos AndAlso curEvt.Position > pos Then
                        If CachingEnabled Then
                            _cache1 = New WeakReference(evtPrev)
                            _cache2 = New WeakReference(curEvt)
                        End If
                        'we found the timeline events before and after this section, interpolate
                        Return InterpolateValue(evtPrev, curEvt, pos)
                    ElseIf curEvt.Position = pos OrElse (evtPrev Is Nothing AndAlso curEvt.Position > pos) Then
                        Return curEvt.Value
                    End If
                    evtPrev = curEvt
                Next
                If evtPrev IsNot Nothing Then Return evtPrev.Value
                Return 0
            End SyncLock
        End Function

        ''' <summary>
        ''' Gets a list of any objects that are currently selected pending any editor changes.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Selection() As RuntimeData
            Get
                Return _runtime
            End Get
        End Property
        Private _runtime As New RuntimeData

        Private cloneLock As New Object

        ''' <summary>
        ''' Creates a deep copy of this timeline.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            SyncLock Me
                Dim new_t = New Timeline
                For Each evt In Me
                    new_t.Add(DirectCast(evt.Clone, TimelineEvent))
                Next
                Return new_t
            End SyncLock
        End Function

        ''' <summary>
        ''' Loads data from an <see cref="Package"/>. Any resource extraction should be implemented within this function.
        ''' </summary>
        ''' <param name="package">The package being loaded from.</param>
        ''' <remarks></remarks>
        Public Overridable Sub LoadFromPackage(ByVal package As System.IO.Packaging.Package) Implements IPackageSerializable.LoadFromPackage
        End Sub

        ''' <summary>
        ''' Saves data to a <see cref="Package"/>. Any resource adding should be implemented within this function.
        ''' </summary>
        ''' <param name="package">The package being saved to.</param>
        ''' <remarks></remarks>
        Public Overridable Sub SaveToPackage(ByVal package As System.IO.Packaging.Package) Implements IPackageSerializable.SaveToPackage
        End Sub
    End Class

End Namespace
