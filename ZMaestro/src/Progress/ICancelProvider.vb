Namespace Progress
''' <summary>
''' Provides a component's current CancelPending boolean.
''' </summary>
Public Interface ICancelProvider

    ''' <summary>
    ''' Returns True once cancellation has been requested for the component.
    ''' </summary>
    Function IsCancelPending() As Boolean


End Interface
End Namespace
