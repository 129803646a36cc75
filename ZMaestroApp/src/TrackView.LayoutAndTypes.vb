' Track-view helpers map screen coordinates to tracks and parts, size the scrollable area,
' auto-scroll near edges and keep parts on a track from overlapping. Part extents are measured in
' measures, with Start + Length + Repeats as the end, and multiplied by MeasureSize to get pixels.
' SetPartValues tries an exact placement through PartPositionPoss and falls back to
' SetPartToBounds, which snaps a single changed value against neighbouring parts. FastDrawControl
' paints through FastPaint into an off-screen bitmap and copies it to the window with a cached
' Graphics. HeadingControl draws a styled caption with a shadow and refuses drops.
Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle

Partial Public Class TrackView
    Inherits EditorBase

    ''' <summary>
    ''' Adds TrackYStart to y to reach the space of each track's Selection.Rect and returns the
    ''' first track whose vertical span holds it. Both edges are inclusive, so a y on a shared
    ''' border goes to the earlier track; Nothing if no track matches.
    ''' </summary>
    Protected Function GetTrackFromY(ByVal y As Integer) As Track
        For Each t In Project.Tracks
            Dim r = t.Selection.Rect
            If r.Y <= y + TrackYStart AndAlso _
                t.Selection.Rect.Bottom >= y + TrackYStart Then
                Return t
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sum of all track rect heights, plus one TrackHeight row when the project-level timeline is
    ''' open; h starts at zero.
    ''' </summary>
    Protected Function GetTracksHeight() As Integer
        Dim h As Integer
        If Project.Selection.TimelineOpen <> TimelineType.None Then
            h += TrackHeight
        End If
        For Each t In Project.Tracks
            h += t.Selection.Rect.Height
        Next
        Return h
    End Function

    ''' <summary>
    ''' Copies each part's current Start, Length and Repeats into StartingPoints slots 0, 1 and 2,
    ''' in that fixed order.
    ''' </summary>
    Protected Sub SetStartingPoints()
        For Each t In Project.Tracks
            For Each p In t.Parts
                p.Selection.StartingPoints(0) = p.Start
                p.Selection.StartingPoints(1) = p.Length
                p.Selection.StartingPoints(2) = p.Repeats
            Next
        Next
    End Sub

    ''' <summary>
    ''' Height counts rows: one per track, one more per open track timeline and one for an open
    ''' project timeline, each TrackHeight pixels plus 19. Width is the furthest part end plus 10
    ''' measures of margin. Example: one part with Start 4, Length 2, Repeats 3 ends at 9, so (9 +
    ''' 10) * MeasureSize 20 = 380 pixels wide. With no project the scroll area collapses to empty.
    ''' </summary>
    Protected Overrides Sub AutoResize()
        If Project IsNot Nothing Then
            Dim h = 0I
            Dim maxWidth = 0.0

            If Project.Selection.TimelineOpen Then h += 1
            For Each t In Project.Tracks
                h += 1
                If t.Selection.TimelineOpen Then h += 1
                For Each p In t.Parts
                    maxWidth = Math.Max(maxWidth, p.Start + p.Length + p.Repeats)
                Next
            Next

            Dim s = New Size((maxWidth + 10) * MeasureSize, h * TrackHeight + 19)

            AutoScrollMinSize = s
        Else
            AutoScrollMinSize = Size.Empty
        End If
    End Sub

    ''' <summary>
    ''' Scrolling is only considered when the content is larger than the control. AutoScrollPosition
    ''' is zero or negative, so -AutoScrollPosition is the visible origin in content coordinates and
    ''' each test checks whether p lies within 100 pixels of a visible edge.
    ''' </summary>
    Protected Function ShouldScroll(ByVal p As Point) As Boolean
        If AutoScrollMinSize.Width > Width Or AutoScrollMinSize.Height > Height Then
            If p.X > Width - AutoScrollPosition.X - 100 Then
                Return True
            ElseIf p.X < -AutoScrollPosition.X + 100 Then
                Return True
            ElseIf p.Y < -AutoScrollPosition.Y + 100 Then
                Return True
            ElseIf p.Y > Height - AutoScrollPosition.Y - 100 Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Throttled to one step per 100 ms via _lastMouseScrollTime, which is only updated when a step
    ''' is taken. This acts on the parent, which must be a ScrollableControl or DirectCast throws.
    ''' </summary>
    Protected Sub ScrollWithMouse(ByVal p As Point)
        Dim t = Now - _lastMouseScrollTime
        If t < New TimeSpan(0, 0, 0, 0, 100) Then Return

        If Width > Parent.Width Or Height > Parent.Height Then
            Dim o As Point

            ' Left and Top are negative when the parent is scrolled, so these tests find p within
            ' 100 pixels of the parent's visible edges. When both tests on an axis match, the
            ' later one wins.
            If p.X > Parent.Width - Left - 100 Then
                o.X = TrackHeight
            End If
            If p.X < -Left + 100 Then
                o.X = -TrackHeight
            End If
            If p.Y < -Top + 100 Then
                o.Y = -TrackHeight
            End If
            If p.Y > Parent.Height - Top - 100 Then
                o.Y = TrackHeight
            End If

            ' The getter returns negated offsets while the setter takes positive ones, hence the
            ' subtraction. Example: scrolled 200 down gives getter Y = -200; with o.Y = 30 the new
            ' position is 230, one step further down.
            DirectCast(Parent, ScrollableControl).AutoScrollPosition = New Point(o.X - DirectCast(Parent, ScrollableControl).AutoScrollPosition.X, o.Y - DirectCast(Parent, ScrollableControl).AutoScrollPosition.Y)
            _lastMouseScrollTime = Now
        End If
    End Sub

    ''' <summary>
    ''' Applies all three values only when the new extent overlaps no other part; otherwise
    ''' SetPartToBounds moves the part as far toward the request as it can.
    ''' </summary>
    Public Shared Sub SetPartValues(ByVal start As Double, ByVal length As Double, ByVal repeats As Double, ByVal t As Track, ByVal p As Part)
        If PartPositionPoss(start, length, repeats, t, p) Then
            p.Start = start
            p.Length = length
            p.Repeats = repeats
        Else
            SetPartToBounds(start, length, repeats, t, p)
        End If
    End Sub

    ''' <summary>
    ''' Each part becomes a one-pixel-high RectangleF spanning Start to Start + Length + Repeats, so
    ''' only the horizontal interval matters; values are narrowed to Single.
    ''' RectangleF.IntersectsWith uses strict comparisons, so parts that only touch end to start
    ''' still fit. p is skipped by reference so a part never collides with itself, and a track with
    ''' no other parts always returns True.
    ''' </summary>
    Public Shared Function PartPositionPoss(ByVal start As Double, ByVal length As Double, ByVal repeats As Double, ByVal t As Track, Optional ByVal p As Part = Nothing) As Boolean
        Dim np As New RectangleF(start, 0, length + repeats, 1)
        For Each o In t.Parts
            If o IsNot p Then
                Dim op As New RectangleF(o.Start, 0, o.Length + o.Repeats, 1)
                If np.IntersectsWith(op) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only the first differing value is handled, checked in the order start, length, repeats. When
    ''' no snap candidate fits, the part keeps its old value.
    ''' </summary>
    Public Shared Sub SetPartToBounds(ByVal start As Double, ByVal length As Double, ByVal repeats As Double, ByVal t As Track, ByVal p As Part)
        If start <> p.Start Then
            ' Moving earlier: candidates are ends of other parts lying between the requested start
            ' and the current start, and the smallest end where the part fits wins. Example: p at
            ' Start 8, Length 2, Repeats 0 and a part spanning 3 to 5; requesting 4 gives
            ' candidate 5, which only touches, so p.Start becomes 5.
            If start < p.Start Then
                Dim minStart = p.Start
                For Each p1 In t.Parts
                    If p1.Start + p1.Length + p1.Repeats >= start AndAlso p1.Start + p1.Length + p1.Repeats < p.Start Then
                        If PartPositionPoss(p1.Start + p1.Length + p1.Repeats, p.Length, p.Repeats, t, p) Then
                            minStart = Math.Min(minStart, p1.Length + p1.Start + p1.Repeats)
                        End If
                    End If
                Next
                p.Start = minStart
            Else
                ' Moving later: each candidate start makes p end exactly where a later part begins
                ' and must not pass the requested start; the largest one that fits wins. Example:
                ' p at 0 with Length 2 and a part at 6; requesting 5 yields 6 - 2 = 4.
                Dim maxStart = p.Start
                For Each p1 In t.Parts
                    If p1.Start - p.Length - p.Repeats <= start AndAlso p1.Start > p.Start Then
                        If PartPositionPoss(p1.Start - p.Length - p.Repeats, p.Length, p.Repeats, t, p) Then
                            maxStart = Math.Max(maxStart, p1.Start - p.Length - p.Repeats)
                        End If
                    End If
                Next
                p.Start = maxStart
            End If
        ElseIf length <> p.Length Then
            ' Growing: for each part starting past p's current end but before the requested end,
            ' the candidate length makes p stop exactly at that part's start, and the largest
            ' fitting one is kept. Shrinking only reduces the extent, so it is applied as
            ' requested.
            If length > p.Length Then
                Dim maxLength = p.Length
                For Each p1 In t.Parts
                    If p1.Start < p.Start + length + p.Repeats AndAlso p1.Start > p.Start + p.Length + p.Repeats Then
                        If PartPositionPoss(p.Start, p1.Start - p.Start - p.Repeats, p.Repeats, t, p) Then
                            maxLength = Math.Max(maxLength, p1.Start - p.Start - p.Repeats)
                        End If
                    End If
                Next
                p.Length = maxLength
            Else
                p.Length = length
            End If
        ElseIf repeats <> p.Repeats Then
            ' Same snapping as for length, but the free space past Start + Length goes to Repeats.
            If repeats > p.Repeats Then
                Dim maxRepeats = p.Repeats
                For Each p1 In t.Parts
                    If p1.Start < p.Start + p.Length + repeats AndAlso p1.Start > p.Start + p.Length + p.Repeats Then
                        If PartPositionPoss(p.Start, p.Length, p1.Start - p.Start - p.Length, t, p) Then
                            maxRepeats = Math.Max(maxRepeats, p1.Start - p.Start - p.Length)
                        End If
                    End If
                Next
                p.Repeats = maxRepeats
            Else
                p.Repeats = repeats
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears part selection, then timeline entry selection as well; SelectAll sets parts only.
    ''' </summary>
    Public Sub UnselectAll()
        If Project IsNot Nothing Then
            For Each t In Project.Tracks
                For Each p In t.Parts
                    p.Selection.IsSelected = False
                Next
            Next
            UnselectAllTimelines()
        End If
    End Sub

    Public Sub UnselectAllTimelines()
        If Project IsNot Nothing Then
            ' Flattens the timelines of every track together with the project's own, then each
            ' timeline's entries, so every entry is cleared in one loop.
            For Each te In Project.Tracks.SelectMany(Function(t, i) t.GetTimelines()).Concat(Project.GetTimelines()).SelectMany(Function(t, i) t.Timeline)
                te.Selection.IsSelected = False
            Next
        End If
    End Sub

    Public Sub SelectAll()
        If Project IsNot Nothing Then
            For Each t In Project.Tracks
                For Each p In t.Parts
                    p.Selection.IsSelected = True
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Snap step in measures, finer as the zoom setting grows. Case Is branches are tried in order,
    ''' so the first threshold above the value wins: 100 gives 0.25, while exactly 20 gives 0.5
    ''' because it is not below 20.
    ''' </summary>
    Public Shared Function GetIncrement() As Decimal
        Select Case My.Settings.MeasureSize
            Case Is < 20
                Return 1

            Case Is < 40
                Return 0.5D

            Case Is < 150
                Return 0.25D

            Case Is < 250
                Return 0.125D

            Case Else
                Return 0.0625D
        End Select
    End Function

    ''' <summary>
    ''' Follows track order, then part order within each track.
    ''' </summary>
    Public Function GetFirstSelectedPart() As Part
        If Project Is Nothing Then Return Nothing
        For Each t In Project.Tracks
            For Each p In t.Parts
                If p.Selection.IsSelected Then
                    Return p
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' po must be in the same space as Selection.Rect; if rects overlap, the first part in track
    ''' order wins.
    ''' </summary>
    Public Function GetPartFromPoint(ByVal po As Point) As Part
        If Project IsNot Nothing Then
            For Each tra In Project.Tracks
                For Each p In tra.Parts
                    If p.Selection.Rect.Contains(po) Then
                        Return p
                    End If
                Next
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when no track's part list contains p.
    ''' </summary>
    Public Function GetTrackFromPart(ByVal p As Part) As Track
        For Each t In Project.Tracks
            If t.Parts.Contains(p) Then
                Return t
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Converts measures to pixels; the implicit Double-to-Integer conversion rounds to the nearest
    ''' integer, with halves going to the even neighbour, so 2.5 * 15 = 37.5 becomes 38.
    ''' </summary>
    Public Overrides Function TransformCursor(ByVal measures As Double) As Integer
        Return measures * MeasureSize
    End Function

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

    End Sub

    ''' <summary>
    ''' Brushes for part body, text and content, one of each per selection state; Overridable so
    ''' subclasses can compute brushes instead of storing them.
    ''' </summary>
    Protected Class BrushDictionaryEntry
        Public Overridable Property SelectedBrush As Brush

        Public Overridable Property UnselectedBrush As Brush

        Public Overridable Property SelectedText As Brush

        Public Overridable Property UnselectedText As Brush

        Public Overridable Property SelectedContent As Brush

        Public Overridable Property UnselectedContent As Brush
    End Class

    Protected Class DisabledBrushDictionaryEntry
        Inherits BrushDictionaryEntry

        ''' <summary>
        ''' Each read builds a new vertical green gradient spanning TrackHeight pixels from the top.
        ''' A value assigned here is stored in the base property, but this getter does not return
        ''' it.
        ''' </summary>
        Public Overrides Property SelectedBrush As Brush
            Get
                Return New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(0, &HBD, 0), Color.FromArgb(0, &H7C, 0))
            End Get

            Set(ByVal value As Brush)
                MyBase.SelectedBrush = value
            End Set
        End Property
    End Class

