Namespace Progress
''' <summary>
''' A progress value set directly through SetProgress.
''' </summary>
Public Class SingleProgressProvider
    Implements IProgressProvider, IProgressReceiver

    Private _progress As Double

    Public Event ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IProgressProvider.ProgressChanged

    Public Function GetProgress() As Double Implements IProgressProvider.GetProgress
        Return _progress
    End Function

    Public Sub SetProgress(ByVal value As Double) Implements IProgressReceiver.SetProgress
        _progress = value
        RaiseEvent ProgressChanged(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
