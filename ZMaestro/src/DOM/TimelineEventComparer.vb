Namespace DOM

    ''' <summary>
    ''' Provides a method to compare two <see cref="TimelineEvent"/> objects with respect to which of the two event positions
    ''' is ahead of the other.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class TimelineEventComparer
        Implements System.Collections.Generic.IComparer(Of TimelineEvent)

        ''' <summary>
        ''' Compares two timeline events.
        ''' </summary>
        ''' <param name="x">A timeline event.</param>
        ''' <param name="y">A different timeline event.</param>
        ''' <returns>A negative value if x is ahead of y. 0 if both timeline events have the same position. A positive value
        ''' if y is ahead of x.</returns>
        ''' <remarks></remarks>
        Public Function Compare(ByVal x As TimelineEvent, ByVal y As TimelineEvent) As Integer Implements System.Collections.Generic.IComparer(Of TimelineEvent).Compare
            Return x.CompareTo(y)
        End Function

    End Class

End Namespace
