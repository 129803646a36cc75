Namespace Progress
''' <summary>
''' Provides the current progress of a component.
''' </summary>
Public Interface IProgressProvider

    Function GetProgress() As Double

    ''' <summary>
    ''' Raised when the value returned by GetProgress has changed.
    ''' </summary>
    Event ProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)

End Interface
End Namespace
