' Stand-in for the maker's imaging library ZPixel (which can't be had): its per-pixel-alpha window.
' There is no UpdateLayeredWindow here, so the form sizes itself to Image and paints Image over a
' colour key (TransparencyKey) that leaves its fully transparent pixels see-through.
Namespace ZPixel
    Public Class LayeredForm
        Inherits Form

        Private Const WS_EX_TRANSPARENT As Integer = &H20
        Private Shared ReadOnly KeyColor As Color = Color.FromArgb(255, 0, 255)

        Private ReadOnly _clickThrough As Boolean
        Private _image As Bitmap

        ''' <summary>
        ''' clickThrough lets mouse clicks pass to the windows below.
        ''' </summary>
        Public Sub New(ByVal clickThrough As Boolean)
            _clickThrough = clickThrough
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            TransparencyKey = KeyColor
        End Sub

        ''' <summary>
        ''' The picture the window shows; setting it resizes the window to the picture.
        ''' </summary>
        Public Property Image() As Bitmap
            Get
                Return _image
            End Get
            Set(ByVal value As Bitmap)
                _image = value
                If value IsNot Nothing Then ClientSize = value.Size
                Invalidate()
            End Set
        End Property

        Protected Overrides ReadOnly Property CreateParams() As CreateParams
            Get
                Dim cp As CreateParams = MyBase.CreateParams
                If _clickThrough Then cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
                Return cp
            End Get
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            e.Graphics.Clear(KeyColor)
            If _image IsNot Nothing Then e.Graphics.DrawImage(_image, 0, 0, _image.Width, _image.Height)
        End Sub

    End Class
End Namespace
