' Stand-in for the maker's imaging library ZPixel (which can't be had): the drawing helpers the
' project calls, done with plain GDI+.
Namespace ZPixel
    Public Module GraphicsUtils

        ''' <summary>
        ''' A closed path around r with corners rounded by radius; the radius shrinks to fit small
        ''' rectangles, and an empty rectangle gives an empty path.
        ''' </summary>
        Public Function GetRoundedRect(ByVal r As RectangleF, ByVal radius As Single) As GraphicsPath
            Dim path As New GraphicsPath
            If r.Width <= 0 OrElse r.Height <= 0 Then Return path
            Dim d As Single = Math.Min(radius * 2, Math.Min(r.Width, r.Height))
            If d <= 0 Then
                path.AddRectangle(r)
                Return path
            End If
            path.AddArc(r.X, r.Y, d, d, 180, 90)
            path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            Return path
        End Function

        Public Function GetRoundedRect(ByVal r As Rectangle, ByVal radius As Single) As GraphicsPath
            Return GetRoundedRect(CType(r, RectangleF), radius)
        End Function

        ''' <summary>
        ''' Draws the shape of img (its alpha) filled with the colour c; c's own alpha scales it.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub DrawImageColorized(ByVal gr As Graphics, ByVal img As Image, ByVal c As Color, ByVal dest As Rectangle, ByVal src As Rectangle, Optional ByVal unit As GraphicsUnit = GraphicsUnit.Pixel)
            Dim m As Single()() = {
                New Single() {0, 0, 0, 0, 0}, New Single() {0, 0, 0, 0, 0}, New Single() {0, 0, 0, 0, 0},
                New Single() {0, 0, 0, c.A / 255.0F, 0},
                New Single() {c.R / 255.0F, c.G / 255.0F, c.B / 255.0F, 0, 1}}
            Using attr As New ImageAttributes
                attr.SetColorMatrix(New ColorMatrix(m))
                gr.DrawImage(img, dest, src.X, src.Y, src.Width, src.Height, unit, attr)
            End Using
        End Sub

        ''' <summary>
        ''' A new w by h bitmap holding img stretched to fit.
        ''' </summary>
        Public Function Scale(ByVal img As Image, ByVal w As Integer, ByVal h As Integer) As Bitmap
            Dim ret As New Bitmap(Math.Max(1, w), Math.Max(1, h), PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(ret), attr As New ImageAttributes
                g.InterpolationMode = InterpolationMode.HighQualityBilinear
                g.PixelOffsetMode = PixelOffsetMode.Half
                ' Keeps the edge pixels from blending with transparent black.
                attr.SetWrapMode(WrapMode.TileFlipXY)
                g.DrawImage(img, New Rectangle(0, 0, ret.Width, ret.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            End Using
            Return ret
        End Function

        ''' <summary>
        ''' A copy of img whose alpha is multiplied by factor (0.5 gives half opacity).
        ''' </summary>
        Public Function MultiplyAlpha(ByVal img As Image, ByVal factor As Single) As Bitmap
            Dim m As New ColorMatrix
            m.Matrix33 = factor
            Return DrawWithMatrix(img, m, PixelFormat.Format32bppArgb)
        End Function

        ''' <summary>
        ''' A copy of img turned by angle degrees clockwise about its centre, on a bitmap just large
        ''' enough to hold all of it.
        ''' </summary>
        Public Function Rotate(ByVal img As Image, ByVal angle As Single) As Bitmap
            Dim rad As Double = angle * Math.PI / 180
            Dim cos As Double = Math.Abs(Math.Cos(rad)), sin As Double = Math.Abs(Math.Sin(rad))
            Dim w As Integer = Math.Max(1, CInt(Math.Ceiling(img.Width * cos + img.Height * sin - 0.001)))
            Dim h As Integer = Math.Max(1, CInt(Math.Ceiling(img.Width * sin + img.Height * cos - 0.001)))
            Dim ret As New Bitmap(w, h, PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(ret)
                g.InterpolationMode = InterpolationMode.HighQualityBilinear
                g.TranslateTransform(w / 2.0F, h / 2.0F)
                g.RotateTransform(angle)
                g.DrawImage(img, -img.Width / 2.0F, -img.Height / 2.0F, img.Width, img.Height)
            End Using
            Return ret
        End Function

        ''' <summary>
        ''' A copy of img in the given pixel format with every pixel passed through the 5x5 colour
        ''' matrix (rows r, g, b, a, translation).
        ''' </summary>
        Public Function ApplyColorMatrix(ByVal img As Image, ByVal matrix As Single()(), ByVal format As PixelFormat) As Bitmap
            Return DrawWithMatrix(img, New ColorMatrix(matrix), format)
        End Function

        Private Function DrawWithMatrix(ByVal img As Image, ByVal m As ColorMatrix, ByVal format As PixelFormat) As Bitmap
            Dim ret As New Bitmap(img.Width, img.Height, format)
            Using g As Graphics = Graphics.FromImage(ret), attr As New ImageAttributes
                attr.SetColorMatrix(m)
                g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr)
            End Using
            Return ret
        End Function

    End Module
End Namespace
