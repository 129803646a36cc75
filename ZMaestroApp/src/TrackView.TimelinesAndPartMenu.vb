' Paints a track's automation timeline (volume or pan envelope) and the drag-selection rectangle,
' and handles the part context-menu commands plus a background audio export. DrawTrackTimeline
' picks the track's open timeline and seeds it with one event if it is empty. It then hands the
' timeline to DrawTimeline, which draws each segment by its fade type, a hover fade widget, the
' control points and, while dragging, value labels. DrawTimeline also records where each point was
' drawn in its Selection.Rect. Most menu handlers save an undo snapshot through UndoRedo.SaveUndo
' before changing the project.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports ZMaestro.Codecs
Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle
Imports ZPixel

Partial Public Class TrackView
    Inherits ZMaestroApp.EditorBase

    'Paints lines.
    ''' <summary>
    ''' Draws the timeline.
    ''' </summary>
    ''' <param name="gr">The Graphics object to draw to.</param>
    ''' <param name="y">The y coordinate of the top of the timeline.</param>
    ''' <param name="t">The Timeline data.</param>
    ''' <param name="type">The type of Timeline being drawn.</param>
    ''' <param name="timelineEnabled">If false, does not draw the timeline events and draws the line and background dark.</param>
    Protected Sub DrawTimeline(ByVal gr As Graphics, ByVal y As Integer, ByVal t As Timeline, ByVal type As TimelineType, ByVal timelineEnabled As Boolean)
        ' Pan timelines get a vertical red-to-blue gradient, so the line's colour follows its
        ' height. Other enabled timelines use the text colour, and disabled ones use
        ' GraphiteStyle.GetColor(0).
        Dim b As Brush
        If timelineEnabled Then
            Select Case type
                Case TimelineType.Pan
                    Dim lg = New LinearGradientBrush(New Point(0, y - 1), New Point(0, y + 61), Color.Red, Color.Blue)
                    b = lg
                Case Else
                    b = New SolidBrush(GraphiteStyle.TextColor)
            End Select
        Else
            b = New SolidBrush(GraphiteStyle.GetColor(0))
        End If
        Dim g As Timeline
        ' The timeline is locked while its selection rectangle is reset to a zero-width,
        ' track-high strip at y. If the first event starts after position 0, an event at 0 copying
        ' its value is added so the curve reaches the left edge. t(0) needs at least one event,
        ' which DrawTrackTimeline guarantees.
        SyncLock t
            t.Selection.Rect = New Rectangle(0, y, 0, TrackHeight)
            If t(0).Position <> 0 Then
                Dim add = New TimelineEvent(0, t(0).Value)
                t.Add(add)
            End If
        End SyncLock
        ' g keeps the original Timeline reference because t is reassigned to the Clone result. The
        ' drag checks further down compare drag state against this original.
        g = t
        t = t.Clone()
        Dim mousePos As Point
        Dim pen As New Pen(b)
        ' Nearest-neighbour interpolation is used for the lines and fade icons; high-quality
        ' bicubic is restored before the control points are drawn.
        gr.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        ' The hint appears only while an enabled timeline still holds a single event at position
        ' 0, i.e. a flat default level.
        If timelineEnabled AndAlso t.Count = 1 AndAlso t(0).Position = 0 Then
            Using hintBrush As New SolidBrush(GraphiteStyle.TextColor)
                gr.DrawString("Right-click to create and delete control points.", Me.Font, hintBrush, New RectangleF(50, y, 0, 50), New StringFormat() With {.LineAlignment = StringAlignment.Center})
            End Using
        End If
        mousePos = Me.PointToClient(MousePosition)
        Dim i As Integer
        ' Values map to height as (100 - Value) / 100 * 46 + y, so 100 plots at y, 50 at y + 23
        ' and 0 at y + 46. Position is scaled by MeasureSize for x.
        For i = 0 To t.Count - 1
            With t(i)
                Dim nextEvent As TimelineEvent
                ' The last event draws a flat line to the wider of the control width and
                ' AutoScrollMinSize.Width, so its level runs across the whole scrollable area.
                If i = t.Count - 1 Then
                    'Only thing left to do is draw a line across the rest of the screen
                    gr.DrawLine(pen, New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(Math.Max(Me.Width, Me.AutoScrollMinSize.Width), (100 - t(t.Count - 1).Value) / 100 * 46 + y))
                    Exit For
                End If
                nextEvent = t(i + 1)
                ' Bezier control points shape each fade. Example: Cosine from position 1 value 0
                ' to position 3 value 100 with MeasureSize 40 runs from (40, y+46) to (120, y),
                ' with controls (80, y+46) and (80, y), giving an S curve. Edge holds the start
                ' value up to the next position, then steps vertically.
                Select Case .Fade
                    Case FadeType.Linear
                        gr.DrawLine(pen, New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - nextEvent.Value) / 100 * 46 + y))
                    Case FadeType.Cosine
                        gr.DrawBezier(pen, New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * (.Position + (nextEvent.Position - .Position) / 2), (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * (.Position + (nextEvent.Position - .Position) / 2), (100 - nextEvent.Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - nextEvent.Value) / 100 * 46 + y))
                    ' Exponential keeps the start value up to the midpoint, then bends in from a
                    ' control at the end x, halfway between the two values.
                    Case FadeType.Exponential
                        gr.DrawBezier(pen, New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * (.Position + (nextEvent.Position - .Position) / 2), (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - (nextEvent.Value - (nextEvent.Value - .Value) / 2)) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - nextEvent.Value) / 100 * 46 + y))
                    ' Logarithmic rises first: its first control sits at the start x at the
                    ' halfway value, its second at the midpoint x at the end value.
                    Case FadeType.Logarithmic
                        gr.DrawBezier(pen, New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * .Position, (100 - (.Value - (.Value - nextEvent.Value) / 2)) / 100 * 46 + y), New Point(MeasureSize * (.Position + (nextEvent.Position - .Position) / 2), (100 - nextEvent.Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - nextEvent.Value) / 100 * 46 + y))
                    Case FadeType.Edge
                        gr.DrawLines(pen, New Point() {New Point(MeasureSize * .Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - .Value) / 100 * 46 + y), New Point(MeasureSize * nextEvent.Position, (100 - nextEvent.Value) / 100 * 46 + y)})
                End Select

                If timelineEnabled Then
                    ' The hover widget is suppressed while any part, event or timeline drag is in
                    ' progress.
                    If Not (drgSelect.isDragSelecting OrElse drgTimelineEvents.isDragging OrElse drgSelectTimeline.isDragging) Then
                        ' Hover test area is the column between this event and the next, at full
                        ' track height.
                        If New Rectangle(CInt(.Position * MeasureSize), y, CInt((nextEvent.Position - .Position) * MeasureSize), TrackHeight).Contains(mousePos) Then
                            Dim clickRect As New Rectangle(0, 0, 24, 16)
                            ' The widget is drawn only when the segment is wider than its 24-pixel
                            ' box.
                            If (nextEvent.Position - .Position) * MeasureSize > clickRect.Width Then
                                ' The box is centred on the segment midpoint. Example: positions 2
                                ' to 4 with MeasureSize 40 give x = 80 + 40 - 12 = 108, and the y
                                ' offset is 25 - 4 - 3 = 18.
                                clickRect.Offset(CInt(.Position * MeasureSize + (nextEvent.Position - .Position) / 2 * MeasureSize - clickRect.Width / 2), CInt(y + 25 - (clickRect.Height >> 2) - 3))

                                Dim rect As GraphicsPath = GraphicsUtils.GetRoundedRect(clickRect, 2)
                                gr.FillPath(New SolidBrush(Color.FromArgb(100, GraphiteStyle.TextColor)), rect)
                                gr.DrawPath(New Pen(GraphiteStyle.TextColor), rect)

                                ' A divider at x + 16 separates the 12-pixel fade icon on the left
                                ' from the small downward triangle drawn to its right.
                                gr.DrawLine(New Pen(GraphiteStyle.TextColor), clickRect.X + 16, clickRect.Y, clickRect.X + 16, clickRect.Y + 16)
                                gr.FillPolygon(New SolidBrush(GraphiteStyle.TextColor), New Point() {New Point(clickRect.X + 18, clickRect.Y + 6), New Point(clickRect.X + 22, clickRect.Y + 6), New Point(clickRect.X + 20, clickRect.Y + 9)})

                                Dim fadeImage As Bitmap = Nothing

                                Select Case .Fade
                                    Case FadeType.Linear
                                        fadeImage = My.Resources.LinearFade
                                    Case FadeType.Cosine
                                        fadeImage = My.Resources.CosineFade
                                    Case FadeType.Exponential
                                        fadeImage = My.Resources.ExpFade
                                    Case FadeType.Logarithmic
                                        fadeImage = My.Resources.LogFade
                                    Case FadeType.Edge
                                        fadeImage = My.Resources.EdgeFade
                                End Select

                                ' For rising segments the icon is flipped. Each read of a resource
                                ' gives a new bitmap, so it is flipped in place and disposed here.
                                If nextEvent.Value > .Value Then
                                    fadeImage.RotateFlip(RotateFlipType.Rotate180FlipX)
                                End If

                                GraphiteStyle.DrawImage(gr, fadeImage, New Rectangle(clickRect.X + 2, clickRect.Y + 2, 12, 12), True, True)
                                If fadeImage IsNot Nothing Then fadeImage.Dispose()
                            End If

                        End If
                    End If
                End If

            End With
        Next
        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        ' Each point is a 6x6 rectangle centred on its position, painted over a shadow shifted by
        ' TextShadowOffset. Selected points get a ring inflated by 3 on each side.
        For Each tev As TimelineEvent In t
            Dim pt As New Rectangle(CInt(MeasureSize * tev.Position - 3), CInt((100 - tev.Value) / 100 * 46 + y - 3), 6, 6)
            gr.FillEllipse(New SolidBrush(GraphiteStyle.TextShadow), New Rectangle(pt.Location + GraphiteStyle.TextShadowOffset, pt.Size))

            gr.FillEllipse(New SolidBrush(If(timelineEnabled, GraphiteStyle.TextColor, GraphiteStyle.TextShadow)), pt)
            If tev.Selection.IsSelected Then
                pt.Inflate(3, 3)
                gr.DrawEllipse(New Pen(GraphiteStyle.TextShadow, 2), New Rectangle(pt.Location + GraphiteStyle.TextShadowOffset, pt.Size))

                gr.DrawEllipse(New Pen(If(timelineEnabled, GraphiteStyle.TextColor, GraphiteStyle.TextShadow), 2), pt)
            End If
            ' The stored rectangle is the inflated 12x12 one for selected points and 6x6
            ' otherwise.
            tev.Selection.Rect = pt
        Next
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Far
        ' Labels are drawn only when the dragged timeline is this one, by reference. They iterate
        ' the shared timeline under its lock rather than the snapshot.
        If drgTimelineEvents.isDragging AndAlso drgTimelineEvents.selectedTimeline Is g Then
            SyncLock drgTimelineEvents.selectedTimeline
                For Each tev As TimelineEvent In drgTimelineEvents.selectedTimeline
                    If tev.Selection.IsSelected Then
                        Dim text As String
                        ' Volume shows the rounded percentage. Pan maps 0..100 onto -100..100: 25
                        ' gives (25-50)/50*100 = -50, shown as "50% L"; 50 shows "0% C" and 100
                        ' shows "100% R". Other types show the bare rounded value.
                        If type = TimelineType.Volume Then
                            text = Math.Round(tev.Value).ToString & "%"
                        ElseIf type = TimelineType.Pan Then
                            Dim val As Integer = CInt(Math.Round(((tev.Value - 50) / 50) * 100))
                            text = Math.Abs(val).ToString & "%"
                            If val = 0 Then text &= " C" Else If val < 0 Then text &= " L" Else text &= " R"
                        Else
                            text = Math.Round(tev.Value).ToString
                        End If
                        ' The label box is widened by 100 on each side, given height 100 and moved
                        ' so its bottom meets the point's top. With centre/far alignment the text
                        ' sits centred just above the point.
                        Dim rect As Rectangle = tev.Selection.Rect
                        rect.Inflate(100, 0)
                        rect.Height = 100
                        rect.Y -= 100
                        GraphiteStyle.DrawText(gr, text, Me.Font, rect, sf, True, True)
                    End If
                Next
            End SyncLock
        End If

        ' Draws the rubber band for selecting events, only on the timeline being drag-selected.
        If drgSelectTimeline.isDragging AndAlso drgSelectTimeline.selectedTimeline Is g Then
            gr.FillRectangle(New SolidBrush(Color.FromArgb(128, GraphiteStyle.TextColor)), drgSelectTimeline.dragRectangle)
            gr.DrawRectangle(New Pen(GraphiteStyle.TextColor), drgSelectTimeline.dragRectangle)

        End If
        pen.Dispose()
        b.Dispose()


    End Sub
    ''' <summary>
    ''' Draws the current automation timeline for a track.
    ''' </summary>
    ''' <param name="gr">The Graphics to draw to.</param>
    ''' <param name="t">The Track whose timeline is being drawn</param>
    ''' <param name="y">The y coordinate of the top of the timeline.</param>
    Protected Sub DrawTrackTimeline(ByVal gr As Graphics, ByVal t As Track, ByVal y As Integer)
        Dim b As Timeline
        Dim e As Boolean
        ' Any TimelineOpen value other than Volume shows the pan timeline. An empty timeline is
        ' seeded at position 0 with the track's fixed Volume or Pan, and the Use*Timeline flag
        ' decides enabled or dark rendering.
        Select Case t.Selection.TimelineOpen
            Case TimelineType.Volume
                b = t.VolumeTimeline
                If b.Count = 0 Then
                    Dim ev As New TimelineEvent(0, t.Volume)
                    b.Add(ev)
                End If
                e = t.UseVolumeTimeline
            Case Else
                b = t.PanTimeline
                If b.Count = 0 Then
                    Dim ev As New TimelineEvent(0, t.Pan)
                    b.Add(ev)
                End If
                e = t.UsePanTimeline
        End Select
        DrawTimeline(gr, y, b, t.Selection.TimelineOpen, e)
    End Sub
    'Paints a selection rectangle if dragging.
    ''' <summary>
    ''' Draws the drag-selection rectangle.
    ''' </summary>
    ''' <param name="gr">The Graphics to draw to.</param>
    Protected Sub DrawSelection(ByVal gr As Graphics)
        ' Draws the part-selection rubber band, only while drgSelect reports a drag.
        If drgSelect.isDragSelecting Then
            gr.FillRectangle(New SolidBrush(Color.FromArgb(128, GraphiteStyle.TextColor)), drgSelect.dragRectangle)
            gr.DrawRectangle(New Pen(GraphiteStyle.TextColor), drgSelect.dragRectangle)
        End If
    End Sub

    ''' <summary>
    ''' Event handler for when the user clicks the Part Properties menu item in the context menu.
    ''' Opens a Part Properties dialog for the currenty selected part.
    ''' </summary>
    Private Sub PartPropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartPropertiesToolStripMenuItem.Click
        ' Undo is saved before the dialog opens, so a cancelled dialog still leaves an entry.
        ' selectedParts must hold at least one part, and in ReadOnly mode OK is disabled.
        UndoRedo.SaveUndo(Project, "Change Part Properties")
        RaiseEvent PartPropertiesClicked(Me, selectedParts(0))
        My.Forms.PartPropertiesForm.Part = selectedParts(0)
        My.Forms.PartPropertiesForm.btnOK.Enabled = Not [ReadOnly]
        My.Forms.PartPropertiesForm.ShowDialog(FindForm)
        Refresh()
    End Sub
    ''' <summary>
    ''' Occurs when the user clicks the "Part Properties" context menu item.
    ''' </summary>
    ''' <param name="sender">The TrackView that raised the event.</param>
    Public Event PartPropertiesClicked As PartPropertiesClickedEventHandler
    ''' <summary>
    ''' Event handler for when the user clicks the New Part menu item in the context menu.
    ''' Raises the NewPart event.
    ''' </summary>
    Private Sub NewPartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewPartToolStripMenuItem.Click
        ' Undo is saved and NewPartClicked raised before the space check, so a rejected attempt
        ' still leaves both behind.
        UndoRedo.SaveUndo(Project, "Create New Part")
        RaiseEvent NewPartClicked(Me, selectedTrack, selectedPosition)
        Dim length As Double = -1
        Dim cLen As Double = 1

        'Double-decrement until length
        Do
            If PartPositionPoss(selectedPosition, cLen, 0, selectedTrack, Nothing) Then
                length = cLen
                Exit Do
            End If
            cLen -= 0.0625
        Loop While cLen >= 0.0625

        ' -1 stays when no tried length fits.
        If length = -1 Then
            MessageBox.Show("You cannot create a new part there. A part already exists in that position.", "New Part", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim p As Part = Nothing

        ' Audio parts ask for a duration first; cancelling exits without adding a part. Each
        ' channel gets a Short buffer of Seconds * nSamplesPerSec samples, e.g. 2 seconds at 44100
        ' Hz gives 88200.
        Select Case selectedTrack.Type
            Case TrackPartType.Audio
                Dim p2 As New AudioPart

                p = p2
                If My.Forms.NewAudioSecondsDialog.ShowDialog(FindForm) <> Windows.Forms.DialogResult.OK Then Exit Sub
                For i As Integer = 0 To p2.Format.nChannels - 1
                    p2.EditableChannel(i) = Array.CreateInstance(GetType(Short), CInt(My.Forms.NewAudioSecondsDialog.Seconds * p2.Format.nSamplesPerSec))
                Next
            Case TrackPartType.MIDI
                p = New MIDIPart
            Case TrackPartType.MIDIDrum
                p = New MIDIDrumPart
            Case TrackPartType.Video
                p = New VideoPart
            Case TrackPartType.Text
                p = New TextPart
        End Select

        ' The new part becomes the only selection.
        UnselectAll()

        p.Start = selectedPosition
        p.Length = length
        p.Selection.IsSelected = True
        selectedTrack.Parts.Add(p)
        Refresh()
        ' The ShowPartProps setting opens the properties dialog straight away for the new part.
        If My.Settings.ShowPartProps Then
            My.Forms.PartPropertiesForm.Part = p
            My.Forms.PartPropertiesForm.ShowDialog(FindForm)
        End If
        Refresh()
    End Sub
    ''' <summary>
    ''' Occurs when the user clicks the "New Part" context menu item.
    ''' </summary>
    ''' <param name="sender">The TrackView that raised the event.</param>
    Public Event NewPartClicked As NewPartClickedEventHandler

    ''' <summary>
    ''' Raised when the part selection changes.
    ''' </summary>
    ''' <param name="sender">The TrackView instance that the selection changed in.</param>
    Public Event SelectionChanged As SelectionChangedEventHandler

    ''' <summary>
    ''' Event handler for when the user clicks the "Export To Part Library" menu item in the context menu.
    ''' Opens the Part Library Export dialog to export the part.
    ''' </summary>
    Private Sub ExportToPartLibraryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToPartLibraryToolStripMenuItem.Click
        My.Forms.PartLibraryExportForm.Part = GetFirstSelectedPart()
        ' For MIDI parts the default instrument comes from the owning track's InstrumentCode. The
        ' CType requires that track to be a MIDITrack.
        If My.Forms.PartLibraryExportForm.Part.Type = TrackPartType.MIDI Then
            My.Forms.PartLibraryExportForm.DefaultInstrument = CType(GetTrackFromPart(My.Forms.PartLibraryExportForm.Part), MIDITrack).InstrumentCode
        End If
        My.Forms.PartLibraryExportForm.ShowDialog(FindForm)
    End Sub
    ''' <summary>
    ''' Event handler for when the user clicks the "Transpose" menu item in the context menu.
    ''' Opens the Transpose dialog to transpose the selected part(s).
    ''' </summary>
    Private Sub TransposeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransposeToolStripMenuItem.Click
        ' Undo is saved only after OK, so a cancelled transpose leaves no entry. The whole form is
        ' refreshed, not just this view.
        If My.Forms.TransposeForm.ShowDialog(FindForm) = Windows.Forms.DialogResult.OK Then
            UndoRedo.SaveUndo(Project, "Transpose Part(s)")
            For Each p As Part In selectedParts
                p.Transpose(My.Forms.TransposeForm.Change)
            Next
            FindForm.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Event handler for when the user clicks the "Delete" menu item in the context menu.
    ''' Deletes the selected part(s).
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        UndoRedo.SaveUndo(Project, "Delete Part(s)")
        ' Selected parts are collected first and removed afterwards, because removing from t.Parts
        ' while enumerating it would invalidate the enumerator.
        For Each t As Track In Project.Tracks
            Dim parts As New Collection(Of Part)
            Dim d As Part
            For Each p As Part In t.Parts
                If p.Selection.IsSelected Then
                    parts.Add(p)
                End If
            Next
            For Each d In parts
                t.Parts.Remove(d)
            Next
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' Runs on a BackgroundWorker; obj must be an ExportAudioArgs. The encoder is chosen from the
    ''' filename's codec. Samples are interleaved frame by frame in channel order, e.g. stereo gives
    ''' L0 R0 L1 R1. Channel 0's count sets the frame count.
    ''' </summary>
    Public Function ExportAudioWork(ByVal obj As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object
        Dim a As ExportAudioArgs = obj
        Using w = CodecManager.EncoderFromFilename(a.Filename).GetWriter(New IO.FileStream(a.Filename, IO.FileMode.Create), a.Format)
            Dim ms = New IO.MemoryStream
            Dim bW2 = New IO.BinaryWriter(ms)
            For i = 0 To a.Channels(0).Count - 1
                For ch = 0 To a.Channels.Count - 1
                    bW2.Write(a.Channels(ch)(i))
                Next
                ' Progress is reported every 100 frames as a percentage, starting with 0 at the
                ' first frame. Example: frame 50000 of 100000 reports 50.
                If i Mod 100 = 0 Then
                    bw.ReportProgress(CInt(i / a.Channels(0).Count * 100))
                End If
            Next
            ' The whole interleaved buffer is built in memory, rewound, then handed to the writer
            ' in a single Write call.
            bW2.Flush()
            ms.Position = 0
            w.Write(New IO.BinaryReader(ms).ReadBytes(CInt(ms.Length)))
            w.Close()
        End Using
        Return Nothing
    End Function

End Class
