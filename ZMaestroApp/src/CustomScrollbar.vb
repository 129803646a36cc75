''' <summary>
''' Draws a scrollbar from three integers, the content total, the visible size and the offset, and
''' maps mouse input back onto those values for a linked CustomScrollableControl. The geometry
''' properties divide the track between pre-thumb, thumb and post-thumb areas, and PartFromPoint
''' uses them to classify the cursor for hover, press and paint states. A press on the thumb starts
''' a drag that OnMouseMove converts into content pixels; any other press runs DoAction once and
''' then repeats it on a timer whose delays follow the keyboard repeat settings. Each new value is
''' pushed to the control through SetScrollPosition, and the control in turn writes the properties
''' back through AdjustFormScrollbars.
''' </summary>
Public Class CustomScrollbar
    Inherits Control
    Implements IScrollbar

    Enum Direction
        Up
        Down
        Left
        Right
    End Enum

    ''' <summary>
    ''' These are hit-test results. None means the cursor is outside every part or the bar has no
    ''' content.
    ''' </summary>
    Private Enum ScrollBarPart
        None
        DecrementButton
        PreThumb
        Thumb
        PostThumb
        IncrementButton
    End Enum

    Private WithEvents timRepeat As New Timer
    Private _total As Integer
    Private _position As Integer
    Private _size As Integer
    Private _orientation As ScrollOrientation

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)

    End Sub

    ''' <summary>
    ''' Only the thickness is forced to the system scrollbar size; the length along the axis comes
    ''' from layout.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
            Me.Height = SystemInformation.HorizontalScrollBarHeight
        Else
            Me.Width = SystemInformation.VerticalScrollBarWidth
        End If
    End Sub

    ''' <summary>
    ''' Each setter repaints immediately, so the control's writes of total, size and position cause
    ''' one repaint each.
    ''' </summary>
    Public Property ScrollTotal() As Integer Implements IScrollbar.ScrollTotal
        Get
            Return _total
        End Get
        Set(ByVal value As Integer)
            _total = value
            Me.Refresh()
        End Set
    End Property
    Public Property ScrollPosition() As Integer Implements IScrollbar.ScrollPosition
        Get
            Return _position
        End Get
        Set(ByVal value As Integer)
            _position = value
            Me.Refresh()
        End Set
    End Property
    Public Property ScrollSize() As Integer Implements IScrollbar.ScrollSize
        Get
            Return _size
        End Get
        Set(ByVal value As Integer)
            _size = value
            Me.Refresh()
        End Set
    End Property
    Public Property ScrollVisible() As Boolean Implements IScrollbar.ScrollVisible
        Get
            Return Me.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.Visible = value
        End Set
    End Property

    Public Property Orientation() As ScrollOrientation
        Get
            Return _orientation
        End Get
        Set(ByVal value As ScrollOrientation)
            _orientation = value
        End Set
    End Property

    ''' <summary>
    ''' The track is the bar minus two square buttons whose side equals the bar's thickness.
    ''' </summary>
    Public ReadOnly Property TrackRectangle() As Rectangle
        Get
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                Return New Rectangle(Height, 0, Width - 2 * Height, Height)
            Else
                Return New Rectangle(0, Width, Width, Height - 2 * Width)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The pre-thumb area runs from the track start to the proportional offset, without the
    ''' minimum-thumb correction; PartFromPoint tests the thumb first, so any overlap counts as
    ''' thumb.
    ''' </summary>
    Public ReadOnly Property PreThumb() As Rectangle
        Get
            Dim b As Rectangle = TrackRectangle
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                b.Width = CInt((ScrollPosition / ScrollTotal) * b.Width)
            Else
                b.Height = CInt((ScrollPosition / ScrollTotal) * b.Height)
            End If
            Return b
        End Get
    End Property

    Public ReadOnly Property PostThumb() As Rectangle
        Get
            Dim b As Rectangle = TrackRectangle
            Dim t As Rectangle = ThumbRectangle
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                Return New Rectangle(t.Right, b.Y, b.Right - t.Right, b.Height)
            Else
                Return New Rectangle(b.X, t.Bottom, b.Width, b.Bottom - t.Bottom)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The thumb length is the visible fraction of the track. Below the bar's thickness, the length
    ''' is raised to that thickness and the travel shrinks to match. For example, with track 200,
    ''' thickness 17, total 10000 and size 100, the length 2 becomes 17 and the offset 9900 maps to
    ''' 0.99 × 185 = 183, ending at 200. A thumb longer than the track gets length 0 and is not
    ''' drawn.
    ''' </summary>
    Public ReadOnly Property ThumbRectangle() As Rectangle
        Get
            Dim b As Rectangle = TrackRectangle
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                Dim x As Integer, w As Integer = CInt((ScrollSize / ScrollTotal) * b.Width)
                If w < Height Then
                    x = CInt(b.X + (ScrollPosition / ScrollTotal) * (b.Width - Height + w))
                    w = Height
                Else
                    x = CInt(b.X + (ScrollPosition / ScrollTotal) * b.Width)
                End If
                If w > b.Width Then
                    w = 0
                End If
                Return New Rectangle(x, b.Y, w, b.Height)
            Else
                Dim y As Integer, h As Integer = CInt((ScrollSize / ScrollTotal) * b.Height)
                If h < Width Then
                    y = CInt(b.Y + (ScrollPosition / ScrollTotal) * (b.Height - Width + h))
                    h = Width
                Else
                    y = CInt(b.Y + (ScrollPosition / ScrollTotal) * b.Height)
                End If
                If h > b.Height Then
                    h = 0
                End If
                Return New Rectangle(b.X, y, b.Width, h)
            End If
        End Get
    End Property

    Public ReadOnly Property DecrementButton() As Rectangle
        Get
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                Return New Rectangle(0, 0, Height, Height)
            Else
                Return New Rectangle(0, 0, Width, Width)
            End If
        End Get
    End Property
    Public ReadOnly Property IncrementButton() As Rectangle
        Get
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                Return New Rectangle(Width - Height, 0, Height, Height)
            Else
                Return New Rectangle(0, Height - Width, Width, Width)
            End If
        End Get
    End Property


    ''' <summary>
    ''' Draws the themed button face, then a 7 px chevron centred in it using the theme line color.
    ''' </summary>
    Private Sub DrawArrowButton(ByVal gr As Graphics, ByVal r As Rectangle, ByVal arrowDirection As Direction, ByVal state As ButtonState)
        GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(gr, r, state)

        Dim p As New Pen(GalneRia.GraphiteStyle.GraphiteStyle.LineColor)

        Dim cx As Integer = r.X + r.Width \ 2
        Dim cy As Integer = r.Y + r.Height \ 2

        Select Case arrowDirection
            Case Direction.Up
                gr.DrawLines(p, {New Point(cx - 3, cy + 1), New Point(cx, cy - 2), New Point(cx + 3, cy + 1)})
            Case Direction.Down
                gr.DrawLines(p, {New Point(cx - 3, cy - 1), New Point(cx, cy + 2), New Point(cx + 3, cy - 1)})
            Case Direction.Left
                gr.DrawLines(p, {New Point(cx + 1, cy - 3), New Point(cx - 2, cy), New Point(cx + 1, cy + 3)})
            Case Direction.Right
                gr.DrawLines(p, {New Point(cx - 1, cy - 3), New Point(cx + 2, cy), New Point(cx - 1, cy + 3)})
        End Select
        p.Dispose()
    End Sub

    Private Sub DrawThumb(ByVal gr As Graphics, ByVal r As Rectangle, ByVal thumbOrientation As System.Windows.Forms.Orientation, ByVal state As ButtonState)
        GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(gr, r, state)
    End Sub

    Private hovering As ScrollBarPart = ScrollBarPart.None
    Private selected As ScrollBarPart = ScrollBarPart.None

    ''' <summary>
    ''' Disabled wins over everything. The pressed part shows as pushed, and while any part is held
    ''' the others stay normal, ignoring hover.
    ''' </summary>
    Private Function PartState(ByVal part As ScrollBarPart) As ButtonState
        If Not Me.Enabled Then
            Return ButtonState.Inactive
        End If
        If selected = part Then
            Return ButtonState.Pushed
        End If
        If selected <> ScrollBarPart.None Then
            Return ButtonState.Normal
        End If
        If hovering = part Then
            Return ButtonState.Flat
        Else
            Return ButtonState.Normal
        End If
    End Function

    Private Function PartFromPoint(ByVal p As Point) As ScrollBarPart
        ' A zero total returns early, so the geometry properties below, which divide by
        ' ScrollTotal, are only reached with content.
        If ScrollTotal = 0 Then
            Return ScrollBarPart.None
        End If
        If DecrementButton.Contains(p) Then
            Return ScrollBarPart.DecrementButton
        ElseIf ThumbRectangle.Contains(p) Then
            Return ScrollBarPart.Thumb
        ElseIf PreThumb.Contains(p) Then
            Return ScrollBarPart.PreThumb
        ElseIf PostThumb.Contains(p) Then
            Return ScrollBarPart.PostThumb
        ElseIf IncrementButton.Contains(p) Then
            Return ScrollBarPart.IncrementButton
        End If
        Return ScrollBarPart.None
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' Nothing is painted for a bar without content or one too small to hold buttons.
        If Width > 3 AndAlso Height > 3 AndAlso ScrollTotal > 0 Then
            e.Graphics.Clear(Me.BackColor)
            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                DrawArrowButton(e.Graphics, DecrementButton, Direction.Left, PartState(ScrollBarPart.DecrementButton))
                DrawArrowButton(e.Graphics, IncrementButton, Direction.Right, PartState(ScrollBarPart.IncrementButton))
            Else
                DrawArrowButton(e.Graphics, DecrementButton, Direction.Up, PartState(ScrollBarPart.DecrementButton))
                DrawArrowButton(e.Graphics, IncrementButton, Direction.Down, PartState(ScrollBarPart.IncrementButton))
            End If
            If ThumbRectangle.Width > 0 AndAlso ThumbRectangle.Height > 0 Then
                DrawThumb(e.Graphics, ThumbRectangle, CType(Orientation, System.Windows.Forms.Orientation), PartState(ScrollBarPart.Thumb))
            End If
        End If
    End Sub

    Private startPos As Point
    Private startScrollPos As Integer

    ''' <summary>
    ''' Dragging converts the cursor's pixel travel along the track into content pixels relative to
    ''' the value at press time, then clamps it. For example, 20 px on a 200 px track with total
    ''' 1000 adds 100.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If selected = ScrollBarPart.Thumb Then
            Dim pos As Integer = startScrollPos

            If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
                pos = CInt(pos + ((e.X - startPos.X) / TrackRectangle.Width) * ScrollTotal)
            Else
                pos = CInt(pos + ((e.Y - startPos.Y) / TrackRectangle.Height) * ScrollTotal)
            End If
            ' The upper bound is total minus size, so the thumb stops when the last page is in
            ' view.
            pos = Math.Max(0, Math.Min(ScrollTotal - ScrollSize, pos))

            SetScrollPosition(pos)
            Refresh()
        Else
            Dim p As ScrollBarPart = PartFromPoint(e.Location)
            If p <> hovering Then
                hovering = p
                Refresh()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Only the thumb records a drag origin; every other part acts once at once, then repeats.
        selected = PartFromPoint(e.Location)
        If selected = ScrollBarPart.Thumb Then
            startPos = e.Location
            startScrollPos = ScrollPosition
        Else
            DoAction()
            ' KeyboardDelay runs from 0 to 3, so the first repeat waits 250 to 1000 ms.
            timRepeat.Interval = CInt(250 + (SystemInformation.KeyboardDelay / 3) * 750)
            timRepeat.Enabled = True
        End If
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        ' Release always stops the repeat and clears the pressed part, wherever the cursor is.
        timRepeat.Enabled = False
        selected = ScrollBarPart.None
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        hovering = ScrollBarPart.None
        Refresh()
    End Sub

    ''' <summary>
    ''' Requires ScrollableControl to be set. The other axis keeps its current offset, negated back
    ''' to positive, so only this bar's axis moves.
    ''' </summary>
    Private Sub SetScrollPosition(ByVal val As Integer)
        If Orientation = Windows.Forms.ScrollOrientation.HorizontalScroll Then
            ScrollableControl.SetScrollPosition(New Point(val, 0 - ScrollableControl.AutoScrollPosition.Y))
        Else
            ScrollableControl.SetScrollPosition(New Point(0 - ScrollableControl.AutoScrollPosition.X, val))
        End If
        ScrollPosition = val
    End Sub

    ''' <summary>
    ''' Arrow buttons step 10 px and track clicks page by the visible size. Any other part leaves
    ''' the offset as it was but still pushes it after clamping.
    ''' </summary>
    Private Sub DoAction()
        Dim pos As Integer = ScrollPosition
        If selected = ScrollBarPart.DecrementButton Then
            pos -= 10
        ElseIf selected = ScrollBarPart.IncrementButton Then
            pos += 10
        ElseIf selected = ScrollBarPart.PreThumb Then
            pos -= ScrollSize
        ElseIf selected = ScrollBarPart.PostThumb Then
            pos += ScrollSize
        End If

        pos = Math.Max(0, Math.Min(ScrollTotal - ScrollSize, pos))

        SetScrollPosition(pos)
    End Sub

    Private Sub timRepeat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timRepeat.Tick
        DoAction()
        ' KeyboardSpeed runs from 0 to 31, giving repeat intervals from 400 ms down to about 33 ms
        ' after the first delay.
        timRepeat.Interval = CInt(400 + (SystemInformation.KeyboardSpeed / 31) * -366.6666666666667)
    End Sub

    Public Property ScrollableControl() As CustomScrollableControl Implements IScrollbar.ScrollableControl
        Get
            Return _control
        End Get
        Set(ByVal value As CustomScrollableControl)
            _control = value
        End Set
    End Property
    Private _control As CustomScrollableControl

    ''' <summary>
    ''' Resumes and re-runs the parent's layout so the AutoSize row or column collapses or regains
    ''' the bar. This is skipped without a parent.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Parent IsNot Nothing Then
            Me.Parent.ResumeLayout()
            Me.Parent.PerformLayout()
        End If
    End Sub
End Class
