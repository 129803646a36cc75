' Custom-painted GraphiteStyle button that works as a push button or, with CheckOnClick, as a
' toggle. OnPaint works out the visual state on every paint from Enabled, Checked, mouse capture
' with the left button, and whether the cursor is over the control. The mouse handlers therefore
' only call Refresh to keep the look current. HorizontalType picks rounded, squared or
' half-and-half frames and can push edges past the client area so neighbouring buttons read as one
' strip. Any Image is centred on top.
Imports GalneRia.GraphiteStyle

Public Class ControlButton
    Inherits System.Windows.Forms.Control

    Private _image As Image
    Private _checked As Boolean
    ''' <summary>
    ''' Defaults to True, so an assigned image goes through GraphiteStyle.DrawImage unless this is
    ''' cleared. The setter does not refresh, so a change shows on the next repaint.
    ''' </summary>
    Private _monochrome As Boolean = True
    Private _checkOnClick As Boolean
    Private _horType As HorizontalControlType

    Public Property Monochrome() As Boolean
        Get
            Return _monochrome
        End Get
        Set(ByVal value As Boolean)
            _monochrome = value
        End Set
    End Property
    Sub New()
        ' With AllowDrop set, a drag over the button reaches OnDragEnter, which sets
        ' DragDropEffects.None, so the cursor shows that nothing can be dropped here.
        AllowDrop = True
        SetStyle(
                ControlStyles.ResizeRedraw Or
                ControlStyles.OptimizedDoubleBuffer Or
                ControlStyles.SupportsTransparentBackColor _
                , True)
        ' With StandardDoubleClick off, a fast second click raises Click instead of DoubleClick,
        ' so a toggle flips on every click.
        SetStyle(ControlStyles.StandardDoubleClick, False)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        drgevent.Effect = DragDropEffects.None
    End Sub


    Private Sub ControlButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Only toggle buttons change state here; a plain button's pushed look comes from mouse
        ' capture in OnPaint.
        If CheckOnClick Then
            Checked = Not Checked
            Refresh()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim hot As Boolean = Capture And MouseButtons = Windows.Forms.MouseButtons.Left
        Dim x1, x2 As Single
        Dim y1 As Single = 0
        Dim y2 As Single = Me.Height
        Dim state As ButtonState = ButtonState.Normal
        Dim clipper As Single

        ' The order sets precedence: disabled beats checked, checked or a held left button gives
        ' Pushed, and hovering gives Flat. MousePosition is in screen coordinates, so the client
        ' rectangle is converted with RectangleToScreen before the test.
        If Not Me.Enabled Then
            state = ButtonState.Inactive
        ElseIf Checked OrElse (Capture AndAlso MouseButtons = MouseButtons.Left) Then
            state = ButtonState.Pushed
        ElseIf Me.RectangleToScreen(Me.ClientRectangle).Contains(Control.MousePosition) Then
            state = ButtonState.Flat
        End If

        ' Left, Right and Middle push the rectangle past one or both side edges, so that side's
        ' border falls outside the client area. Example: width 40 with Left gives LTRB(-1, 0, 40,
        ' height).
        clipper = 2
        Select Case HorizontalType
            Case HorizontalControlType.[Single]
                x1 = 0
                x2 = Me.Width
            Case HorizontalControlType.Left
                x1 = -clipper + 1
                x2 = Me.Width
            Case HorizontalControlType.Right
                x1 = 0
                x2 = Me.Width + clipper
            Case HorizontalControlType.Middle
                x1 = -clipper + 1
                x2 = Me.Width + clipper
        End Select

        ' Single and Middle draw one frame over the whole rectangle; Popup draws nothing in the
        ' Normal state, leaving only the image.
        If HorizontalType = HorizontalControlType.[Single] Then
            GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
        ElseIf HorizontalType = HorizontalControlType.Popup Then
            ' A popup button shows its frame only while hovered, pressed or disabled.
            If state <> ButtonState.Normal Then GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(e.Graphics, ClientRectangle, state)
        ElseIf HorizontalType = HorizontalControlType.Middle Then
            GalneRia.GraphiteStyle.GraphiteStyle.DrawSquaredButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
        Else
            ' Left and Right paint each half through its own clip. For Right the left half gets
            ' the rounded DrawButton and the right half the squared one; Left is the reverse. The
            ' saved clip is restored before the second SetClip, because Intersect would otherwise
            ' combine with the first half and leave nothing to paint.
            Dim clip As Region = e.Graphics.Clip
            e.Graphics.SetClip(New Rectangle(0, 0, Width \ 2, Height), Drawing2D.CombineMode.Intersect)
            If HorizontalType = HorizontalControlType.Right Then
                GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
            Else
                GalneRia.GraphiteStyle.GraphiteStyle.DrawSquaredButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
            End If
            e.Graphics.Clip = clip

            e.Graphics.SetClip(New Rectangle(Width \ 2, 0, Width \ 2, Height), Drawing2D.CombineMode.Intersect)
            If HorizontalType = HorizontalControlType.Right Then
                GalneRia.GraphiteStyle.GraphiteStyle.DrawSquaredButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
            Else
                GalneRia.GraphiteStyle.GraphiteStyle.DrawButton(e.Graphics, Rectangle.FromLTRB(CInt(x1), CInt(y1), CInt(x2), CInt(y2)), state)
            End If
            e.Graphics.Clip = clip
        End If

        If Me.Image IsNot Nothing Then
            ' Centres the image at its natural size. Example: width 40, height 24 and a 16×16
            ' image give a rectangle at (12, 4).
            Dim r As New Rectangle(CInt(Me.Width / 2 - Me.Image.Width / 2), CInt(Me.Height / 2 - Me.Image.Height / 2), Me.Image.Width, Me.Image.Height)
            If Monochrome Then
                GalneRia.GraphiteStyle.GraphiteStyle.DrawImage(e.Graphics, Image, r, True, True)
            Else
                ' Graphics.DrawImage keeps the image's own colours.
                e.Graphics.DrawImage(Image, r)
            End If
        End If
    End Sub

    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            ' Refresh paints synchronously, so a change of Checked from code shows at once.
            _checked = value
            Refresh()
        End Set
    End Property

    Public Property CheckOnClick() As Boolean
        Get
            Return _checkOnClick
        End Get
        Set(ByVal value As Boolean)
            _checkOnClick = value
        End Set
    End Property

    ''' <summary>
    ''' Handles both MouseDown and MouseUp: OnPaint reads Capture and MouseButtons, so repainting on
    ''' each edge shows and clears the pushed look.
    ''' </summary>
    Private Sub ControlButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, Me.MouseUp
        Refresh()
    End Sub


    Public Property HorizontalType() As GalneRia.GraphiteStyle.HorizontalControlType
        Get
            Return _horType
        End Get
        Set(ByVal value As GalneRia.GraphiteStyle.HorizontalControlType)
            _horType = value
        End Set
    End Property

    ''' <summary>
    ''' Handles MouseEnter as well as MouseLeave, so the Flat hover look appears and disappears;
    ''' hover is not re-checked while the mouse moves inside the control.
    ''' </summary>
    Private Sub ControlButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave, Me.MouseEnter
        Refresh()
    End Sub
End Class
