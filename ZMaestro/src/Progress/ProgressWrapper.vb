Namespace Progress
''' <summary>
''' Passes every progress change of Provider on to Receiver.
''' </summary>
Public Class ProgressWrapper
    Private _receiver As IProgressReceiver
    Private _provider As IProgressProvider

    Public Property Receiver() As IProgressReceiver
        Get
            Return _receiver
        End Get
        Set(ByVal value As IProgressReceiver)
            _receiver = value
        End Set
    End Property

    Public Property Provider() As IProgressProvider
        Get
            Return _provider
        End Get
        Set(ByVal value As IProgressProvider)
            If _provider IsNot Nothing Then RemoveHandler _provider.ProgressChanged, AddressOf Provider_ProgressChanged
            _provider = value
            If _provider IsNot Nothing Then AddHandler _provider.ProgressChanged, AddressOf Provider_ProgressChanged
        End Set
    End Property

    Private Sub Provider_ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _receiver IsNot Nothing Then _receiver.SetProgress(_provider.GetProgress)
    End Sub
End Class
End Namespace
