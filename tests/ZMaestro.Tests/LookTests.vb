Imports Xunit
Imports System.Drawing.Imaging
Imports GalneRia.GraphiteStyle
Imports ZPixel

''' <summary>
''' The look (001) and the imaging helpers it draws with (ZPixel).
''' </summary>
Public Class LookTests

    Private Class ColorProvider
        Implements IUIColorProvider
        Public Property UIColor As Double Implements IUIColorProvider.UIColor
    End Class

    ''' <summary>
    ''' A rounded rectangle fills its bounds but not its corners; a radius too large for the
    ''' rectangle shrinks to fit, and an empty rectangle gives an empty path.
    ''' </summary>
    <Fact>
    Public Sub RoundedRectKeepsItsBoundsAndCutsItsCorners()
        Using path = GraphicsUtils.GetRoundedRect(New Rectangle(10, 20, 100, 40), 10)
            Assert.Equal(New Rectangle(10, 20, 100, 40), Rectangle.Round(path.GetBounds()))
            Assert.False(path.IsVisible(11, 21))
            Assert.True(path.IsVisible(60, 21))
            Assert.True(path.IsVisible(11, 40))
        End Using
        Using path = GraphicsUtils.GetRoundedRect(New RectangleF(0, 0, 6, 4), 10)
            Assert.Equal(New Rectangle(0, 0, 6, 4), Rectangle.Round(path.GetBounds()))
        End Using
        Using path = GraphicsUtils.GetRoundedRect(New Rectangle(0, 0, -1, 20), 2)
            Assert.Equal(0, path.PointCount)
        End Using
    End Sub

    ''' <summary>
    ''' A glyph is drawn in the given colour where it is opaque, and leaves its transparent pixels
    ''' untouched.
    ''' </summary>
    <Fact>
    Public Sub ColorizedImageTintsOnlyOpaquePixels()
        Using glyph As New Bitmap(2, 1, PixelFormat.Format32bppArgb), target As New Bitmap(2, 1, PixelFormat.Format32bppArgb)
            glyph.SetPixel(0, 0, Color.Black)
            glyph.SetPixel(1, 0, Color.Transparent)
            Using g As Graphics = Graphics.FromImage(target)
                g.DrawImageColorized(glyph, Color.FromArgb(255, 200, 100, 50), New Rectangle(0, 0, 2, 1), New Rectangle(0, 0, 2, 1))
            End Using
            Assert.Equal(Color.FromArgb(255, 200, 100, 50).ToArgb(), target.GetPixel(0, 0).ToArgb())
            Assert.Equal(0, target.GetPixel(1, 0).A)
        End Using
    End Sub

    ''' <summary>
    ''' The spectrogram's log zoom: with log 10 the lower half of the frequencies (red) fills the
    ''' bottom log10(5.5) = 74% of the rows, as AudioEditor.FrequencyToY places them.
    ''' </summary>
    <Fact>
    Public Sub LogarithmicRollSpreadsTheLowFrequencies()
        Dim src As New Bitmap(1, 100, PixelFormat.Format32bppArgb)
        For y = 0 To 99
            src.SetPixel(0, y, If(y >= 50, Color.Red, Color.Blue))
        Next
        Using img As Bitmap = OffsetFilters.LogarithmicRollFilter(src, 100, 10, Nothing)
            Assert.Equal(100, img.Height)
            Assert.Equal(Color.Red.ToArgb(), img.GetPixel(0, 30).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), img.GetPixel(0, 22).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' A Graphite form takes the style's base shade and follows it when the shade changes.
    ''' </summary>
    <Fact>
    Public Sub GraphiteFormFollowsStyleChanged()
        Dim old As Double = GraphiteStyle.Variation
        GraphiteStyle.Provider = New ColorProvider With {.UIColor = old}
        Try
            Using f As New GraphiteForm
                Assert.Equal(GraphiteStyle.GetColor(0), f.BackColor)
                GraphiteStyle.Variation = 0.7
                Assert.Equal(GraphiteStyle.GetColor(0), f.BackColor)
                Assert.Equal(GraphiteStyle.TextColor, f.ForeColor)
            End Using
        Finally
            GraphiteStyle.Variation = old
            GraphiteStyle.Provider = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The panel modes the app adds: WorkspaceInactive fills with the workspace shade, Panel draws
    ''' a squared raised frame (LineColor outline one pixel in).
    ''' </summary>
    <Fact>
    Public Sub PanelModesPaintTheirShades()
        Using p As New GraphitePanel With {.Size = New Size(20, 20), .DisplayMode = GraphiteBorderStyle.WorkspaceInactive}, bmp As New Bitmap(20, 20)
            p.DrawToBitmap(bmp, New Rectangle(0, 0, 20, 20))
            Assert.Equal(GraphiteStyle.GetColor(-0.1).ToArgb(), bmp.GetPixel(10, 10).ToArgb())
            p.DisplayMode = GraphiteBorderStyle.Panel
            p.DrawToBitmap(bmp, New Rectangle(0, 0, 20, 20))
            Assert.Equal(GraphiteStyle.LineColor.ToArgb(), bmp.GetPixel(1, 10).ToArgb())
        End Using
    End Sub
End Class