#Region "Arg classes"
    ''' <summary>
    ''' Bundles the inputs of an audio export: target file, wave format, and one array of 16-bit
    ''' samples per channel.
    ''' </summary>
    Private Class ExportAudioArgs

        Public Filename As String

        Public Channels As ZMaestro.ReadOnlyArray(Of ZMaestro.ReadOnlyArray(Of Short))

        Public Format As ZMaestro.Codecs.WaveFormat

    End Class

    ''' <summary>
    ''' Bundles the inputs of a spectrogram export: target file, image size, mono 16-bit samples and
    ''' the colour blend.
    ''' </summary>
    Private Class ExportSpectrogramArgs

        Public Filename As String

        Public Width As Integer

        Public Height As Integer

        Public Audio As ZMaestro.ReadOnlyArray(Of Short)

        Public Blend As Drawing2D.ColorBlend

    End Class
#End Region

    ''' <summary>
    ''' Drag-state holders keep whether a mouse gesture is active, where it began and the rectangle
    ''' or object it is working on, so they can be read between mouse events.
    ''' </summary>
    Protected Class DragSelectInfo
        Public isDragSelecting As Boolean

        Public dragRectangle As Rectangle

        Public startingPoint As Point
    End Class

    Protected Class DragPartInfo
        Public isDragging As Boolean

        Public startingPoint As Point
    End Class

    Protected Class DragRepLenInfo
        Public isDragging As Boolean

        Public startingPoint As Point

        Public isRep As Boolean

        Public part As Part
    End Class

    Protected Class DragTimelineInfo
        Public isDragging As Boolean

        Public selectedTimeline As Timeline

        Public startPosition As Point
    End Class

    Protected Class DragSelectTimelineInfo
        Public isDragging As Boolean

        Public selectedTimeline As Timeline

        Public startPosition As Point

        Public dragRectangle As Rectangle
    End Class

    Public Enum SpecialModeEnum
        None
        SplitParts
        MergeParts
        Recording
    End Enum

    Public Delegate Sub NewPartClickedEventHandler(ByVal sender As Object, ByVal t As Track, ByVal position As Double)

    Public Delegate Sub PartPropertiesClickedEventHandler(ByVal sender As Object, ByVal p As Part)

    Public Delegate Sub SelectionChangedEventHandler(ByVal sender As Object, ByVal p As Part)

