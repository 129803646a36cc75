''' <summary>
''' Focusing a child does not scroll the panel, and one mouse wheel event can be swallowed on
''' request.
''' </summary>
Public Class SupressScrollPanel
    Inherits Panel
    ' The property "AutoScrollPosition" returns still the correct value,
    ' despite the fact that this method has been overridden!
    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        Return AutoScrollPosition
    End Function

    Private _ignoreWheel As Boolean = False
    ''' <summary>
    ''' The flag covers only the next wheel event.
    ''' </summary>
    Public Sub SetMouseWheelIgnore()
        _ignoreWheel = True
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        If _ignoreWheel = False Then
            MyBase.OnMouseWheel(e)
        End If
        ' The flag is cleared even when the event was ignored, so exactly one event is skipped.
        _ignoreWheel = False
    End Sub
End Class
