Imports System.ComponentModel

Namespace Progress
''' <summary>
''' Reports the progress of a provider through a BackgroundWorker, in whole percent, and passes on
''' the worker's pending cancellation.
''' </summary>
Public Class BackgroundWorkerProgress
    Implements ICancelProvider

    Private ReadOnly _bw As BackgroundWorker
    Private ReadOnly _provider As IProgressProvider
    Private _lastPercent As Integer = -1

    Public Sub New(ByVal bw As BackgroundWorker, ByVal provider As IProgressProvider)
        _bw = bw
        _provider = provider
        AddHandler provider.ProgressChanged, AddressOf Provider_ProgressChanged
    End Sub

    Private Sub Provider_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only a change of the whole percentage is reported, so fine-grained providers do not
        ' flood the UI thread.
        Dim percent As Integer = CInt(Math.Max(0, Math.Min(1, _provider.GetProgress)) * 100)
        If percent <> _lastPercent AndAlso _bw IsNot Nothing AndAlso _bw.WorkerReportsProgress Then
            _lastPercent = percent
            _bw.ReportProgress(percent)
        End If
    End Sub

    Public Function IsCancelPending() As Boolean Implements ICancelProvider.IsCancelPending
        Return _bw IsNot Nothing AndAlso _bw.CancellationPending
    End Function
End Class
End Namespace