End Class

''' <summary>
''' Drawing happens in FastPaint against an off-screen bitmap sized to the control. FastRefresh then
''' copies that bitmap straight to the window through a cached Graphics, without waiting for a paint
''' message.
''' </summary>
Public MustInherit Class FastDrawControl
    Inherits UserControl

    Private b As Bitmap
    Private persistentGraphics As Graphics

    Protected MustOverride Sub FastPaint(ByVal gr As Graphics)

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
           ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' FastRefresh repaints the bitmap and pushes it to the window; the bitmap is then also drawn
    ''' onto the paint Graphics so the normal paint pass shows the same pixels.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        FastRefresh()
        If b IsNot Nothing Then e.Graphics.DrawImage(b, 0, 0)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        FastRefresh()
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnBackColorChanged(e As System.EventArgs)
        MyBase.OnBackColorChanged(e)
        FastRefresh()
    End Sub

    ''' <summary>
    ''' Skipped while either dimension is zero, since a Bitmap cannot be created with a zero size.
    ''' </summary>
    Public Sub FastRefresh()
        If Width > 0 AndAlso Height > 0 Then
            Dim con = True
            ' A size change replaces the bitmap and drops the cached window Graphics. con marks a
            ' reused bitmap, which is cleared before FastPaint; a new one is not.
            If b Is Nothing OrElse b.Width <> Width OrElse b.Height <> Height Then
                con = False
                If b IsNot Nothing Then b.Dispose()
                b = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppRgb)
                If persistentGraphics IsNot Nothing Then persistentGraphics.Dispose()
                persistentGraphics = Nothing
            End If

            Using g = Graphics.FromImage(b)
                If con Then g.Clear(Color.Transparent)

                FastPaint(g)
            End Using

            ' The window Graphics is created lazily and only while the control is not disposed.
            If persistentGraphics Is Nothing AndAlso Not IsDisposed Then
                persistentGraphics = CreateGraphics()
            End If
            If persistentGraphics IsNot Nothing Then
                persistentGraphics.ResetClip()
                persistentGraphics.ResetTransform()
                ' SourceCopy writes the bitmap pixels without blending, and clip and transform are
                ' reset so the copy always covers the whole client area from the origin.
                persistentGraphics.CompositingMode = Drawing2D.CompositingMode.SourceCopy
                persistentGraphics.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed

                persistentGraphics.DrawImageUnscaled(b, 0, 0)
                persistentGraphics.Flush()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Graphics from CreateGraphics belongs to one window handle, so it is released whenever the
    ''' handle is destroyed or recreated and rebuilt on the next FastRefresh.
    ''' </summary>
    Protected Overrides Sub OnHandleDestroyed(e As System.EventArgs)
        MyBase.OnHandleDestroyed(e)
        If persistentGraphics IsNot Nothing Then persistentGraphics.Dispose()
        persistentGraphics = Nothing
    End Sub

    Protected Overrides Sub OnHandleCreated(e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        If persistentGraphics IsNot Nothing Then persistentGraphics.Dispose()
        persistentGraphics = Nothing
    End Sub

End Class

Public Class HeadingControl
    Inherits Control

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
           ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' Layers: background fill, outer line and inner shadow borders, then a squared button whose
    ''' rectangle reaches one pixel past each edge. Bold menu-font text is drawn last, once in the
    ''' shadow colour at TextShadowOffset and then in the text colour at the original spot.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.Clear(GraphiteStyle.GetColor(0))

        e.Graphics.DrawRectangle(New Pen(GraphiteStyle.LineColor, 1), New Rectangle(0, 0, Width - 1, Height - 1))

        e.Graphics.DrawRectangle(New Pen(GraphiteStyle.LineShadow, 1), New Rectangle(1, 1, Width - 3, Height - 3))

        GraphiteStyle.DrawSquaredButton(e.Graphics, New Rectangle(-1, -1, Width + 2, Height + 2), ButtonState.Normal)

        Dim f = New Font(SystemFonts.MenuFont, FontStyle.Bold)
        Dim s = ClientRectangle
        ' Only the sides get a margin: LineLimit drops a line taller than the box.
        s.Inflate(-6, 0)
        Dim sf = New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip)
        sf.LineAlignment = StringAlignment.Center
        s.Location += GraphiteStyle.TextShadowOffset
        e.Graphics.DrawString(Text, f, New SolidBrush(GraphiteStyle.TextShadow), s, sf)
        s.Location -= GraphiteStyle.TextShadowOffset
        e.Graphics.DrawString(Text, f, New SolidBrush(GraphiteStyle.TextColor), s, sf)
    End Sub

    ''' <summary>
    ''' Setting Text repaints at once through Refresh rather than waiting for the next paint
    ''' message.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Setting the effect to None makes the heading reject anything dragged over it.
    ''' </summary>
    Private Sub HeadingControl_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragEnter
        e.Effect = DragDropEffects.None
    End Sub
End Class
