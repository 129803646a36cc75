' Implements scrolling for a custom-drawn control by keeping its own pixel offset into a virtual
' content area instead of relying on native window scrolling. Every change to the offset or to the
' content size re-clamps the offset in UpdateScrollBounds and then goes through OnScroll, which
' raises Scroll, syncs any linked IScrollbar through AdjustFormScrollbars and repaints. Three
' inputs move the offset: the mouse wheel, middle-button panning driven by a 10 ms timer, and
' scrollbars that call back into SetScrollPosition. SetupContainer wraps an existing control in a
' two-by-two table together with two CustomScrollbar instances.
Imports System.Drawing.Drawing2D

Public MustInherit Class CustomScrollableControl
    Inherits ZSpeed.FastDrawControl

    ''' <summary>
    ''' The stored offset is positive, in content pixels; AutoScrollPosition hands it out negated,
    ''' as WinForms scrollable controls do, so callers write back -AutoScrollPosition to keep an
    ''' axis.
    ''' </summary>
    Private _scrollPos As Point
    Private _minSize As Size

    Private WithEvents moveTimer As New Timer

    Public Property AutoScrollPosition() As Point
        Get
            Return New Point(-_scrollPos.X, -_scrollPos.Y)
        End Get
        Set(ByVal value As Point)
            ' The equality guard lets UpdateScrollBounds assign a clamped value without endless
            ' recursion, because a clamped value passes the clamp unchanged on the nested call.
            If value <> _scrollPos Then
                _scrollPos = value

                UpdateScrollBounds()
                OnScroll(New System.Windows.Forms.ScrollEventArgs(ScrollEventType.EndScroll, 0))
            End If
        End Set
    End Property

    Public Property AutoScrollMinSize() As System.Drawing.Size
        Get
            Return _minSize
        End Get
        Set(ByVal value As Size)
            ' Changing the content size can leave the current offset past the new end, so the
            ' offset is clamped again before listeners are notified.
            If _minSize <> value Then
                _minSize = value

                UpdateScrollBounds()
                OnScroll(New System.Windows.Forms.ScrollEventArgs(ScrollEventType.EndScroll, 0))
            End If
        End Set
    End Property

    Public Sub New()
        Me.SetStyle(ControlStyles.Selectable Or ControlStyles.UserMouse, True)
    End Sub

    ''' <summary>
    ''' Scrollbars use this entry point, which re-syncs the bars and raises Scroll even when the
    ''' offset did not change.
    ''' </summary>
    Public Sub SetScrollPosition(ByVal p As Point)
        AutoScrollPosition = p

        AdjustFormScrollbars(True)
        OnScroll(New System.Windows.Forms.ScrollEventArgs(ScrollEventType.EndScroll, 0))
    End Sub

    ''' <summary>
    ''' Clamps each axis to the range 0 to content size minus view size, with zero taking priority
    ''' when the content is smaller. For example, with width 1000, view 300 and offset 900, the
    ''' offset becomes 700.
    ''' </summary>
    Protected Sub UpdateScrollBounds()
        Dim pos As New Point(-AutoScrollPosition.X, -AutoScrollPosition.Y)
        Dim newPos As Point = pos
        newPos.X = Math.Max(0, Math.Min(AutoScrollMinSize.Width - Me.Width, newPos.X))
        newPos.Y = Math.Max(0, Math.Min(AutoScrollMinSize.Height - Me.Height, newPos.Y))

        If pos <> newPos Then
            AutoScrollPosition = newPos
        End If
    End Sub

    ''' <summary>
    ''' A bar is hidden when the content fits, or has no size, along its axis; otherwise it gets the
    ''' total, the visible extent and the positive offset.
    ''' </summary>
    Protected Sub AdjustFormScrollbars(ByVal displayScrollbars As Boolean)
        If CustomHScroll IsNot Nothing Then
            If AutoScrollMinSize.Width <= 0 OrElse AutoScrollMinSize.Width < Me.Width Then
                CustomHScroll.ScrollVisible = False
            Else
                CustomHScroll.ScrollTotal = AutoScrollMinSize.Width
                CustomHScroll.ScrollSize = Me.Width
                CustomHScroll.ScrollPosition = -AutoScrollPosition.X
                CustomHScroll.ScrollVisible = True
            End If
        End If

        If CustomVScroll IsNot Nothing Then
            If AutoScrollMinSize.Height <= 0 OrElse AutoScrollMinSize.Height < Me.Height Then
                CustomVScroll.ScrollVisible = False
            Else
                CustomVScroll.ScrollTotal = AutoScrollMinSize.Height
                CustomVScroll.ScrollSize = Me.Height
                CustomVScroll.ScrollPosition = -AutoScrollPosition.Y
                CustomVScroll.ScrollVisible = True
            End If
        End If
    End Sub

    Private _vscroll As IScrollbar
    Private _hscroll As IScrollbar

    ''' <summary>
    ''' Assigning a bar also points the bar back at this control, so its clicks and drags can call
    ''' SetScrollPosition.
    ''' </summary>
    Public Property CustomVScroll() As IScrollbar
        Get
            Return _vscroll
        End Get
        Set(ByVal value As IScrollbar)
            _vscroll = value

            If value IsNot Nothing Then
                value.ScrollableControl = Me
            End If
        End Set
    End Property
    Public Property CustomHScroll() As IScrollbar
        Get
            Return _hscroll
        End Get
        Set(ByVal value As IScrollbar)
            _hscroll = value

            If value IsNot Nothing Then
                value.ScrollableControl = Me
            End If
        End Set
    End Property

    Public Event Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

    ''' <summary>
    ''' Listeners run before the bars are synced and the control repaints, so a handler sees the new
    ''' offset while the bars still show the old one.
    ''' </summary>
    Protected Overridable Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        RaiseEvent Scroll(Me, se)

        AdjustFormScrollbars(True)
        Refresh()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        AdjustFormScrollbars(True)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)

        SendMouseWheel(e.Delta)
    End Sub

    Private _isPanning As Boolean
    Private _panStart As Point

    ''' <summary>
    ''' Panning starts at the screen position of the press; Refresh draws the indicator from
    ''' DrawScrollIndicator right away.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            _isPanning = True
            _panStart = Me.PointToScreen(e.Location)
            moveTimer.Interval = 10
            moveTimer.Enabled = True
            Me.Refresh()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

    End Sub

    ''' <summary>
    ''' Releasing any button ends panning, and the timer also stops itself if the flag is cleared.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        _isPanning = False
        moveTimer.Enabled = False
        MyBase.OnMouseUp(e)

    End Sub

    ''' <summary>
    ''' The parent must not be Nothing. The table keeps the control's original z-order index, so
    ''' docking order among siblings is preserved.
    ''' </summary>
    Public Shared Sub SetupContainer(ByVal control As CustomScrollableControl)


        Dim table As New TableLayoutPanel
        Dim vscroll As New CustomScrollbar
        Dim hscroll As New CustomScrollbar

        Dim parent = control.Parent
        ' The index is read before removal because GetChildIndex would fail once the control is
        ' gone.
        Dim idx As Integer = control.Parent.Controls.GetChildIndex(control)
        control.Parent.Controls.Remove(control)

        table.ColumnCount = 2
        table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        table.ColumnStyles.Add(New ColumnStyle)
        table.Controls.Add(hscroll, 1, 0)
        table.Controls.Add(control, 0, 0)
        table.Controls.Add(vscroll, 0, 1)
        table.Dock = DockStyle.Fill
        table.RowCount = 2
        table.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        table.RowStyles.Add(New RowStyle)

        ' The bar held in vscroll is made horizontal and bound as CustomHScroll, and hscroll the
        ' reverse; orientation, anchors and binding agree with each other, not with the variable
        ' names.
        vscroll.Orientation = ScrollOrientation.HorizontalScroll
        hscroll.Orientation = ScrollOrientation.VerticalScroll

        vscroll.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        hscroll.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right

        vscroll.Margin = Padding.Empty
        hscroll.Margin = Padding.Empty


        control.CustomHScroll = vscroll
        control.CustomVScroll = hscroll

        control.Dock = DockStyle.None
        control.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        control.Margin = Padding.Empty

        parent.Controls.Add(table)
        parent.Controls.SetChildIndex(table, idx)
    End Sub

    ''' <summary>
    ''' Works like a joystick: each tick adds the cursor's distance from the anchor to the offset,
    ''' so a cursor held 30 px right of the anchor scrolls 30 px every tick. The setter clamps the
    ''' result.
    ''' </summary>
    Private Sub moveTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles moveTimer.Tick
        If _isPanning Then
            Dim dist As Point = Control.MousePosition - CType(_panStart, Size)
            Me.AutoScrollPosition = New Point(0 - Me.AutoScrollPosition.X + dist.X, 0 - Me.AutoScrollPosition.Y + dist.Y)
        Else
            moveTimer.Enabled = False
        End If
    End Sub

    Public Sub SendMouseWheel(ByVal delta As Integer)
        ' Vertical scrolling wins whenever the content is taller than the view. Each 120-unit
        ' wheel notch moves the offset by 10 px per system scroll line, or by a full view size
        ' when that setting is below one; for example, delta 120 with 3 lines gives -30. A
        ' positive delta lowers the offset.
        If AutoScrollMinSize.Height > Me.Height Then
            ' Vertical scrolling
            AutoScrollPosition = New Point(0 - AutoScrollPosition.X, CInt((delta / 120 * (If(SystemInformation.MouseWheelScrollLines < 1, -Me.Height, SystemInformation.MouseWheelScrollLines * -10))) + (0 - AutoScrollPosition.Y)))
        ElseIf AutoScrollMinSize.Width > Me.Width Then
            ' Horizontal scrolling
            AutoScrollPosition = New Point(CInt((delta / 120 * (If(SystemInformation.MouseWheelScrollLines < 1, -Me.Width, SystemInformation.MouseWheelScrollLines * -10))) + (0 - AutoScrollPosition.X)), 0 - AutoScrollPosition.Y)
        End If

        AdjustFormScrollbars(True)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' While panning, draws a 40 px translucent circle with crossed double arrows, centred on the
    ''' anchor point converted back to client coordinates.
    ''' </summary>
    Protected Overridable Sub DrawScrollIndicator(ByVal gr As Graphics)
        If _isPanning Then
            Dim p As Point = PointToClient(_panStart)
            Dim r As Rectangle = New Rectangle(p.X - 20, p.Y - 20, 40, 40)
            gr.FillEllipse(New SolidBrush(Color.FromArgb(127, GalneRia.GraphiteStyle.GraphiteStyle.TextColor)), r)
            gr.DrawEllipse(New Pen(GalneRia.GraphiteStyle.GraphiteStyle.TextColor, 2), r)
            Dim p2 As New Pen(GalneRia.GraphiteStyle.GraphiteStyle.TextColor, 3)
            p2.StartCap = LineCap.ArrowAnchor
            p2.EndCap = LineCap.ArrowAnchor
            gr.DrawLine(p2, p.X, p.Y - 15, p.X, p.Y + 15)
            gr.DrawLine(p2, p.X - 15, p.Y, p.X + 15, p.Y)
        End If
    End Sub

End Class
