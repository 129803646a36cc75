' A horizontal slider control that keeps an Integer Value clamped to Minimum..Maximum and paints
' itself through GraphiteStyle. Pressing and dragging the left button maps the pointer's X across
' the area between the _minX and _rightX margins onto the value range. ValueChanged is raised only
' when that changes the value. OnPaint draws the slider over the same area, so the mouse mapping
' and the painting must use the same margins.
Imports System.Drawing, System.Drawing.Drawing2D
Public Class GraphiteTrackBar
    Inherits Control

    Public Event ValueChanged As EventHandler

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            ' Capturing keeps move events arriving while a drag leaves the control.
            Me.Capture = True
            Dim oldValue As Integer = Me.Value
            ' With Width 112, both margins 6, Minimum 4 and Maximum 300, X 56 gives 50/100 = 0.5,
            ' so the value is 296 * 0.5 + 4 = 152; clicks in the margins produce out-of-range
            ' values, which the Value setter pins.
            Me.Value = CInt(((Me.Maximum - Me.Minimum) * ((CDbl(e.X - _minX)) / (Me.Width - _rightX - _minX))) + Me.Minimum)
            If oldValue <> Me.Value Then
                RaiseEvent ValueChanged(Me, New EventArgs)
                Me.Refresh()
            End If
        End If
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = MouseButtons.Left Then
            Dim oldValue As Integer = Me.Value
            Me.Value = CInt(((Me.Maximum - Me.Minimum) * ((CDbl(e.X - _minX)) / (Me.Width - _rightX - _minX))) + Me.Minimum)
            If oldValue <> Me.Value Then RaiseEvent ValueChanged(Me, New EventArgs)
        End If
        Me.Refresh()
    End Sub

    Private Sub GraphiteTrackBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Repaints the whole form on release, then ends the capture.
        Me.FindForm.Refresh()
        Me.Capture = False
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The rectangle reaches one pixel past each edge, so DrawSquaredButton's outer ring lies
        ' outside the control and only the outline and fill show.
        Dim r As New Rectangle(-1, -1, Me.Width + 2, Me.Height + 2)
        GraphiteStyle.DrawSquaredButton(e.Graphics, r, If(Me.Enabled, ButtonState.Normal, ButtonState.Inactive))

        r = New Rectangle(_minX, 0, Width - _rightX - _minX, Height)
        ' (Value - Minimum) / (Maximum - Minimum) is the 0..1 fraction that DrawSlider expects for
        ' its thumb position.
        GraphiteStyle.DrawSlider(e.Graphics, r, CDbl((Me.Value - Me.Minimum)) / (Me.Maximum - Me.Minimum), Me.Enabled)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Me.Refresh()
    End Sub

    Private _value As Integer = 100
    Private _max As Integer = 300
    Private _min As Integer = 4

    ''' <summary>
    ''' The setter raises no ValueChanged, so only the mouse handlers report changes.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            ' Values beyond either end are pinned, for example 500 becomes 300 with the default
            ' Maximum.
            If value > Me.Maximum Then
                _value = Me.Maximum
            ElseIf value < Me.Minimum Then
                _value = Me.Minimum
            Else
                _value = value
            End If
            Me.Refresh()
        End Set
    End Property
    Public Property Maximum() As Integer
        Get
            Return _max
        End Get
        Set(ByVal value As Integer)
            _max = value
            Me.Refresh()
        End Set
    End Property
    Public Property Minimum() As Integer
        Get
            Return _min
        End Get
        Set(ByVal value As Integer)
            _min = value
            Me.Refresh()
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Opaque together with UserPaint and AllPaintingInWmPaint skips the background erase
        ' because OnPaint draws its own background, and double buffering keeps drags from
        ' flickering.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque Or _
            ControlStyles.OptimizedDoubleBuffer, True)
    End Sub
    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        ' Reports no allowed effect, so drops are refused.
        drgevent.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' Pixel margins to the left and right of the track, shared by the mouse mapping and OnPaint.
    ''' </summary>
    Private _minX As Integer = 6
    Private _rightX As Integer = 6
End Class
