''' <summary>
''' Runs a long task on a BackgroundWorker while a small modal window shows its progress, and,
''' where the caller allows it, lets the user cancel it.
''' </summary>
Public Class ProgressForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    ''' <summary>
    ''' The work. It runs on the worker thread and may report progress (0 to 100) through bw and
    ''' check bw.CancellationPending. Its return value becomes the Result of the completed worker.
    ''' </summary>
    Public Delegate Function DoWorkWithProgress(ByVal obj As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object

    Private _work As DoWorkWithProgress
    Private _arg As Object
    Private _cancellable As Boolean
    Private _completed As System.ComponentModel.RunWorkerCompletedEventArgs

    ''' <summary>
    ''' Runs work(arg) and shows its progress until it ends. Returns the worker's completion
    ''' arguments (Result, or Error when the work threw), or Nothing when the user cancelled.
    ''' </summary>
    Public Shared Function DoWork(ByVal title As String, ByVal work As DoWorkWithProgress, ByVal arg As Object, ByVal cancellable As Boolean, ByVal owner As IWin32Window) As System.ComponentModel.RunWorkerCompletedEventArgs
        Return Run(title, work, arg, cancellable, owner, True)
    End Function

    ''' <summary>
    ''' As DoWork, for work that reports no progress: the bar only shows that something is going on.
    ''' </summary>
    Public Shared Function DoWorkWithoutProgress(ByVal title As String, ByVal work As DoWorkWithProgress, ByVal arg As Object, ByVal cancellable As Boolean, ByVal owner As IWin32Window) As System.ComponentModel.RunWorkerCompletedEventArgs
        Return Run(title, work, arg, cancellable, owner, False)
    End Function

    Private Shared Function Run(ByVal title As String, ByVal work As DoWorkWithProgress, ByVal arg As Object, ByVal cancellable As Boolean, ByVal owner As IWin32Window, ByVal showProgress As Boolean) As System.ComponentModel.RunWorkerCompletedEventArgs
        Using frm As New ProgressForm()
            frm.Text = title
            frm.lblStatus.Text = title & "..."
            frm._work = work
            frm._arg = arg
            frm._cancellable = cancellable
            frm.btnCancel.Enabled = cancellable
            If Not showProgress Then frm.prgProgress.Style = ProgressBarStyle.Marquee
            frm.ShowDialog(owner)
            If frm._completed Is Nothing OrElse frm._completed.Cancelled Then Return Nothing
            Return frm._completed
        End Using
    End Function

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        bwWork.RunWorkerAsync(_arg)
    End Sub

    Private Sub bwWork_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwWork.DoWork
        e.Result = _work(e.Argument, bwWork)
        ' Work that saw the cancel request returns early with a partial result, which is dropped.
        If bwWork.CancellationPending Then e.Cancel = True
    End Sub

    Private Sub bwWork_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwWork.ProgressChanged
        If prgProgress.Style <> ProgressBarStyle.Marquee Then
            prgProgress.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage))
        End If
    End Sub

    Private Sub bwWork_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwWork.RunWorkerCompleted
        _completed = e
        DialogResult = If(e.Cancelled, DialogResult.Cancel, DialogResult.OK)
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not _cancellable Then Return
        bwWork.CancelAsync()
        btnCancel.Enabled = False
        lblStatus.Text = "Cancelling..."
    End Sub

    ''' <summary>
    ''' The window stays until the work has ended; closing it earlier counts as Cancel.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If _completed Is Nothing Then
            e.Cancel = True
            If _cancellable AndAlso bwWork.IsBusy AndAlso Not bwWork.CancellationPending Then btnCancel_Click(btnCancel, EventArgs.Empty)
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
