' Edits a ColorBlend shown as a horizontal gradient bar with a triangle marker over each stop.
' FastPaint draws a checkerboard, the gradient and the markers from Blend. The mouse handlers edit
' Blend's Colors and Positions arrays by copying them into lists, changing the lists and copying
' them back. A press on a marker selects it; on an inner stop, a left press starts a drag and a
' right press deletes it. A press between two stops inserts a new stop and starts dragging it.
' _isDragging links the three mouse handlers, and _selectedIndex names the stop being moved.
Imports System.Drawing.Drawing2D
Imports GalneRia.GraphiteStyle.GraphiteStyle

Public Class SpectrumGradientEditor
    Inherits FastDrawControl

    Private _blend As ColorBlend

    Private _marginThickness As Integer = 4
    ''' <summary>
    ''' Pixel inset on every side of the gradient. It also sets each marker's width (2 × margin) and
    ''' the width of its hit zone. Setting it redraws.
    ''' </summary>
    Public Property MarginThickness() As Integer
        Get
            Return _marginThickness
        End Get
        Set(ByVal value As Integer)
            _marginThickness = value
            FastRefresh()
        End Set
    End Property

    ''' <summary>
    ''' The assigned ColorBlend is held by reference, not copied, so the mouse handlers' array
    ''' replacements are visible to the caller's object. Setting it redraws.
    ''' </summary>
    Public Property Blend() As ColorBlend
        Get
            Return _blend
        End Get
        Set(ByVal value As ColorBlend)
            _blend = value
            FastRefresh()
        End Set
    End Property
    Private _selectedIndex As Integer = 0
    ''' <summary>
    ''' No range check is made: FastPaint fills whichever marker's index equals this value. Every
    ''' assignment redraws and raises SelectedIndexChanged, even when the value is unchanged.
    ''' </summary>
    Public Property SelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
            FastRefresh()
            RaiseEvent SelectedIndexChanged(Me, New EventArgs)
        End Set
    End Property

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        ' Default stops are white at 0, black at 0.5 and red at 1. The field is set directly, so
        ' nothing is redrawn during construction.
        _blend = New ColorBlend(3)
        Blend.Colors(0) = Color.White
        Blend.Colors(1) = Color.Black
        Blend.Colors(2) = Color.Red
        Blend.Positions(0) = 0
        Blend.Positions(1) = 0.5
        Blend.Positions(2) = 1

    End Sub

    Protected Overrides Sub FastPaint(ByVal gr As System.Drawing.Graphics)
        gr.Clear(BackColor)
        gr.SmoothingMode = SmoothingMode.HighQuality
        Dim bottomgradientbrush As LinearGradientBrush
        Dim outlinepen As New Pen(LineColor)
        Using checkerbrush As New HatchBrush(HatchStyle.LargeCheckerBoard, Color.White, Color.Gray)
            ' The checkerboard lies under the gradient so that stops with partial alpha show
            ' through.
            gr.FillRectangle(checkerbrush, New Rectangle(MarginThickness, MarginThickness, Width - 2 * MarginThickness - 1, Height - 2 * MarginThickness - 1))
        End Using
        bottomgradientbrush = New LinearGradientBrush(New Point(MarginThickness, 0), New Point(Width - MarginThickness, 0), Color.White, Color.Black)
        ' InterpolationColors replaces the brush's two constructor colours with all stops in
        ' Blend. They are spread from MarginThickness to Width − MarginThickness.
        bottomgradientbrush.InterpolationColors = Blend
        gr.FillRectangle(bottomgradientbrush, New Rectangle(MarginThickness, MarginThickness, Width - (2 * MarginThickness), Height - (2 * MarginThickness)))
        gr.DrawLine(outlinepen, 0, MarginThickness, Width, MarginThickness)
        gr.DrawLine(outlinepen, 0, Height - MarginThickness, Width, Height - MarginThickness)
        gr.DrawLine(outlinepen, MarginThickness, 0, MarginThickness, Height)
        gr.DrawLine(outlinepen, Width - MarginThickness, 0, Width - MarginThickness, Height)


        ' Each stop gets a downward triangle whose left edge is at Positions(i) × inner width. It
        ' is 2 × margin wide and hangs from y = margin to 2.1 × margin. With Width 208 and margin
        ' 4, a stop at 0.5 spans x 100 to 108.
        For i As Integer = 0 To Blend.Positions.Length - 1
            DrawAndFillPolygon(gr, outlinepen, If(_selectedIndex = i, Brushes.Black, Brushes.White), _
                {New PointF(Blend.Positions(i) * (Width - (2 * MarginThickness)), MarginThickness), _
                       New PointF(Blend.Positions(i) * (Width - (2 * MarginThickness)) + 2 * MarginThickness, MarginThickness), _
                       New PointF(Blend.Positions(i) * (Width - (2 * MarginThickness)) + MarginThickness, 2.1 * MarginThickness)})
        Next
        bottomgradientbrush.Dispose()
        outlinepen.Dispose()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.X > MarginThickness AndAlso e.X < Width - MarginThickness Then
            If e.Button = System.Windows.Forms.MouseButtons.Left OrElse e.Button = System.Windows.Forms.MouseButtons.Right Then
                Dim removed As Boolean = False
                For i As Integer = 0 To Blend.Positions.Length - 1
                    ' The hit zone matches the marker's drawn width. Stops are tested from the
                    ' left, so where zones overlap the lower index wins.
                    If e.X >= (Blend.Positions(i) * (Width - (2 * MarginThickness))) _
                         AndAlso e.X <= (Blend.Positions(i) * (Width - (2 * MarginThickness)) + (2 * MarginThickness)) Then


                        SelectedIndex = i
                        ' The first and last stops can be selected but not dragged or removed, so
                        ' positions 0 and 1 stay at the ends.
                        If i > 0 AndAlso i < Blend.Positions.Length - 1 Then
                            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                                _isDragging = True
                            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                                ' Right-click deletes the inner stop. SelectedIndex keeps its
                                ' number, so it now points at the stop that followed.
                                Dim Colors As List(Of Drawing.Color) = New List(Of Drawing.Color)
                                Dim Pos As List(Of Single) = New List(Of Single)
                                Colors.AddRange(Blend.Colors)
                                Pos.AddRange(Blend.Positions)

                                Colors.RemoveAt(_selectedIndex)
                                Pos.RemoveAt(_selectedIndex)

                                ReDim Blend.Colors(Colors.Count - 1)
                                ReDim Blend.Positions(Pos.Count - 1)
                                Pos.CopyTo(Blend.Positions)
                                Colors.CopyTo(Blend.Colors)
                            End If
                        End If
                        ' This is set for any marker hit, even a plain selection, so a press on a
                        ' marker never also adds a stop.
                        removed = True
                        Exit For
                    End If
                Next
                If removed = False Then
                    Dim Colors As List(Of Drawing.Color) = New List(Of Drawing.Color)
                    Dim Pos As List(Of Single) = New List(Of Single)
                    Colors.AddRange(Blend.Colors)
                    Pos.AddRange(Blend.Positions)
                    ' Maps x into 0–1 across the inner width. With Width 208 and margin 4, x = 64
                    ' gives 60 / 200 = 0.3.
                    Dim val As Double = (e.X - MarginThickness) / (Width - (2 * MarginThickness))
                    val = Math.Max(0, Math.Min(1, val))
                    For i As Integer = 1 To Pos.Count - 1
                        ' A stop is inserted only strictly between two neighbours. With stops 0,
                        ' 0.5, 1 and val 0.3, i = 1 and positions become 0, 0.3, 0.5, 1. Colors(i)
                        ' is read before the insert, so the new stop copies its right neighbour's
                        ' colour: white, black, black, red.
                        If val < Pos(i) AndAlso val > Pos(i - 1) Then
                            ReDim Blend.Colors(Colors.Count)
                            ReDim Blend.Positions(Pos.Count)
                            Pos.Insert(i, val)
                            Colors.Insert(i, Colors(i))
                            Pos.CopyTo(Blend.Positions)
                            Colors.CopyTo(Blend.Colors)
                            _isDragging = True
                            SelectedIndex = i
                            Exit For
                        End If

                    Next
                End If
            End If
        End If

        FastRefresh()


    End Sub
    Private _isDragging As Boolean = False
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If _isDragging Then
            ' Dragging removes the selected stop and reinserts it at the pointer's position among
            ' the others, so it can pass its neighbours while positions stay ascending. Its colour
            ' is read from Blend, which is still unchanged at this point. If the position fits no
            ' gap, Blend stays as it was.
            Dim Colors As List(Of Drawing.Color) = New List(Of Drawing.Color)
            Dim Pos As List(Of Single) = New List(Of Single)
            Colors.AddRange(Blend.Colors)
            Pos.AddRange(Blend.Positions)
            Colors.RemoveAt(_selectedIndex)
            Pos.RemoveAt(_selectedIndex)
            Dim Val As Double = (e.X - MarginThickness) / (Width - (2 * MarginThickness))
            Val = Math.Max(0, Math.Min(1, Val))
            For i As Integer = 1 To Pos.Count - 1
                If Val < Pos(i) AndAlso Val > Pos(i - 1) Then
                    Pos.Insert(i, Val)
                    Colors.Insert(i, Blend.Colors(_selectedIndex))

                    ReDim Blend.Colors(Colors.Count - 1)
                    ReDim Blend.Positions(Pos.Count)
                    ReDim Blend.Positions(Pos.Count - 1)

                    Pos.CopyTo(Blend.Positions)
                    Colors.CopyTo(Blend.Colors)

                    ' The stop's index changes when it passes a neighbour, so the selection
                    ' follows it. The setter's redraw shows the move.
                    SelectedIndex = i
                    Exit For
                End If
            Next
        End If


    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        _isDragging = False
    End Sub

    Private Sub DrawAndFillPolygon(ByVal gr As Graphics, ByVal p As Pen, ByVal b As Brush, ByVal points() As PointF)
        gr.FillPolygon(b, points)
        gr.DrawPolygon(p, points)
    End Sub


End Class
