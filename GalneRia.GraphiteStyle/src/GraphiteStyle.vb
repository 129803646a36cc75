' Draws a grey-only theme for WinForms controls, in which every colour comes from GetColor.
' GetColor adds a brightness offset to the shared Variation level, scales the sum into the
' MinValue..MaxValue range and converts it to a grey. Variation is cached in cachedVar and
' mirrored to an optional IUIColorProvider, and changing it through the property raises
' StyleChanged so listeners can repaint. The drawing routines (buttons, text, lines, images,
' slider, knob) read derived properties such as LineColor and TextColor on every call, so their
' output follows the current Variation. Text and images get a shadow copy at TextShadowOffset
' first and the foreground on top, and whether text is light or dark flips at Variation 0.5.
Imports System.Drawing, System.Drawing.Drawing2D, System.Windows.Forms
Imports ZPixel

Public Module GraphiteStyle
    ''' <summary>
    ''' Only the Variation setter raises this; assigning Provider or changing MinValue or MaxValue
    ''' alters the colours without raising it.
    ''' </summary>
    Public Event StyleChanged()

    ''' <summary>
    ''' Variation level read by GetColor; it stays 0.4 until a Provider assignment or a Variation
    ''' assignment replaces it.
    ''' </summary>
    Private cachedVar As Double = 0.4

    Public Property Provider As IUIColorProvider
        Get
            Return _provider
        End Get
        Set(value As IUIColorProvider)
            _provider = value
            ' Assigning a provider pulls its UIColor into the cache without raising StyleChanged,
            ' while assigning Nothing keeps the last level.
            If value IsNot Nothing Then cachedVar = value.UIColor
        End Set
    End Property
    Private _provider As IUIColorProvider

    Public Property Variation() As Double
        Get
            Return cachedVar
        End Get
        Set(ByVal value As Double)
            ' The Provider, when one is assigned, receives the value as well.
            If _provider IsNot Nothing Then _provider.UIColor = value
            cachedVar = value
            ' Raised after cachedVar is updated, so handlers that repaint already see the new
            ' colours.
            RaiseEvent StyleChanged()
        End Set
    End Property

    Private _minVal As Double = 0
    Private _maxVal As Double = 1

    ''' <summary>
    ''' Bounds that GetColor maps the sum of Variation and offset into before scaling to 0..255;
    ''' with MinValue 0.2, MaxValue 0.6 and a sum of 1 the result is (1 * 0.4 + 0.2) * 255 = 153.
    ''' </summary>
    Public Property MinValue() As Double
        Get
            Return _minVal
        End Get
        Set(ByVal value As Double)
            _minVal = value
        End Set
    End Property
    Public Property MaxValue() As Double
        Get
            Return _maxVal
        End Get
        Set(ByVal value As Double)
            _maxVal = value
        End Set
    End Property

    ''' <summary>
    ''' Positive offsets give lighter greys and negative ones darker greys, as long as MaxValue
    ''' exceeds MinValue. With Variation 0.4, default bounds and subVariation 0.1 the value is (0.5
    ''' * 1 + 0) * 255 = 127.5, which CInt rounds to the even 128, giving RGB(128,128,128).
    ''' </summary>
    Public Function GetColor(ByVal subVariation As Double) As Color
        Dim val As Integer = CInt(((subVariation + Variation) * (_maxVal - _minVal) + _minVal) * &HFF)
        ' Clamping is needed because offsets such as LineColor's -0.6 push the sum outside 0..1,
        ' and Color.FromArgb throws outside 0..255; at Variation 0.4 that offset gives -51,
        ' clamped to 0, which is black.
        val = Math.Min(255, Math.Max(0, val))
        Return Color.FromArgb(val, val, val)
    End Function

    ''' <summary>
    ''' Draws a rounded button from three nested outlines. The outer ring fades from transparent at
    ''' the top to a light grey at the bottom, a LineColor outline surrounds the filled middle, and
    ''' the inner ring is lit at the top and fades downward. Pushed and Checked darken the inner
    ''' ring to offset -0.1 for a sunken look, Flat brightens the top of the fill, and Inactive uses
    ''' a flat mid-grey fill.
    ''' </summary>
    Public Sub DrawButton(ByVal gr As Graphics, ByVal r As Rectangle, ByVal state As ButtonState)
        gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' Each rectangle is one pixel narrower than the area it covers, because a one-pixel stroke
        ' on width w touches w+1 pixels; stepping in by 1 and shrinking by 2 keeps the three rings
        ' adjacent without overlapping.
        Dim rect = New RectangleF(r.X, r.Y, r.Width - 1, r.Height - 1)
        Dim pathOutset As GraphicsPath = GraphicsUtils.GetRoundedRect(rect, 2)

        rect = New RectangleF(r.X + 1, r.Y + 1, r.Width - 3, r.Height - 3)
        Dim pathMiddle As GraphicsPath = GraphicsUtils.GetRoundedRect(rect, 2)

        rect = New RectangleF(r.X + 2, r.Y + 2, r.Width - 5, r.Height - 5)
        Dim pathInset As GraphicsPath = GraphicsUtils.GetRoundedRect(rect, 2)

        Dim outsetBrush As Brush = Nothing
        Dim outlineBrush As Brush = New SolidBrush(LineColor)
        Dim insetBrush As Brush = Nothing
        Dim middleBrush As Brush = Nothing

        Select Case state
            Case ButtonState.Inactive
                ' The gradient starts one pixel above the top edge, so the transparent end already
                ' lies outside the first drawn row.
                outsetBrush = New LinearGradientBrush(r.Location + New Size(0, -1), New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.1), Color.Transparent)
                middleBrush = New SolidBrush(GetColor(0))
            Case ButtonState.Normal
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.1), GetColor(-0.05))
            Case ButtonState.Checked, ButtonState.Pushed
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(-0.1), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0), GetColor(-0.05))
            Case ButtonState.Flat
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), GetColor(-0.05))
        End Select

        ' The fill comes first so that the three outlines are stroked over its edge.
        gr.FillPath(middleBrush, pathMiddle)
        ' The pens take the gradient brushes so each outline carries the vertical fade; the
        ' brushes and paths are created in this method and disposed here once the pens are
        ' released.
        Using outsetPen As New Pen(outsetBrush), outlinePen As New Pen(outlineBrush), insetPen As New Pen(insetBrush)
            gr.DrawPath(outsetPen, pathOutset)
            gr.DrawPath(outlinePen, pathMiddle)
            gr.DrawPath(insetPen, pathInset)
        End Using
        outsetBrush.Dispose()
        outlineBrush.Dispose()
        insetBrush.Dispose()
        middleBrush.Dispose()
        pathOutset.Dispose()
        pathMiddle.Dispose()
        pathInset.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same three layers and the same state colours as DrawButton, but with plain
    ''' rectangles so the corners stay square; the paths give way to rectangles with identical
    ''' insets.
    ''' </summary>
    Public Sub DrawSquaredButton(ByVal gr As Graphics, ByVal r As Rectangle, ByVal state As ButtonState)
        gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim outsetRect As New Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1)
        Dim middleRect As New Rectangle(r.X + 1, r.Y + 1, r.Width - 3, r.Height - 3)
        Dim insetRect As New Rectangle(r.X + 2, r.Y + 2, r.Width - 5, r.Height - 5)

        Dim outsetBrush As Brush = Nothing
        Dim outlineBrush As Brush = New SolidBrush(LineColor)
        Dim insetBrush As Brush = Nothing
        Dim middleBrush As Brush = Nothing

        ' Only Inactive, Normal, Checked, Pushed and Flat assign brushes; other values leave them
        ' Nothing and FillRectangle throws.
        Select Case state
            Case ButtonState.Inactive
                outsetBrush = New LinearGradientBrush(r.Location + New Size(0, -1), New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.1), Color.Transparent)
                middleBrush = New SolidBrush(GetColor(0))
            Case ButtonState.Normal
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.1), GetColor(-0.05))
            Case ButtonState.Checked, ButtonState.Pushed
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(-0.1), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0), GetColor(-0.05))
            Case ButtonState.Flat
                outsetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
                insetBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), Color.Transparent)
                middleBrush = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), GetColor(-0.05))
        End Select

        gr.FillRectangle(middleBrush, middleRect)
        Using outsetPen As New Pen(outsetBrush), outlinePen As New Pen(outlineBrush), insetPen As New Pen(insetBrush)
            gr.DrawRectangle(outsetPen, outsetRect)
            gr.DrawRectangle(outlinePen, middleRect)
            gr.DrawRectangle(insetPen, insetRect)
        End Using
        outsetBrush.Dispose()
        outlineBrush.Dispose()
        insetBrush.Dispose()
        middleBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Aligns sf as a label's TextAlign says: the row (Top, Middle or Bottom) sets the vertical
    ''' alignment, and the column (Left, Center or Right) the horizontal.
    ''' </summary>
    Friend Sub SetAlignment(ByVal sf As StringFormat, ByVal align As ContentAlignment)
        Select Case align
            Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                sf.LineAlignment = StringAlignment.Far
            Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                sf.LineAlignment = StringAlignment.Center
            Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                sf.LineAlignment = StringAlignment.Near
        End Select

        Select Case align
            Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                sf.Alignment = StringAlignment.Center
            Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                sf.Alignment = StringAlignment.Near
            Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                sf.Alignment = StringAlignment.Far
        End Select
    End Sub

    ''' <summary>
    ''' Draws the text twice: first a TextShadow copy shifted by TextShadowOffset, then the real
    ''' text in TextColor, or in TextDisabled when enabled is False. With compatible set, GDI+
    ''' DrawString uses sf as given; otherwise sf is translated into TextFormatFlags for
    ''' TextRenderer.
    ''' </summary>
    Public Sub DrawText(ByVal gr As Graphics, ByVal text As String, ByVal f As Font, ByVal r As Rectangle, ByVal sf As StringFormat, Optional ByVal enabled As Boolean = True, Optional ByVal compatible As Boolean = True)
        If compatible Then
            ' r is a ByVal structure, so shifting it changes only the local copy, and the
            ' subtraction below puts the foreground back on the caller's rectangle; below
            ' Variation 0.5 the shadow sits one pixel above the text.
            r.Location += TextShadowOffset
            Using shadowBrush As New SolidBrush(TextShadow)
                gr.DrawString(text, f, shadowBrush, CType(r, RectangleF), sf)
            End Using
            r.Location -= TextShadowOffset
            Using textBrush As New SolidBrush(If(enabled, TextColor, TextDisabled))
                gr.DrawString(text, f, textBrush, CType(r, RectangleF), sf)
            End Using
        Else
            ' Starts at zero, and TextFormatFlags.Default is also zero, so the Near cases add
            ' nothing and leave the text aligned top and left.
            Dim flags As TextFormatFlags

            Select Case sf.LineAlignment
                Case StringAlignment.Near
                    flags = flags Or TextFormatFlags.Default
                Case StringAlignment.Center
                    flags = flags Or TextFormatFlags.VerticalCenter
                Case StringAlignment.Far
                    flags = flags Or TextFormatFlags.Bottom
            End Select

            Select Case sf.Alignment
                Case StringAlignment.Near
                    flags = flags Or TextFormatFlags.Default
                Case StringAlignment.Center
                    flags = flags Or TextFormatFlags.HorizontalCenter
                Case StringAlignment.Far
                    flags = flags Or TextFormatFlags.Right
            End Select

            If sf.FormatFlags <> 0 Then flags = flags Or TextFormatFlags.NoClipping

            ' Trimming is translated only when sf carries some format flag; with FormatFlags 0 the
            ' value of sf.Trimming has no effect here.
            If (sf.FormatFlags <> 0) Then
                Select Case sf.Trimming
                    Case StringTrimming.EllipsisCharacter
                        flags = flags Or TextFormatFlags.EndEllipsis
                    Case StringTrimming.EllipsisWord
                        flags = flags Or TextFormatFlags.WordEllipsis
                    Case StringTrimming.EllipsisPath
                        flags = flags Or TextFormatFlags.PathEllipsis
                    Case StringTrimming.Word
                        flags = flags Or TextFormatFlags.WordBreak
                End Select
            End If

            r.Location += TextShadowOffset
            TextRenderer.DrawText(gr, text, f, r, TextShadow, flags)
            r.Location -= TextShadowOffset
            TextRenderer.DrawText(gr, text, f, r, If(enabled, TextColor, TextDisabled), flags)
        End If
    End Sub

    ''' <summary>
    ''' Draws an etched line: LineColor from p1 to p2, then a LineShadow copy one pixel right and
    ''' one pixel down. At Variation 0.4 this gives black over a 128 grey.
    ''' </summary>
    Public Sub DrawLine(ByVal gr As Graphics, ByVal p1 As Point, ByVal p2 As Point)
        Using linePen As New Pen(LineColor, 1), shadowPen As New Pen(LineShadow, 1)
            gr.DrawLine(linePen, p1, p2)
            gr.DrawLine(shadowPen, New Point(p1.X + 1, p1.Y + 1), New Point(p2.X + 1, p2.Y + 1))
        End Using
    End Sub
    ''' <summary>
    ''' Coordinate overload that forwards to the Point version.
    ''' </summary>
    Public Sub DrawLine(ByVal gr As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        DrawLine(gr, New Point(x1, y1), New Point(x2, y2))
    End Sub

    ''' <summary>
    ''' Passes img to DrawImageColorized twice, each time with the whole bitmap as the pixel source.
    ''' The first pass uses TextShadow at r shifted by TextShadowOffset, and the second uses
    ''' TextColor, or TextDisabled, at r, so the image sits over its shadow just as DrawText does.
    ''' </summary>
    Public Sub DrawImage(ByVal gr As Graphics, ByVal img As Bitmap, ByVal r As Rectangle, Optional ByVal shadow As Boolean = True, Optional ByVal enabled As Boolean = True)
        If (shadow) Then
            ' Render shadow
            gr.DrawImageColorized(img, TextShadow, New Rectangle(r.X + TextShadowOffset.Width, r.Y + TextShadowOffset.Height, r.Width, r.Height), New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
        End If
        ' Render the image
        gr.DrawImageColorized(img, If(enabled, TextColor, TextDisabled), r, New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Draws a horizontal slider: a 2-pixel-high track across the middle of r, filled with
    ''' LineShadow and outlined in LineColor, then a 10-by-10 round thumb. The thumb's centre sits
    ''' at the fraction filled of r's width after r is inset by 5 pixels, and GraphiteTrackBar
    ''' passes filled in 0..1. When disabled, the thumb colours use alpha 128 instead of 255.
    ''' </summary>
    Public Sub DrawSlider(ByVal gr As Graphics, ByVal r As Rectangle, ByVal filled As Double, ByVal enabled As Boolean)
        Dim alpha As Integer = 255
        If (enabled = False) Then alpha = 128

        Dim fillPen As Pen = New Pen(Color.FromArgb(alpha, 50, 50, 50), 2)
        fillPen.EndCap = Drawing2D.LineCap.Round
        fillPen.StartCap = Drawing2D.LineCap.Round

        ' The track is centred vertically, starting one pixel above the midline.
        Dim drawRect As Rectangle = New Rectangle(r.X, r.Y + r.Height / 2 - 1, r.Width, 2)
        Dim pathRegion As GraphicsPath = GraphicsUtils.GetRoundedRect(drawRect, 2)

        ' Draw the region
        Using regionBrush As New SolidBrush(LineShadow), regionPen As New Pen(LineColor)
            gr.FillPath(regionBrush, pathRegion)
            gr.DrawPath(regionPen, pathRegion)
        End Using
        pathRegion.Dispose()

        ' The 5-pixel inset keeps the 10-pixel thumb inside r at both ends. For r = 0,0,100,30 the
        ' inset area is X 5, width 90, so filled 0.5 puts the thumb centre at X 50 with its left
        ' edge at 45, and vertically it lands at Y 10..20, centred on the original 15.
        r.Inflate(-5, -5)

        Dim rect = New RectangleF(r.X + filled * r.Width - 5, r.Y + r.Height / 2 - 5, 10, 10)
        ' The outer thumb shades from offset 0.1 at the top to -0.05 at the bottom, and innerBrush
        ' runs the same colours in reverse.
        Dim btnBrush As Brush = New LinearGradientBrush(rect.Location, rect.Location + New SizeF(0, rect.Height), Color.FromArgb(alpha, GetColor(0.1)), Color.FromArgb(alpha, GetColor(-0.05)))
        gr.FillEllipse(btnBrush, rect)
        Using thumbPen As New Pen(LineColor)
            gr.DrawEllipse(thumbPen, rect)
        End Using
        Dim innerBrush As Brush = New LinearGradientBrush(rect.Location, rect.Location + New SizeF(0, rect.Height), Color.FromArgb(alpha, GetColor(-0.05)), Color.FromArgb(alpha, GetColor(0.1)))
        rect.Inflate(-8, -8)

        gr.FillEllipse(innerBrush, rect)
        btnBrush.Dispose()
        innerBrush.Dispose()
        fillPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a round knob from a disc with a diagonal light-to-dark gradient, a second disc 4
    ''' pixels in with the reverse gradient, and a 2-pixel indicator from radius h/2 - 10 out to the
    ''' rim. pos is a fraction of a full turn. enabled only changes the indicator colour, and these
    ''' fixed system greys do not follow Variation.
    ''' </summary>
    Public Sub DrawKnob(ByVal gr As Graphics, ByVal r As Rectangle, ByVal pos As Double, ByVal enabled As Boolean)
        Dim outer As Brush = New LinearGradientBrush(r.Location, New Point(r.Right, r.Bottom), Color.LightGray, Color.Gray)
        Dim inner As Brush = New LinearGradientBrush(r.Location, New Point(r.Right, r.Bottom), Color.Gray, Color.LightGray)

        gr.FillEllipse(outer, r)
        gr.FillEllipse(inner, Rectangle.Inflate(r, -4, -4))

        Dim center As Point = r.Location + New Size(r.Width \ 2, r.Height \ 2)
        ' Adding pi/2 points pos 0 straight down, because screen Y grows downward (cos 0, sin 1);
        ' pos 0.25 gives pi and points left, so a rising pos turns clockwise.
        Dim ang As Double = (pos * 2) * Math.PI + Math.PI / 2
        Using indicatorPen As New Pen(If(enabled, Color.DimGray, Color.Black), 2)
            ' Both end points use r.Height as the radius on both axes, so the knob is meant for a
            ' square r, and the integer division truncates, for example height 41 gives radius 20.
            gr.DrawLine(indicatorPen, New Point(CInt((r.Height \ 2 - 10) * Math.Cos(ang)), CInt(((r.Height \ 2 - 10) * Math.Sin(ang)))) + New Size(center), New Point(CInt(((r.Height \ 2) * Math.Cos(ang))), CInt(((r.Height \ 2) * Math.Sin(ang)))) + New Size(center))
        End Using
        outer.Dispose()
        inner.Dispose()
    End Sub

    ''' <summary>
    ''' Renders img through DrawImage into a new bitmap that grows by the absolute shadow offset
    ''' when shadow is True, so the shadow is not cut off. A negative offset moves the image inward
    ''' by the same amount: below Variation 0.5 the offset is (0,-1), so a 16x16 image gives a 16x17
    ''' bitmap with the image at y 1 and its shadow at y 0. The returned bitmap belongs to the
    ''' caller.
    ''' </summary>
    Public Function GenerateImage(ByVal img As Bitmap, Optional ByVal shadow As Boolean = True) As Bitmap
        With img
            Dim genImage As New Bitmap(.Width + If(Not shadow, 0, Math.Abs(TextShadowOffset.Width)), .Height + If(Not shadow, 0, Math.Abs(TextShadowOffset.Height)))

            Dim g As Graphics = Graphics.FromImage(genImage)
            DrawImage(g, img, New Rectangle(If(shadow AndAlso TextShadowOffset.Width < 0, -TextShadowOffset.Width, 0), If(shadow AndAlso TextShadowOffset.Height < 0, -TextShadowOffset.Height, 0), img.Width, img.Height), shadow)

            g.Dispose()
            Return genImage
        End With
    End Function

    ''' <summary>
    ''' Outline colour 0.6 darker than the base level, which clamps to black at Variation 0.4.
    ''' </summary>
    Public ReadOnly Property LineColor() As Color
        Get
            Return GetColor(-0.6)
        End Get
    End Property
    ''' <summary>
    ''' Highlight paired with LineColor, a 128 grey at Variation 0.4 with the default bounds.
    ''' </summary>
    Public ReadOnly Property LineShadow() As Color
        Get
            Return GetColor(0.1)
        End Get
    End Property

    ''' <summary>
    ''' Contrast flips at Variation 0.5: darker schemes get text 0.6 lighter than the base, lighter
    ''' schemes 0.6 darker. At 0.4 the text is 255 white, and at 0.7 it is 0.1 * 255 = 25.5, which
    ''' rounds to 26.
    ''' </summary>
    Public ReadOnly Property TextColor() As Color
        Get
            If Variation < 0.5 Then
                Return GetColor(0.6)
            Else
                Return GetColor(-0.6)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Shares the 0.5 threshold with TextColor and TextShadowOffset; the three must change together
    ''' or the shadow ends up on the wrong side or in the wrong shade.
    ''' </summary>
    Public ReadOnly Property TextShadow() As Color
        Get
            If Variation < 0.5 Then
                Return GetColor(-0.3)
            Else
                Return GetColor(0.1)
            End If
        End Get
    End Property
    ''' <summary>
    ''' The same in both schemes, 0.2 darker than the base, which is 51 at Variation 0.4.
    ''' </summary>
    Public ReadOnly Property TextDisabled() As Color
        Get
            Return GetColor(-0.2)
        End Get
    End Property

    ''' <summary>
    ''' Darker schemes cast the shadow one pixel up and lighter ones one pixel down; Width is 0 in
    ''' both branches, although DrawImage and GenerateImage also apply it horizontally.
    ''' </summary>
    Public ReadOnly Property TextShadowOffset() As Size
        Get
            If Variation < 0.5 Then
                Return New Size(0, -1)
            Else
                Return New Size(0, 1)
            End If
        End Get
    End Property
End Module
