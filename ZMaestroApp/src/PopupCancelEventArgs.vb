''' <summary>
''' Handler signatures for popup cancel and popup closed events, each taking its own event-args
''' type.
''' </summary>
Public Delegate Sub PopupCancelEventHandler(ByVal sender As Object, ByVal e As PopupCancelEventArgs)
Public Delegate Sub PopupClosedEventHandler(ByVal sender As Object, ByVal e As PopupClosedEventArgs)
