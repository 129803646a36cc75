''' <summary>
''' Shows an image of an ImageList beside the mouse pointer while a drag and drop runs: StartDrag
''' shows it, DragDrop (called from GiveFeedback) moves it to the pointer, CompleteDrag hides it.
''' The image sits in a small borderless window just below and right of the pointer, so it never
''' covers the drop target.
''' </summary>
Public Class ImageListDrag

    Private Const PointerOffset As Integer = 8

    Private _window As DragImageWindow

    Public Property Imagelist As ImageList
    Public Property Owner As Control

    Public Sub StartDrag(ByVal index As Integer)
        CompleteDrag()
        If Imagelist Is Nothing OrElse index < 0 OrElse index >= Imagelist.Images.Count Then Exit Sub
        _window = New DragImageWindow(Imagelist.Images(index))
        If Owner IsNot Nothing Then _window.Owner = Owner.FindForm()
        DragDrop()
        _window.Show()
    End Sub

    Public Sub DragDrop()
        If _window IsNot Nothing Then
            _window.Location = Cursor.Position + New Size(PointerOffset, PointerOffset)
        End If
    End Sub

    Public Sub CompleteDrag()
        If _window IsNot Nothing Then
            _window.Close()
            _window.Dispose()
            _window = Nothing
        End If
    End Sub

    Private Class DragImageWindow
        Inherits Form

        Public Sub New(ByVal img As Image)
            FormBorderStyle = Windows.Forms.FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            TopMost = True
            Opacity = 0.7
            BackgroundImage = img
            BackgroundImageLayout = ImageLayout.None
            ClientSize = img.Size
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

End Class
