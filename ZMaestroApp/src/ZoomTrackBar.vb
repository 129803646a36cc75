' Draws a zoom slider and maps horizontal mouse position to an integer Value between Minimum and
' Maximum. Mouse down and move both use the same linear formula over a track that starts at _minX
' and spans Width minus _rightX. The Value setter clamps the result, and ValueChanged fires only
' when the clamped value actually differs. Painting uses the same geometry to place the thumb, the
' optional marker lines and the fill fraction given to GraphiteStyle.DrawSlider.
Imports GalneRia.GraphiteStyle

Public Class ZoomTrackBar
    Inherits Control

    Public Event ValueChanged As EventHandler

    Private _value As Integer = 100
    Private _max As Integer = 300
    Private _min As Integer = 4
    ''' <summary>
    ''' Track geometry in pixels: it starts at _minX and spans Width - _rightX. The zoom icon
    ''' occupies the space to its left.
    ''' </summary>
    Private _minX As Integer = 19
    Private _rightX As Integer = 26
    Private _drawLines As Boolean

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        ' Optimization for this particular kind of control.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.OptimizedDoubleBuffer Or _
                    ControlStyles.Opaque Or _
                    ControlStyles.ResizeRedraw Or _
                    ControlStyles.UserPaint, True)

    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            ' Capturing the mouse keeps move events arriving when a drag leaves the control;
            ' ZoomTrackBar_MouseUp releases it.
            Capture = True
            Dim previous As Integer = Value

            ' Linear map, clamped by the setter. Example: Width 126, X 69 gives 296 × (50 / 100) +
            ' 4 = 152.
            Value = CInt(((Maximum - Minimum) * ((e.X - _minX) / (Width - _rightX))) + Minimum)

            ' The value is compared after clamping, so clicks past either end of a slider already
            ' at its limit raise nothing.
            If previous <> Value Then
                RaiseEvent ValueChanged(Me, New EventArgs)
                Invalidate()
            End If
        End If

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim previous As Integer = Value
            Value = CInt(((Maximum - Minimum) * ((e.X - _minX) / (Width - _rightX))) + Minimum)

            If previous <> Value Then
                RaiseEvent ValueChanged(Me, New EventArgs)
            End If

        End If
        ' Repaints on every move, with or without a button held, so the hover state follows the
        ' pointer.
        Invalidate()
    End Sub

    Private Sub ZoomTrackBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' The whole form is refreshed on release so other controls redraw at the final zoom, not
        ' just this slider.
        FindForm().Refresh()
        Me.Capture = False
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        GraphiteStyle.DrawSquaredButton(e.Graphics, New Drawing.Rectangle(-1, -1, Width + 2, Height + 3), Windows.Forms.ButtonState.Normal)

        Dim r As Drawing.Rectangle = New Drawing.Rectangle(_minX, 0, Width - _rightX, Height)

        ' The 10-pixel thumb is centred on the same linear position that the mouse mapping
        ' produces.
        Dim newRect = New Drawing.Rectangle((CInt((r.Width / (Maximum - Minimum)) * (Value - Minimum)) + r.X - 5), 2, 10, Height - 4)
        Dim st As Windows.Forms.VisualStyles.TrackBarThumbState = New Windows.Forms.VisualStyles.TrackBarThumbState
        If Control.MouseButtons = Windows.Forms.MouseButtons.Left AndAlso Capture Then
            st = Windows.Forms.VisualStyles.TrackBarThumbState.Pressed
        ElseIf newRect.Contains(PointToClient(Control.MousePosition)) Then
            st = Windows.Forms.VisualStyles.TrackBarThumbState.Hot
        Else
            st = Windows.Forms.VisualStyles.TrackBarThumbState.Normal
        End If

        Using zoom As Drawing.Bitmap = My.Resources.Zoom
            GraphiteStyle.DrawImage(e.Graphics, zoom, New Drawing.Rectangle(4, CInt((Height / 2) - 6), zoom.Width, zoom.Height), True, True)
        End Using

        If DrawLines Then
            ' Marker values go through the same mapping as the thumb, so a line at 150 lines up
            ' with the thumb when Value is 150.
            For Each p As Double In New Double() {20, 40, 150, 250} 'the ticks that should be drawn as tho ther are important to the user
                Dim x As Integer = CInt(r.Width / (Maximum - Minimum) * (p - Minimum) + r.X)
                GraphiteStyle.DrawLine(e.Graphics, New Drawing.Point(x, 0), New Drawing.Point(x, Height))
            Next
        End If


        ' The fill fraction is a floating-point division, e.g. Value 100 gives 96 / 296 ≈ 0.32.
        GraphiteStyle.DrawSlider(e.Graphics, r, (Value - Minimum) / (Maximum - Minimum), True)

    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Invalidate()
    End Sub

    <System.ComponentModel.DefaultValue(100)> _
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values are clamped, not rejected. An equal value skips the assignment
            ' but still invalidates.
            If value <> _value Then
                If value > Maximum Then
                    _value = Maximum
                ElseIf value < Minimum Then
                    _value = Minimum
                Else
                    _value = value
                End If
            End If
            Invalidate()
        End Set
    End Property
    Public Property Maximum() As Integer
        Get
            Return _max
        End Get
        Set(ByVal value As Integer)
            ' Changing a bound neither re-clamps the current Value nor repaints.
            _max = value
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return _min
        End Get
        Set(ByVal value As Integer)
            _min = value

            ' Not invalidating- doesn't need to be updated.
        End Set
    End Property

    Property DrawLines() As Boolean
        Get
            Return _drawLines
        End Get
        Set(ByVal value As Boolean)
            _drawLines = value
        End Set
    End Property
  
    ''' <summary>
    ''' Refuses every drop onto the slider.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        drgevent.Effect = Windows.Forms.DragDropEffects.None
    End Sub
End Class
