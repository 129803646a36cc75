' Handles the merge-parts click sequence and the full repaint of the track editor. In merge mode,
' the first click on a part stores it in _mergePart1. A click on a different part of the same type
' builds a combined part, places it on the clipboard under the "Z-MaestroPart" format, and leaves
' merge mode. Mouse-up discards all drag state. Painting works in scroll-translated content
' coordinates and draws, in order, the grid, the optional project timeline row, each track's parts
' and timelines, the drag preview, the time indicator, the selection, the special-mode overlay and
' the merge arrows, then reports the selected part.
Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle
Imports System.Drawing.Drawing2D
Imports GalneRia.GraphiteStyle.GraphiteStyle

Partial Public Class TrackView
    Inherits EditorBase

    'Mouse action information

    Protected Sub MergePartMouseDown(ByVal e As MouseEventArgs)
        ' Hit-tests every part of every track against the click; the first part whose selection
        ' rectangle contains the point is handled and the method returns at once, while a click
        ' that hits no part does nothing.
        For Each trk In Project.Tracks
            For Each p In trk.Parts
                If p.Selection.Rect.Contains(e.Location) Then
                    ' The first hit becomes the first merge part. Clicking that same part again,
                    ' or a part of a different type, changes nothing but still repaints.
                    If _mergePart1 Is Nothing Then
                        _mergePart1 = p
                    ElseIf p IsNot _mergePart1 Then
                        If _mergePart1.Type = p.Type Then
                            If p.Type = TrackPartType.Audio Then
                                ' A channel-count mismatch returns before the merge state is
                                ' reset, so the user stays in merge mode and can pick another
                                ' second part.
                                If DirectCast(p, AudioPart).Format.nChannels <> DirectCast(_mergePart1, AudioPart).Format.nChannels Then
                                    MessageBox.Show("Merging audio parts requires that both parts have the same number of channels.", "Channel Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Return
                                Else
                                    Dim combinePart As New AudioPart()
                                    ' The combined length is the sum of both lengths, because the
                                    ' second part's content is placed directly after the first's.
                                    combinePart.Length = _mergePart1.Length + p.Length
                                    ' The format is cloned from the second part, and its sample
                                    ' rate is then set explicitly in both branches below.
                                    combinePart.Format = CType(DirectCast(p, AudioPart).Format.Clone, ZMaestro.Codecs.WaveFormat)
                                    If DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec = DirectCast(p, AudioPart).Format.nSamplesPerSec Then
                                        For i = 0 To DirectCast(_mergePart1, AudioPart).Format.nChannels - 1
                                            ' Equal rates mean a plain concatenation per channel:
                                            ' with 1000 and 500 samples the buffer spans indices
                                            ' 0..1499, and the second part's samples start at
                                            ' index 1000.
                                            Dim combineData(0 To DirectCast(_mergePart1, AudioPart).EditableChannel(0).Length + DirectCast(p, AudioPart).EditableChannel(0).Length - 1) As Short
                                            combinePart.Format.nSamplesPerSec = DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec
                                            Array.Copy(DirectCast(_mergePart1, AudioPart).EditableChannel(i), 0, combineData, 0, DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length)
                                            Array.Copy(DirectCast(p, AudioPart).EditableChannel(i), 0, combineData, DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length, DirectCast(p, AudioPart).EditableChannel(i).Length)
                                            combinePart.EditableChannel(i) = combineData
                                        Next
                                    Else
                                        ' With different rates the result takes the higher rate,
                                        ' and the lower-rate part is stretched to it by
                                        ' nearest-sample lookup.
                                        combinePart.Format.nSamplesPerSec = Math.Max(DirectCast(p, AudioPart).Format.nSamplesPerSec, DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec)

                                        For i = 0 To DirectCast(_mergePart1, AudioPart).Format.nChannels - 1
                                            ' The buffer length is the total duration in seconds
                                            ' times the new rate, rounded. For example, 44100
                                            ' samples at 44100 Hz plus 22050 samples at 22050 Hz
                                            ' gives (1 + 1) × 44100 = 88200 samples.
                                            Dim combineData(0 To CInt(Math.Round((DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length / DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec + DirectCast(p, AudioPart).EditableChannel(i).Length / DirectCast(p, AudioPart).Format.nSamplesPerSec) * combinePart.Format.nSamplesPerSec)) - 1) As Short

                                            ' If the first part already has the target rate, it is
                                            ' copied verbatim and only the second part is
                                            ' resampled into the tail.
                                            If DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec = combinePart.Format.nSamplesPerSec Then
                                                Array.Copy(DirectCast(_mergePart1, AudioPart).EditableChannel(i), 0, combineData, 0, DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length)
                                                For j = 0 To combineData.Length - DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length - 1
                                                    ' Output index j maps to source index j / newRate ×
                                                    ' sourceRate, rounded by CInt. At 44100 over 22050
                                                    ' Hz, j = 3 gives 1.5, which rounds to 2. Min clamps
                                                    ' to the last sample, so rounding at the end cannot
                                                    ' index past the source.
                                                    combineData(j + DirectCast(_mergePart1, AudioPart).EditableChannel(i).Length) = DirectCast(p, AudioPart).EditableChannel(i)(Math.Min(CInt(j / combinePart.Format.nSamplesPerSec * DirectCast(p, AudioPart).Format.nSamplesPerSec), DirectCast(p, AudioPart).EditableChannel(i).Length - 1))
                                                Next
                                            Else
                                                ' Otherwise the second part holds the target rate;
                                                ' it is copied to the end of the buffer and the
                                                ' first part is resampled into the leading gap.
                                                Array.Copy(DirectCast(p, AudioPart).EditableChannel(i), 0, combineData, combineData.Length - DirectCast(p, AudioPart).EditableChannel(i).Length, DirectCast(p, AudioPart).EditableChannel(i).Length)
                                                For j = 0 To combineData.Length - DirectCast(p, AudioPart).EditableChannel(i).Length - 1
                                                    ' The same nearest-sample mapping is used here,
                                                    ' scaled by the first part's rate and clamped to its
                                                    ' last sample.
                                                    combineData(j) = DirectCast(_mergePart1, AudioPart).ReadOnlyChannel(i)(Math.Min(CInt(j / combinePart.Format.nSamplesPerSec * DirectCast(_mergePart1, AudioPart).Format.nSamplesPerSec), DirectCast(_mergePart1, AudioPart).ReadOnlyChannel(i).Length - 1))
                                                Next
                                            End If

                                            combinePart.EditableChannel(i) = combineData
                                        Next
                                    End If

                                    ' The merged part is not inserted into the project here; it
                                    ' only reaches the clipboard for the user to paste.
                                    Clipboard.Clear()
                                    Clipboard.SetData("Z-MaestroPart", combinePart)
                                End If
                            ElseIf p.Type = TrackPartType.MIDI OrElse p.Type = TrackPartType.MIDIDrum Then
                                ' The combined type follows the second part, which already matches
                                ' the first, so drum parts stay drum parts; the name joins both
                                ' names with " & ".
                                Dim combinePart As MIDIPart
                                If p.Type = TrackPartType.MIDI Then
                                    combinePart = New MIDIPart(_mergePart1.Name & " & " & p.Name, 0, _mergePart1.Length + p.Length, 0)
                                Else
                                    combinePart = New MIDIDrumPart(_mergePart1.Name & " & " & p.Name, 0, _mergePart1.Length + p.Length, 0)
                                End If
                                ' Notes of the first part are cloned with their timing unchanged.
                                For Each n In DirectCast(_mergePart1, MIDIPart).Notes
                                    combinePart.Notes.Add(n.Clone)
                                Next
                                ' Notes of the second part are shifted by the first part's length.
                                ' A note at 2 in a part following a first part of length 4 lands
                                ' at 6.
                                For Each n In DirectCast(p, MIDIPart).Notes
                                    combinePart.Notes.Add(New Note(n.Start + _mergePart1.Length, n.Length, n.Pitch, n.Velocity))
                                Next
                                Clipboard.Clear()
                                Clipboard.SetData("Z-MaestroPart", combinePart)
                            End If

                            MessageBox.Show("The two parts were merged and the new part has been copied to the clipboard. You can now paste it into your project.", "Merge Parts", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            ' Clears merge state, leaves merge mode and unchecks the toolbar
                            ' button so the button matches the mode.
                            _mergePart1 = Nothing
                            _mergePart2 = Nothing
                            SpecialMode = SpecialModeEnum.None
                            MainForm.MergePartsToolStripButton.Checked = False
                        End If

                        Refresh()
                    End If
                    Return
                End If
            Next
        Next
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Replacing every drag-info record with a fresh default ends whatever drag was in
        ' progress; the repaint then removes its visuals.
        drgSelect = New DragSelectInfo()
        drgParts = New DragPartInfo()
        drgRepLen = New DragRepLenInfo()
        drgTimelineEvents = New DragTimelineInfo()
        drgSelectTimeline = New DragSelectTimelineInfo()

        Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' Leaving the control repaints only while a special mode is active.
        If SpecialMode <> SpecialModeEnum.None Then
            Refresh()
        End If
    End Sub

    Protected Overrides Sub OnFullPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' MeasureSize is reloaded on every paint, so a changed setting takes effect on the next
        ' repaint. Part positions are multiplied by it to get pixels.
        MeasureSize = My.Settings.MeasureSize

        ' Mono repaints on every Font assignment, so only a different font is assigned.
        If Not Me.Font.Equals(SystemFonts.DefaultFont) Then Me.Font = SystemFonts.DefaultFont

        MyBase.OnFullPaint(e)

        ' The background is cleared before the scroll translation is applied, so the whole visible
        ' surface is covered.
        e.Graphics.Clear(GraphiteStyle.GetColor(-0.1))

        e.Graphics.SmoothingMode = SmoothingMode.None

        With e.Graphics
            .TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
        End With
        ' The clip rectangle is shifted into content coordinates to match the translated Graphics.
        ' When scrolled 200 px right, AutoScrollPosition.X is -200, so a clip X of 0 becomes 200,
        ' and every later visibility test compares content positions.
        e = New PaintEventArgs(e.Graphics, New Rectangle(e.ClipRectangle.X - AutoScrollPosition.X, e.ClipRectangle.Y - AutoScrollPosition.Y, e.ClipRectangle.Width, e.ClipRectangle.Height))
        If Project Is Nothing Then Exit Sub

        Dim linecolor As Color = System.Drawing.Color.FromArgb(128, GraphiteStyle.GetColor(0.3))
        Using linePen As New Pen(linecolor, 1)
            ' Vertical measure lines run every MeasureSize pixels up to the wider of the control
            ' and its scroll extent, but only lines inside the clip are drawn.
            For i As Integer = MeasureSize To Math.Max(Width, AutoScrollMinSize.Width) Step MeasureSize
                If i >= e.ClipRectangle.X AndAlso i <= e.ClipRectangle.Right Then
                    e.Graphics.DrawLine(linePen, i, 0, i, Math.Max(Height, AutoScrollMinSize.Height))
                End If
            Next
        End Using

        e.Graphics.SmoothingMode = SmoothingMode.HighQuality

        ' The dim region exists only in a special mode. Recording tracks are cut out of it below,
        ' it is passed to PaintPart, and it is filled dark near the end.
        Dim selectionRegion As Region = Nothing
        If SpecialMode <> SpecialModeEnum.None Then
            selectionRegion = New Region(e.ClipRectangle)
        End If

        ' offset tracks the bottom y of the current row, starting at TrackHeight for the first
        ' row; each row gets a 4 px separator bar ending at offset.
        Dim offset As Integer = TrackHeight
        If Project.Selection.TimelineOpen Then
            e.Graphics.SmoothingMode = SmoothingMode.None
            e.Graphics.FillRectangle(New SolidBrush(linecolor), New Rectangle(0, offset - 4, Math.Max(Width, AutoScrollMinSize.Width), 4))
            e.Graphics.SmoothingMode = SmoothingMode.HighQuality

            Dim volumeTimeline As Timeline = Nothing
            Dim volumeTimelineEnabled As Boolean

            ' An empty project timeline is seeded with one edge event at position 0 (100 for
            ' volume, 50 for pan) before drawing, which adds the event to the project's timeline
            ' itself.
            Select Case Project.Selection.TimelineOpen
                Case TimelineType.Volume
                    volumeTimeline = Project.VolumeTimeline
                    volumeTimelineEnabled = Project.UseVolumeTimeline
                    If volumeTimeline.Count = 0 Then volumeTimeline.Add(New TimelineEvent(0, 100, FadeType.Edge))
                Case TimelineType.Pan
                    volumeTimeline = Project.PanTimeline
                    volumeTimelineEnabled = Project.UsePanTimeline
                    If volumeTimeline.Count = 0 Then volumeTimeline.Add(New TimelineEvent(0, 50, FadeType.Edge))
            End Select
            DrawTimeline(e.Graphics, 0, volumeTimeline, Project.Selection.TimelineOpen, volumeTimelineEnabled)
            offset += TrackHeight
        End If

        For Each trk In Project.Tracks
            ' A track row is painted only if it overlaps the clip vertically, but offset still
            ' advances for every track, so later rows keep their positions.
            If offset > e.ClipRectangle.Top AndAlso offset - TrackHeight < e.ClipRectangle.Bottom Then
                e.Graphics.SmoothingMode = SmoothingMode.None
                e.Graphics.FillRectangle(New SolidBrush(linecolor), New Rectangle(0, offset - 4, Math.Max(Width, AutoScrollMinSize.Width), 4))
                If trk.Selection.TimelineOpen Then
                    e.Graphics.FillRectangle(New SolidBrush(linecolor), New Rectangle(0, offset + TrackInnerHeight, Math.Max(Width, AutoScrollMinSize.Width), 4))
                End If

                e.Graphics.SmoothingMode = SmoothingMode.HighQuality

                If trk.Parts.Count > 0 Then
                    For Each p In trk.Parts
                        ' A part is painted when its pixel span overlaps the clip. The span ends
                        ' at Start + Length + Repeats measures: Start 2, Length 3, Repeats 1 at
                        ' MeasureSize 100 covers 200..600.
                        If p.Start * MeasureSize < e.ClipRectangle.Right AndAlso (p.Start + p.Length + p.Repeats) * MeasureSize > e.ClipRectangle.Left Then
                            PaintPart(e, p, offset - TrackHeight, selectionRegion)
                        End If
                    Next
                ElseIf SpecialMode <> SpecialModeEnum.Recording Then
                    ' Empty tracks show a hint, except while recording.
                    e.Graphics.DrawString("Right-click to add an empty part or click record.", Me.Font, New SolidBrush(TextColor), New RectangleF(20, offset - TrackHeight, 0, TrackHeight), New StringFormat() With {.LineAlignment = StringAlignment.Center})
                End If

                ' The row rectangle is moved back into client coordinates by AutoScrollPosition.Y
                ' to compare with the mouse. The preview is marked valid only for a matching track
                ' type and a free position.
                If SpecialMode = SpecialModeEnum.None AndAlso DragPart IsNot Nothing AndAlso New Rectangle(0, offset - TrackHeight + AutoScrollPosition.Y, Width, TrackHeight).Contains(PointToClient(MousePosition)) Then
                    PaintDragPart(e, offset - TrackHeight, trk.Type = DragPart.Type AndAlso PartPositionPoss(DragPart.Start, DragPart.Length, DragPart.Repeats, trk, Nothing), linecolor)
                ElseIf SpecialMode = SpecialModeEnum.Recording AndAlso trk.Selection.IsRecording Then
                    ' Recording tracks are excluded from the dim overlay so they stay bright, and
                    ' their recording part is forced into the selected state.
                    selectionRegion.Exclude(New Rectangle(0, offset - TrackHeight, Width, TrackHeight))

                    If trk.RecordingPart IsNot Nothing Then
                        trk.RecordingPart.Selection.IsSelected = True
                        If trk.RecordingPart.Start * MeasureSize < e.ClipRectangle.Right AndAlso (trk.RecordingPart.Start + trk.RecordingPart.Length + trk.RecordingPart.Repeats) * MeasureSize > e.ClipRectangle.Left Then
                            PaintPart(e, trk.RecordingPart, offset - TrackHeight, selectionRegion)
                        End If
                    End If
                End If
            End If

            If trk.Selection.TimelineOpen Then
                If offset < e.ClipRectangle.Bottom AndAlso offset + TrackHeight > e.ClipRectangle.Top Then
                    DrawTrackTimeline(e.Graphics, trk, offset)
                End If
                ' A track with an open timeline advances offset by 100 instead of TrackHeight,
                ' reserving space for the timeline drawn below the row.
                offset += 100
            Else
                offset += TrackHeight
            End If
        Next

        ' When dragging with the mouse below the last track, a dashed line marks the bottom and
        ' the preview is drawn as valid in the next empty row.
        If DragPart IsNot Nothing AndAlso PointToClient(MousePosition).Y - AutoScrollPosition.Y > offset - TrackHeight Then
            e.Graphics.SmoothingMode = SmoothingMode.None
            Dim highline As New Pen(linecolor, 4)
            highline.DashStyle = Drawing2D.DashStyle.Dash
            e.Graphics.DrawLine(highline, 0 - AutoScrollPosition.X, offset - 2, 0 - AutoScrollPosition.X + Width, offset - 2)

            e.Graphics.SmoothingMode = SmoothingMode.HighQuality
            PaintDragPart(e, offset - TrackHeight, True, linecolor)
        End If

        ' The time indicator is drawn with only horizontal scrolling applied, so it ignores
        ' vertical scroll; the full transform is restored afterwards.
        Dim oldTransform As Matrix = e.Graphics.Transform
        e.Graphics.ResetTransform()
        e.Graphics.TranslateTransform(AutoScrollPosition.X, 0)
        If Not UIEvents.IsPlaying Then
            DrawTimeIndicator(e.Graphics)
        End If
        e.Graphics.Transform = oldTransform

        DrawSelection(e.Graphics)

        If SpecialMode <> SpecialModeEnum.None Then
            ' The dim overlay is black at alpha 130 over the region left after exclusions.
            e.Graphics.FillRegion(New SolidBrush(Color.FromArgb(130, 0, 0, 0)), selectionRegion)
            If SpecialMode = SpecialModeEnum.MergeParts Then
                Dim commandstring As New StringFormat(StringFormatFlags.NoWrap) With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
                e.Graphics.DrawString(If(_mergePart1 Is Nothing, "Select the first part to merge with a second one.", "Select the second part to merge with the first."), Me.Font, Brushes.White, e.ClipRectangle, commandstring)

            ElseIf SpecialMode = SpecialModeEnum.Recording AndAlso Not UIEvents.IsPlaying Then
                Dim clipRegion = e.Graphics.Clip
                ' Excluding the dim region confines the 100 px red-to-transparent gradient at the
                ' current position to the recording tracks.
                e.Graphics.SetClip(selectionRegion, CombineMode.Exclude)

                Dim startPos As Double = CurrentPosition * MeasureSize
                e.Graphics.FillRectangle(New LinearGradientBrush(New Point(startPos, 0), New Point(startPos + 100, 0), Color.FromArgb(100, 255, 0, 0), Color.Transparent), CSng(startPos), 0, 99, Math.Max(AutoScrollMinSize.Height, Height))

                e.Graphics.Clip = clipRegion
            End If

        End If

        If SpecialMode = SpecialModeEnum.MergeParts AndAlso _mergePart1 IsNot Nothing Then
            Dim pen As New Pen(Color.White, 10)
            pen.EndCap = LineCap.ArrowAnchor
            ' The arrow starts at the right end of the first part, 30 px below its top. A 1 px
            ' segment with a 10 px ArrowAnchor pen renders only the arrowhead.
            Dim startPoint As Point = _mergePart1.Selection.Rect.Location + New Size(0, 30)
            Dim endpoint As Integer = CInt((_mergePart1.Start + _mergePart1.Length) * MeasureSize)
            e.Graphics.DrawLine(pen, endpoint - 1, startPoint.Y, endpoint, startPoint.Y)

            Dim ghostpen As New Pen(Color.White, 3)
            ghostpen.DashStyle = Drawing2D.DashStyle.Dot
            If _mergePart2 IsNot Nothing Then
                Dim ghostEndpoint As Integer = _mergePart2.Selection.Rect.Y + 30
                Dim ghostStart As Integer = CInt(_mergePart2.Start * MeasureSize)
                ' The dotted connector is a straight line when the second part starts right of the
                ' first's end. It is an S-curve across different rows, or a loop dipping 100 px
                ' down when both sit on the same row.
                If ghostStart > endpoint Then
                    e.Graphics.DrawLine(ghostpen, endpoint, startPoint.Y, ghostStart, ghostEndpoint)
                ElseIf startPoint.Y <> ghostEndpoint Then
                    e.Graphics.DrawBezier(ghostpen, endpoint, startPoint.Y, endpoint + 100, startPoint.Y, ghostStart - 100, ghostEndpoint, ghostStart, ghostEndpoint)
                Else
                    e.Graphics.DrawBezier(ghostpen, endpoint, startPoint.Y, endpoint + 100, startPoint.Y + 100, ghostStart - 100, ghostEndpoint + 100, ghostStart, ghostEndpoint)
                End If
                ' A second arrowhead is drawn at the start of the second part.
                e.Graphics.DrawLine(pen, ghostStart + 1, ghostEndpoint, ghostStart, ghostEndpoint)
            End If
        End If

        AutoResize()

        If SpecialMode = SpecialModeEnum.None Then
            Dim p = GetFirstSelectedPart()
            OnSelectionChanged(If(SpecialMode = SpecialModeEnum.None, p, Nothing))
        Else
            OnSelectionChanged(Nothing)
        End If

        ' The transform is reset so the scroll indicator is drawn in plain client coordinates.
        e.Graphics.ResetTransform()
        DrawScrollIndicator(e.Graphics)
    End Sub

End Class
