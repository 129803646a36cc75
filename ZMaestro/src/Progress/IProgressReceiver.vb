Namespace Progress
''' <summary>
''' Sets the current progress a component.
''' </summary>
Public Interface IProgressReceiver

    ''' <summary>
    ''' For example, 0.25 means a quarter of the work is done.
    ''' </summary>
    Sub SetProgress(ByVal value As Double) ' Set progress to <value>, 0 <= value <= 1

End Interface
End Namespace
