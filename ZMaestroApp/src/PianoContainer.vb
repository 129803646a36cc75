''' <summary>
''' Hosts the piano pnoMain, exposes its width, and forwards its PianoKeyPressed events to the
''' container's own handlers with the original sender.
''' </summary>
Public Class PianoContainer

    Public Property PianoWidth As Integer
        Get
            Return Me.pnoMain.Width
        End Get
        Set(ByVal value As Integer)
            Me.pnoMain.Width = value
        End Set
    End Property

    Public Event PianoKeyPressed(ByVal sender As Object, ByVal e As Piano.PianoKeyPressedEventArgs)
    Private Sub pnoMain_PianoKeyPressed(ByVal sender As Object, ByVal e As Piano.PianoKeyPressedEventArgs) Handles pnoMain.PianoKeyPressed
        RaiseEvent PianoKeyPressed(sender, e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)

        ' Drops are refused here as on the piano.
        drgevent.Effect = DragDropEffects.None
    End Sub


    ''' <summary>
    ''' Returning the current position keeps the view from jumping when a child, such as the piano,
    ''' gains focus.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        Return Me.AutoScrollPosition
    End Function

End Class
