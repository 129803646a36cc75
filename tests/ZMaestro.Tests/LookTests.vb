Imports Xunit
Imports GalneRia.GraphiteStyle

''' <summary>
''' The look (001).
''' </summary>
Public Class LookTests

    Private Class ColorProvider
        Implements IUIColorProvider
        Public Property UIColor As Double Implements IUIColorProvider.UIColor
    End Class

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

    ''' <summary>
    ''' The drawing rules the style rests on: a button is a rounded rectangle (its corner stays
    ''' untouched, its middle is painted), and an icon is drawn in the text colour over its opaque
    ''' pixels only.
    ''' </summary>
    <Fact>
    Public Sub ButtonsAreRoundedAndIconsTakeTheTextColour()
        Using bmp As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(bmp)
            GraphiteStyle.DrawButton(g, New Rectangle(0, 0, 40, 20), ButtonState.Normal)
            Assert.True(bmp.GetPixel(0, 0).A < 128)
            Assert.Equal(255, bmp.GetPixel(20, 10).A)
        End Using
        Using icon As New Bitmap(4, 4), bmp As New Bitmap(4, 4), g As Graphics = Graphics.FromImage(bmp)
            icon.SetPixel(1, 1, Color.Black)
            GraphiteStyle.DrawImage(g, icon, New Rectangle(0, 0, 4, 4), False)
            Assert.Equal(GraphiteStyle.TextColor.ToArgb(), bmp.GetPixel(1, 1).ToArgb())
            Assert.Equal(0, bmp.GetPixel(3, 3).A)
        End Using
    End Sub
End Class
