''' <summary>
''' A blocking producer–consumer queue. Enqueue adds an item under a lock on the inner Queue and
''' releases the semaphore once, so the semaphore's count tracks the waiting items. Dequeue blocks
''' on that semaphore or on the cancel event. Teardown sets the cancel event so blocked and later
''' Dequeue calls can return Nothing. Enumerating the queue is an endless, consuming loop: each read
''' of Current dequeues.
''' </summary>
Public Class BlockingQueue(Of T)
    Implements IEnumerable(Of T), IDisposable

    Private Class BlockingQueueEnumerator
        Implements IEnumerator(Of T)

        Private _queue As BlockingQueue(Of T)

        Public Sub New(ByVal queue As BlockingQueue(Of T))
            _queue = queue
        End Sub

        Public ReadOnly Property Current() As T Implements IEnumerator(Of T).Current
            Get
                ' Each read blocks and removes an item, so reading Current twice in one iteration
                ' consumes two items.
                Return _queue.Dequeue
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            ' Never reports an end, so a For Each over the queue stops only when the caller leaves
            ' the loop; after Teardown it yields Nothing values.
            Return True
        End Function

        Public Sub Reset() Implements IEnumerator.Reset

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class

    Private _queue As New Queue(Of T)
    Private _semaphore As New Threading.Semaphore(0, Integer.MaxValue)
    Private _cancel As New Threading.ManualResetEvent(False)

    Public Sub Enqueue(ByVal data As T)
        ' Nothing is rejected because Dequeue returns Nothing to signal cancellation.
        If data Is Nothing Then Throw New ArgumentNullException("data")
        SyncLock _queue
            _queue.Enqueue(data)
        End SyncLock
        ' Released after the lock is left, one count per item, so a waiting Dequeue wakes only
        ' when an item is already in the queue.
        _semaphore.Release()
    End Sub

    Public Function Dequeue() As T
        Dim res As T
        Dim wait_handles() As Threading.WaitHandle = New Threading.WaitHandle(1) {}
        wait_handles(0) = _semaphore
        wait_handles(1) = _cancel
        ' WaitAny reports the lowest signaled index, so queued items are still handed out after
        ' Teardown until the semaphore count is used up; only then does index 1 yield Nothing.
        If Threading.WaitHandle.WaitAny(wait_handles) = 1 Then
            Return Nothing
        End If
        SyncLock _queue
            res = _queue.Dequeue
        End SyncLock
        Return res
    End Function


    Private Sub IDisposable_Dispose() Implements IDisposable.Dispose
        If Not _semaphore Is Nothing Then
            ' Setting the field to Nothing makes a second Dispose call do nothing.
            _semaphore.Close()
            _semaphore = Nothing
            _cancel.Close()
        End If
    End Sub


    Public Sub Teardown()
        _cancel.Set()
    End Sub

#Region "IEnumerable<T> Members"

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return New BlockingQueueEnumerator(Me)
    End Function

#End Region

#Region "IEnumerable Members"

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

#End Region

End Class
