Namespace Progress
''' <summary>
''' Tracks the progress of a task split into sub-tasks, each of which may be split again. Every
''' level covers the span of the task it was started in, so SetProgress on the deepest task moves
''' the overall progress only inside that task's share.
''' </summary>
Public Class TaskProgress
    Implements IProgressProvider, IProgressReceiver

    Private Class Level
        Public Start As Double
        Public Span As Double
        Public Fractions As Double()
        Public Index As Integer

        Public Function TaskStart() As Double
            Dim s As Double = Start
            For i = 0 To Index - 1
                s += Span * Fractions(i)
            Next
            Return s
        End Function

        Public Function TaskSpan() As Double
            Return Span * Fractions(Index)
        End Function
    End Class

    Private ReadOnly _levels As New Stack(Of Level)
    Private _progress As Double

    Public Event ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IProgressProvider.ProgressChanged

    Public Function GetProgress() As Double Implements IProgressProvider.GetProgress
        Return _progress
    End Function

    ''' <summary>
    ''' Splits the current task into sub-tasks whose shares are the given fractions of it.
    ''' </summary>
    Public Sub StartFractionedTask(ByVal fractions As Double())
        Dim l As New Level
        If _levels.Count = 0 Then
            l.Start = 0
            l.Span = 1
        Else
            l.Start = _levels.Peek.TaskStart
            l.Span = _levels.Peek.TaskSpan
        End If
        l.Fractions = fractions
        _levels.Push(l)
        Update(l.Start)
    End Sub

    ''' <summary>
    ''' Splits the current task into count sub-tasks of equal share.
    ''' </summary>
    Public Sub StartEvenFractionedTask(ByVal count As Integer)
        Dim f(Math.Max(count, 1) - 1) As Double
        For i = 0 To f.Length - 1
            f(i) = 1 / f.Length
        Next
        StartFractionedTask(f)
    End Sub

    ''' <summary>
    ''' Moves to the next sub-task. After the last sub-task of a level, the level ends and its
    ''' parent moves on.
    ''' </summary>
    Public Sub NextTask()
        If _levels.Count = 0 Then Return
        Dim l = _levels.Peek
        If l.Index < l.Fractions.Length - 1 Then
            l.Index += 1
            Update(l.TaskStart)
        Else
            _levels.Pop()
            If _levels.Count = 0 Then
                Update(l.Start + l.Span)
            Else
                NextTask()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the progress of the current sub-task, 0 to 1.
    ''' </summary>
    Public Sub SetProgress(ByVal value As Double) Implements IProgressReceiver.SetProgress
        If _levels.Count = 0 Then
            Update(value)
        Else
            Update(_levels.Peek.TaskStart + _levels.Peek.TaskSpan * value)
        End If
    End Sub

    Private Sub Update(ByVal value As Double)
        _progress = Math.Max(0, Math.Min(1, value))
        RaiseEvent ProgressChanged(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
