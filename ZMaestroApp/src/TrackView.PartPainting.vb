' Paints each track part as a rounded block on the track view, with extra blocks for its repeats,
' a shaded header band, type-specific content, the part name and the overlays for split and merge
' modes. PaintPart builds the outline path, clips to it and hands the part's first span to the
' MIDI, audio or video painter, each of which loops over the repeat copies itself. PaintPart also
' writes the part's Selection.Rect and removes the part's area from the caller's special region.
' PaintDragPart reuses PaintPart on an offscreen bitmap to draw a half-transparent drag preview.
Imports ZMaestro
Imports ZMaestro.DOM
Imports ZPixel

Partial Public Class TrackView : Inherits EditorBase
#Region " Constants "
#End Region

#Region " Brush Enhancements "

#End Region

#Region " PaintPart Method "

    ''' <summary>
    ''' Paints the specified part at the specified y coordinate into the given PaintEventArgs
    ''' </summary>
    Protected Sub PaintPart(ByVal e As PaintEventArgs, ByVal p As DOM.Part, ByVal y As Integer, ByVal specialRegion As Region)
        ' Brushes and content colors are looked up by part type, with separate selected and
        ' unselected variants.
        Dim be As BrushDictionaryEntry = BrushDictionary(p.Type)
        ' Collects the top-left corner of every repeat block so seam bars can be painted over them
        ' after the outline is stroked.
        Dim repeats As New ArrayList

        '' Paint the part
        Dim path As New Drawing2D.GraphicsPath
        Dim settingsPath As New Drawing2D.GraphicsPath
        ' Winding fill makes touching or overlapping subpaths fill as one shape instead of
        ' cancelling each other out.
        path.FillMode = Drawing2D.FillMode.Winding
        settingsPath.FillMode = Drawing2D.FillMode.Winding
        ' Part x and width scale by MeasureSize, since Start and Length are in measures; the block
        ' is 44 pixels tall and starts one pixel below y.
        Dim rect As New Rectangle(p.Start * MeasureSize, y + 1, p.Length * MeasureSize, 44)
        Dim settingsRect As RectangleF = CType(rect, RectangleF)
        path.AddPath(GraphicsUtils.GetRoundedRect(rect, 10.0!), False)
        ' The second path is inset by one pixel so the header gradient sits just inside the outer
        ' outline.
        settingsRect.Inflate(-1.0F, -1.0F)
        settingsPath.AddPath(GraphicsUtils.GetRoundedRect(settingsRect, 10.0!), False)
        Dim i As Integer
        ' Adds one full-length copy for each whole Length that fits in Repeats; for example, Start
        ' 2, Length 4 and Repeats 10 give copies at measures 6 and 10.
        If p.Length <> 0 AndAlso Math.Floor(p.Repeats / p.Length) <> 0 Then
            For i = 1 To Math.Floor(p.Repeats / p.Length)
                Dim r2 As New Rectangle(p.Start * MeasureSize + p.Length * i * MeasureSize, y + 1, p.Length * MeasureSize, rect.Height)
                If r2.Width > 0 AndAlso r2.Height > 0 Then
                    path.AddPath(GraphicsUtils.GetRoundedRect(CType(r2, RectangleF), 10.0!), False)
                    repeats.Add(r2.Location)
                    r2.Inflate(-1, -1)
                    settingsPath.AddPath(GraphicsUtils.GetRoundedRect(CType(r2, RectangleF), 10.0!), False)
                End If
            Next
        End If
        ' The remaining partial repeat (10 - 8 = 2 measures in that example) goes after the last
        ' full copy, at 2 + 4 * Floor(2.5 + 1) = measure 14.
        If Not p.Repeats - Math.Floor(p.Repeats / p.Length) * p.Length <= 0 Then
            Dim r2 As New Rectangle(p.Start * MeasureSize + p.Length * Math.Floor(p.Repeats / p.Length + 1) * MeasureSize, y + 1, (p.Repeats - Math.Floor(p.Repeats / p.Length) * p.Length) * MeasureSize, rect.Height)
            If r2.Width > 1 AndAlso r2.Height > 1 Then
                path.AddPath(GraphicsUtils.GetRoundedRect(CType(r2, RectangleF), 10.0!), False)
                repeats.Add(r2.Location)
                r2.Inflate(-1, -1)
                settingsPath.AddPath(GraphicsUtils.GetRoundedRect(CType(r2, RectangleF), 10.0!), False)
            End If
        End If
        e.Graphics.FillPath(If(p.Selection.IsSelected, be.SelectedBrush, be.UnselectedBrush), path)
        e.Graphics.DrawPath(New Pen(GalneRia.GraphiteStyle.GraphiteStyle.LineColor, 1.0F), path)

        '' Paint the header
        Dim nxBrush As New Drawing2D.LinearGradientBrush(rect.Location, rect.Location + New Size(0, CornerRadius), GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.6), Color.Transparent)
        Dim nxClip As Region = e.Graphics.Clip
        ' Limits the header stroke to a band CornerRadius pixels tall across the whole path, so
        ' only the top of the inset outline gets the fading gradient.
        e.Graphics.SetClip(New Rectangle(rect.X, rect.Y, path.GetBounds.Width, CornerRadius), Drawing2D.CombineMode.Intersect)
        e.Graphics.DrawPath(New Pen(nxBrush), settingsPath)
        e.Graphics.Clip = nxClip
        For Each locationObject As Object In repeats
            Dim repeatLocation As Point = CType(locationObject, Point)
            ' A 4-pixel bar centred on each repeat's left edge repaints the outline stroke where
            ' two blocks meet, leaving out the rounded corners.
            e.Graphics.FillRectangle(If(p.Selection.IsSelected, be.SelectedBrush, be.UnselectedBrush), New RectangleF(repeatLocation.X - 2, repeatLocation.Y + CornerRadius, 4, rect.Height - CornerRadius - CornerRadius))
        Next

        '' Paint meta-information and invoke page paint methods
        Dim nxClip2 As Region = e.Graphics.Clip
        ' Content painters draw across every repeat and can overrun, so clipping to the outline
        ' keeps them inside the rounded shape.
        e.Graphics.Clip = New Region(path)
        ' Only the first span is passed; each painter offsets by Length * MeasureSize to reach the
        ' repeats.
        Dim partBounds As New RectangleF(p.Start * MeasureSize, y + 1, p.Length * MeasureSize, rect.Height)
        Select Case p.Type
            Case TrackPartType.MIDI, TrackPartType.MIDIDrum
                MIDIPartPainter(e.Graphics, CType(p, DOM.MIDIPart), partBounds)
            Case TrackPartType.Audio
                AudioPartPainter(e.Graphics, CType(p, DOM.AudioPart), partBounds)
            Case TrackPartType.Video
                VideoPartPainter(e.Graphics, CType(p, DOM.VideoPart), partBounds)
        End Select
        e.Graphics.Clip = nxClip2
        If p.Name <> String.Empty Then
            Dim format As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit)
            ' The name box is inset from the part edges by 6 pixels on the left, 3.5 on top and 5
            ' on the right and bottom, and is kept at least 1 by 1.
            Dim textRect As Rectangle = Rectangle.FromLTRB(partBounds.X + 5 + 1, partBounds.Y + 2.5 + 1, partBounds.Right - 5, partBounds.Bottom - 5)
            textRect.Width = Math.Max(1, textRect.Width)
            textRect.Height = Math.Max(1, textRect.Height)
            Dim boldFont As New Font(Me.Font, FontStyle.Bold)
            Dim te As Integer, lines As Integer
            e.Graphics.MeasureString(p.Name, boldFont, textRect.Size, format, te, lines)
            ' The name is drawn only if more than one character fits, so very short parts stay
            ' unlabeled.
            If te > 1 Then
                format.Trimming = StringTrimming.EllipsisPath
                If p.Selection.IsSelected Then
                    e.Graphics.DrawString(p.Name, boldFont, be.SelectedContent, textRect, format)
                Else
                    e.Graphics.DrawString(p.Name, boldFont, be.UnselectedContent, textRect, format)
                End If
            End If
        End If

        '' Calculate selection region
        p.Selection.Rect = New Rectangle(path.GetBounds.X, path.GetBounds.Y, path.GetBounds.Width, path.GetBounds.Height)

        ' Split preview applies only to MIDI parts longer than one grid increment, because a
        ' shorter part has no interior grid point to split at.
        If SpecialMode = SpecialModeEnum.SplitParts AndAlso (p.Type = TrackPartType.MIDI OrElse p.Type = TrackPartType.MIDIDrum) AndAlso p.Length > Convert.ToDouble(GetIncrement()) Then
            Dim partRect As Rectangle = p.Selection.Rect
            Dim partRegion As New Rectangle(partRect.Location, New Size(p.Length * MeasureSize, TrackHeight))
            ' Removing the part's area from the caller's region marks it as a split target.
            specialRegion.Exclude(partRegion)

            ' Subtracting AutoScrollPosition, which WinForms keeps negative, turns the client
            ' point into scrolled content coordinates.
            Dim mousePoint As Point = Me.PointToClient(MousePosition) - CType(AutoScrollPosition, Size)
            If Not partRegion.Contains(mousePoint) Then Exit Sub
            Dim mouseX As Integer = mousePoint.X
            ' Snaps the mouse to the nearest grid step and keeps it strictly inside the part; with
            ' MeasureSize 40, increment 0.25 and Start 2, x 82 rounds to step 8 = measure 2, the
            ' part start, so it moves to step 9 = measure 2.25.
            Dim split As Double = Math.Round(mouseX / MeasureSize / Convert.ToDouble(GetIncrement()))
            If split * Convert.ToDouble(GetIncrement()) <= p.Start Then
                split += 1
            ElseIf split * Convert.ToDouble(GetIncrement()) >= p.Start + p.Length Then
                split -= 1
            End If
            split *= Convert.ToDouble(GetIncrement())

            Dim pe As New Pen(Color.White, 3)
            pe.DashStyle = Drawing2D.DashStyle.Dash
            e.Graphics.DrawLine(pe, CInt(split * MeasureSize), p.Selection.Rect.Y, CInt(split * MeasureSize), p.Selection.Rect.Bottom)
        ElseIf SpecialMode = SpecialModeEnum.MergeParts Then
            ' In merge mode, the parts marked as targets are all parts while no first part has
            ' been chosen, and after that only parts of the same type as the first.
            If _mergePart1 Is Nothing OrElse p.Type = _mergePart1.Type Then
                Dim partRect As Rectangle = p.Selection.Rect
                Dim partRegion As New Rectangle(partRect.Location, New Size(p.Length * MeasureSize, TrackHeight))
                specialRegion.Exclude(partRegion)
            End If
        End If
    End Sub

#End Region

#Region " Page Paint Methods "

#Region " MIDI Part Painter "

    Protected Sub MIDIPartPainter(ByVal gr As Graphics, ByVal p As DOM.MIDIPart, ByVal r As RectangleF)
        Dim be As BrushDictionaryEntry = BrushDictionary(p.Type)
        '' Paint the notes in the part
        SyncLock p.Notes
            For Each note As DOM.Note In p.Notes
                For i As Integer = 0 To Math.Ceiling(p.Repeats / p.Length)
                    ' Each note is a 1-pixel line whose height is scaled from pitch: pitch 0 sits
                    ' at the bottom and pitch 64 at mid-height. The loop runs once more than the
                    ' number of full repeats, and the outline clip trims the excess.
                    gr.FillRectangle(If(p.Selection.IsSelected, be.SelectedContent, be.UnselectedContent), New Rectangle((p.Length * i + note.Start) * MeasureSize + r.X, (1 - note.Pitch / 128) * r.Height + r.Y, note.Length * MeasureSize, 1))
                Next
            Next
        End SyncLock
    End Sub

#End Region

#Region " Audio Part Painter "

    Protected Sub AudioPartPainter(ByVal gr As Graphics, ByVal p As DOM.AudioPart, ByVal r As RectangleF)
        ' Samples per measure is rate × 60 / tempo × 4 beats, rounded to a multiple of 16; 44100
        ' Hz at 120 BPM gives 88200 / 16 = 5512.5, rounded to 5512, times 16 = 88192.
        Dim samplesPerMeasure As Integer = Math.Round(((p.Format.nSamplesPerSec * 60 / Project.Tempo) * 4 / 16)) * 16
        ' The bitmap is re-rendered unless suppressed, when a render is in progress, a refresh is
        ' flagged, no bitmap exists or its width no longer matches the computed width.
        If Not p.Selection.SupressRefresh AndAlso (p.IsRenderingBitmap OrElse p.Selection.NeedsRefresh OrElse (p.Selection.Bitmap Is Nothing OrElse p.Selection.Bitmap.Width <> GetAudioPartBitmapWidth(samplesPerMeasure, p))) Then
            If samplesPerMeasure <> 0 Then

                '' Render the audio part bitmap
                p.ReRenderGraphic(GetAudioPartBitmapWidth(samplesPerMeasure, p), CInt(r.Height), AddressOf Refresh)

                '' Paint rendering message
                Dim content As SizeF = gr.MeasureString("Rendering...", Me.Font, r.Size, New StringFormat(StringFormatFlags.NoWrap))
                gr.DrawString("Rendering...", Me.Font, BrushDictionary(p.Type).SelectedContent, New Rectangle(CType(r.X + 10.0F, Integer), CType(CInt(((r.Height / 2) - (content.Height / 2)) + r.Y), Integer), CType(r.Width, Integer), CInt(content.Height)), New StringFormat(StringFormatFlags.NoWrap))
            End If
        Else
            If p.Selection.Bitmap IsNot Nothing Then
                ' Drawing happens under a lock on the bitmap object, so code that locks the same
                ' bitmap waits until drawing is done.
                SyncLock p.Selection.Bitmap

                    '' Paint the audio part bitmap
                    For i As Integer = 0 To Math.Ceiling(p.Repeats / p.Length) + 1
                        ' Nearest-neighbor keeps the waveform pixels unsmoothed; the mode is reset
                        ' to bicubic after each copy.
                        gr.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                        If p.Selection.IsSelected Then
                            gr.DrawImage(p.Selection.Bitmap, CInt(r.X + i * p.Length * MeasureSize), CInt(r.Y), New Rectangle(0, 0, Math.Min(p.Selection.Bitmap.Width, r.Width), r.Height), GraphicsUnit.Pixel)
                        Else
                            ' Unselected parts are drawn from a temporary copy with half alpha,
                            ' which is disposed after each draw.
                            Using faded As Bitmap = GraphicsUtils.MultiplyAlpha(p.Selection.Bitmap, 0.5F)
                                gr.DrawImage(faded, CInt(r.X + i * p.Length * MeasureSize), CInt(r.Y), New Rectangle(0, 0, Math.Min(p.Selection.Bitmap.Width, r.Width), r.Height), GraphicsUnit.Pixel)
                            End Using
                        End If
                        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    Next

                End SyncLock
            End If
        End If
    End Sub

#End Region

#End Region

#Region " PaintDragPart Method "

    Protected Sub PaintDragPart(ByVal e As PaintEventArgs, ByVal y As Integer, ByVal isValid As Boolean, ByVal separatorColor As Color)
        If isValid Then
            ' The bitmap is Length + Repeats measures wide plus one pixel, and premultiplied ARGB
            ' keeps the rounded edges' transparency.
            Using b As New Bitmap(CInt((DragPart.Length + DragPart.Repeats) * MeasureSize) + 1, TrackHeight, Imaging.PixelFormat.Format32bppPArgb)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Transform = e.Graphics.Transform
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    ' Shifting by the part's start and y puts the part at the bitmap's top-left
                    ' corner.
                    g.TranslateTransform(-DragPart.Start * MeasureSize, -y)
                    ' A throwaway Region absorbs the split and merge exclusions so the real
                    ' special region is untouched.
                    PaintPart(New PaintEventArgs(g, e.ClipRectangle), DragPart, y, New Region)
                End Using
                Dim attributes As New Imaging.ImageAttributes
                ' The matrix leaves RGB unchanged and scales alpha by 0.5, so the preview is half
                ' transparent.
                attributes.SetColorMatrix(New Imaging.ColorMatrix(New Single()() {New Single() {1.0F, 0, 0, 0, 0}, New Single() {0, 1.0F, 0, 0, 0}, New Single() {0, 0, 1.0F, 0, 0}, New Single() {0, 0, 0, 0.5F, 0}, New Single() {0, 0, 0, 0, 1.0F}}))
                e.Graphics.DrawImage(b, New Rectangle(DragPart.Start * MeasureSize, y, b.Width, b.Height), 0, 0, b.Width, b.Height, GraphicsUnit.Pixel, attributes)
            End Using
        Else
            ' Invalid drops show only a dashed outline in the separator color, inset 2 pixels,
            ' covering Length and not the repeats.
            Dim dragRect As New Rectangle(DragPart.Start * MeasureSize + 2, y + 2, DragPart.Length * MeasureSize - 4, 41)
            Dim dragPath As Drawing2D.GraphicsPath = GraphicsUtils.GetRoundedRect(dragRect, 10.0!)
            e.Graphics.DrawPath(New Pen(separatorColor, 5) With {.DashStyle = Drawing2D.DashStyle.Dash}, dragPath)
        End If
    End Sub

#End Region

#Region " Video Part Painter "

    Protected Sub VideoPartPainter(ByVal gr As Graphics, ByVal p As DOM.VideoPart, ByVal r As RectangleF)

        '' Render the video part frames
        For x As Integer = 0 To Math.Ceiling(p.Repeats / p.Length) + 1
            ' Frame 0 is stretched into every measure slot, one measure wide and TrackHeight tall,
            ' for the part and each repeat pass.
            For y As Integer = 0 To Math.Floor(p.Length / 1)
                gr.DrawImage(p.GetFrame(0), New Rectangle(CInt(r.X + (x * p.Length + y) * MeasureSize), CInt(r.Y), MeasureSize, TrackHeight))
            Next
        Next

    End Sub

#End Region

#Region " Helper Methods "

    Private Function GetAudioPartBitmapWidth(ByVal samplespermeasure As Integer, ByVal p As DOM.AudioPart) As Integer
        ' Width is MeasureSize × measures of audio in channel 0, stretched by recorded tempo /
        ' current tempo unless the part is one-shot or the tempos match; for example, 176384
        ' samples at 88192 per measure is 2 measures, 80 pixels at MeasureSize 40, or 160 pixels
        ' if recorded at 120 and played at 60.
        Return Math.Max(1, CInt(MeasureSize * (p.ReadOnlyChannel(0).Count / samplespermeasure) * If(p.OneShot OrElse p.CurrentTempo = p.RecordedTempo, 1, p.RecordedTempo / p.CurrentTempo)))
    End Function

#End Region

End Class
