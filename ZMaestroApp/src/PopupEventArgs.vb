''' <summary>
''' Arguments of a popup that is about to close; setting Cancel keeps it open.
''' </summary>
Public Class PopupCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs
End Class

''' <summary>
''' Arguments of a popup that has closed.
''' </summary>
Public Class PopupClosedEventArgs
    Inherits EventArgs
End Class
