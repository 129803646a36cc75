Partial Module TransistorDigits

    ''' <summary>
    ''' Draws one seven-segment digit on the 12-wide, 15-high design grid, scaled to height.
    ''' Segments that are off show faintly. A digit of -1 lights only the middle segment, a minus
    ''' sign. The dot sits at the bottom right, past the digit.
    ''' </summary>
    Private Sub DrawDigit(ByVal g As Graphics, ByVal digit As Short, ByVal pos As Point, ByVal dot As Boolean, ByVal height As Single)
        Dim width As Single = height * 12 / 15
        Dim onBrush As New SolidBrush(GalneRia.GraphiteStyle.GraphiteStyle.TextColor)
        Dim offBrush As New SolidBrush(Color.FromArgb(30, GalneRia.GraphiteStyle.GraphiteStyle.TextColor))

        ' Each segment is a six-sided bar given by its two end points on the grid.
        Dim segments As Single()() = {
            New Single() {2, 1, 10, 1},
            New Single() {11, 2, 11, 7},
            New Single() {11, 8, 11, 13},
            New Single() {2, 14, 10, 14},
            New Single() {1, 8, 1, 13},
            New Single() {1, 2, 1, 7},
            New Single() {2, 7.5, 10, 7.5}}
        Dim lit() As Boolean = {
            IsNumberAvailable(digit, 0, 2, 3, 5, 6, 7, 8, 9),
            IsNumberAvailable(digit, 0, 1, 2, 3, 4, 7, 8, 9),
            IsNumberAvailable(digit, 0, 1, 3, 4, 5, 6, 7, 8, 9),
            IsNumberAvailable(digit, 0, 2, 3, 5, 6, 8, 9),
            IsNumberAvailable(digit, 0, 2, 6, 8),
            IsNumberAvailable(digit, 0, 4, 5, 6, 8, 9),
            IsNumberAvailable(digit, -1, 2, 3, 4, 5, 6, 8, 9)}

        For i As Integer = 0 To segments.Length - 1
            Dim s() As Single = segments(i)
            Dim pts() As PointF
            If s(1) = s(3) Then
                pts = {New PointF(s(0), s(1)), New PointF(s(0) + 1, s(1) - 1), New PointF(s(2) - 1, s(1) - 1),
                       New PointF(s(2), s(1)), New PointF(s(2) - 1, s(1) + 1), New PointF(s(0) + 1, s(1) + 1)}
            Else
                pts = {New PointF(s(0), s(1)), New PointF(s(0) + 1, s(1) + 1), New PointF(s(0) + 1, s(3) - 1),
                       New PointF(s(0), s(3)), New PointF(s(0) - 1, s(3) - 1), New PointF(s(0) - 1, s(1) + 1)}
            End If
            For j As Integer = 0 To pts.Length - 1
                pts(j) = New PointF(pos.X + GetX(pts(j).X, width), pos.Y + GetY(pts(j).Y, height))
            Next
            g.FillPolygon(If(lit(i), onBrush, offBrush), pts)
        Next

        If dot Then
            g.FillRectangle(onBrush, pos.X + GetX(12.5, width), pos.Y + GetY(13, height), GetX(1.5, width), GetY(1.5, height))
        End If

        onBrush.Dispose()
        offBrush.Dispose()
    End Sub

End Module
