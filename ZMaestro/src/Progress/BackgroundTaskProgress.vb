Namespace Progress
''' <summary>
''' Handed to long operations such as audio effects: SetProgress goes to the provider (which must
''' also be an IProgressReceiver, e.g. SingleProgressProvider) and cancellation comes from the
''' BackgroundWorker.
''' </summary>
Public Class BackgroundTaskProgress
    Implements IProgressReceiver, ICancelProvider

    Private ReadOnly _provider As IProgressProvider
    Private ReadOnly _worker As BackgroundWorkerProgress

    Public Sub New(ByVal provider As IProgressProvider, ByVal worker As BackgroundWorkerProgress)
        _provider = provider
        _worker = worker
    End Sub

    Public Sub SetProgress(ByVal value As Double) Implements IProgressReceiver.SetProgress
        Dim r = TryCast(_provider, IProgressReceiver)
        If r IsNot Nothing Then r.SetProgress(value)
    End Sub

    Public Function IsCancelPending() As Boolean Implements ICancelProvider.IsCancelPending
        Return _worker IsNot Nothing AndAlso _worker.IsCancelPending
    End Function
End Class
End Namespace
