' Draws a horizontal time ruler with a playhead and an optional loop region, and turns left-button
' mouse input into snapped positions. Mouse X is first shifted by the scroll offset and the left
' blank into timeline pixels. HandleTimeMovement divides that by UnitSize, snaps the result to
' TrackView.GetIncrement() and writes it to CurrentPosition, Project.LoopStart or
' Project.LoopLength. Which of the three it writes depends on the drag flags set in OnMouseDown.
' OnPaint reverses the mapping with two translate transforms and takes its bitmap variants from
' the fields prepared at construction.
Imports GalneRia.GraphiteStyle

Public Class TimeSlider
    ''' <summary>
    ''' The right edge starts as the same resource image and is mirrored horizontally in the
    ''' constructor, so the two loop markers face each other.
    ''' </summary>
    Private leftLoopEdge As Drawing.Bitmap = My.Resources.Edge
    Private rightLoopEdge As Drawing.Bitmap = My.Resources.Edge

    Private playhead As Drawing.Bitmap = My.Resources.Playhead
    ''' <summary>
    ''' Hover and pressed variants of the playhead are made once here, so OnPaint only has to choose
    ''' between three ready bitmaps.
    ''' </summary>
    Private playheadHover As Drawing.Bitmap = AlterLightness(My.Resources.Playhead, 0.85)
    Private playheadDown As Drawing.Bitmap = AlterLightness(My.Resources.Playhead, 1.5)

    ''' <summary>
    ''' Copies the bitmap onto a new one of equal size through ImageAttributes gamma correction; an
    ''' amount of 1.0 would leave the pixels unchanged. The caller owns the returned bitmap.
    ''' </summary>
    Private Shared Function AlterLightness(ByVal orig As Drawing.Bitmap, ByVal amount As Double) As Drawing.Bitmap
        Dim newBitmap As New Drawing.Bitmap(orig.Width, orig.Height)
        Using graphics As Drawing.Graphics = drawing.graphics.FromImage(newBitmap)
            Dim attributes As New Drawing.Imaging.imageAttributes
            attributes.SetGamma(CSng(amount))
            graphics.DrawImage(orig, New Drawing.Rectangle(Drawing.Point.Empty, newBitmap.Size), 0, 0, newBitmap.Width, newBitmap.Height, drawing.GraphicsUnit.Pixel, attributes)
        End Using
        Return newBitmap
    End Function

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.DoubleBuffered = True
        ' Optimization
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        ' Flips only the right-edge bitmap, in place; this must happen before the first paint.
        rightLoopEdge.RotateFlip(drawing.RotateFlipType.RotateNoneFlipX)
    End Sub

    Private _project As ZMaestro.DOM.Project
    <System.ComponentModel.Browsable(False)> _
    Public Property Project() As ZMaestro.DOM.Project
        Get
            Return _project
        End Get
        Set(ByVal value As ZMaestro.DOM.Project)
            _project = value
        End Set
    End Property

    Private _leftBlank As Integer
    ''' <summary>
    ''' The blanks are pixel margins at the left and right ends that the ruler does not use. Paint
    ''' clips them out, and mouse X is reduced by LeftBlank before any time mapping.
    ''' </summary>
    Public Property LeftBlank() As Integer
        Get
            Return _leftBlank
        End Get
        Set(ByVal value As Integer)
            _leftBlank = value
            Refresh()
        End Set
    End Property

    Private _rightBlank As Integer
    Public Property RightBlank() As Integer
        Get
            Return _rightBlank
        End Get
        Set(ByVal value As Integer)
            _rightBlank = value
            Refresh()
        End Set
    End Property

    Private _suffix As String
    Public Property Suffix() As String
        Get
            Return _suffix
        End Get
        Set(ByVal value As String)
            _suffix = value
            Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Added to each ruler label, so with the default of 1 the first unit reads "1" rather than
    ''' "0"; the setter does not repaint.
    ''' </summary>
    Private _startVal As Integer = 1
    Public Property StartValue() As Integer
        Get
            Return _startVal
        End Get
        Set(ByVal value As Integer)
            _startVal = value
        End Set
    End Property

    ''' <summary>
    ''' Set in OnMouseDown when the press lands on a loop edge and cleared in OnMouseUp; while
    ''' either is set, drags move the loop instead of the playhead.
    ''' </summary>
    Private _loopStartDragging As Boolean
    Private _loopEndDragging As Boolean


    Public Event PositionDragStart As EventHandler
    Public Event PositionDragEnd As EventHandler

    ''' <summary>
    ''' Horizontal scroll in pixels, applied as an extra translation after the left blank in both
    ''' painting and hit testing.
    ''' </summary>
    Private _offset As Integer
    Private _place As Double = 0
    Public Event PlacementChanged(ByVal sender As Object)

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Rebuilds the event args so X is in timeline pixels, the same space in which OnPaint
        ' draws.
        e = New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, e.X - _offset - _leftBlank, e.Y, e.Delta)
        If Project IsNot Nothing AndAlso Project.LoopEnabled Then
            ' Each edge's grab zone is half the control height wide and lies inside the loop.
            ' Example: UnitSize 40, LoopStart 2, Height 20 gives a start zone of X between 80 and
            ' 90 (both ends excluded).
            If e.X > Project.LoopStart * UnitSize AndAlso e.X < Project.LoopStart * UnitSize + Me.Height / 2 Then
                _loopStartDragging = True
                Me.Cursor = Cursors.SizeWE
            ElseIf e.X > (Project.LoopStart + Project.LoopLength) * UnitSize - Me.Height / 2 AndAlso e.X < (Project.LoopStart + Project.LoopLength) * UnitSize Then
                _loopEndDragging = True
                Me.Cursor = Cursors.SizeWE
            End If
        End If
        ' Playhead drag events fire only when no loop edge was grabbed; OnMouseUp repeats this
        ' test before clearing the flags.
        If Not _loopStartDragging AndAlso Not _loopEndDragging Then RaiseEvent PositionDragStart(Me, New EventArgs)

        HandleTimeMovement(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        ' The flags are still set here, so a loop-edge drag ends without raising PositionDragEnd;
        ' they are cleared only afterwards.
        If Not _loopEndDragging AndAlso Not _loopStartDragging Then RaiseEvent PositionDragEnd(Me, New EventArgs)
        _loopStartDragging = False
        _loopEndDragging = False
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        e = New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, e.X - _offset - _leftBlank, e.Y, e.Delta)
        HandleTimeMovement(e)
    End Sub
    ''' <summary>
    ''' Shared by mouse down and move; it expects X already shifted into timeline pixels.
    ''' </summary>
    Private Sub HandleTimeMovement(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Snaps to the nearest increment. Example: UnitSize 40, increment 0.25, X 53 gives 53
            ' / 10 = 5.3, rounded to 5, times 0.25 = 1.25.
            Dim newPos As Double = Math.Round(e.X / (UnitSize * Convert.ToDouble(TrackView.GetIncrement()))) * Convert.ToDouble(TrackView.GetIncrement())
            ' Positions left of time zero clamp to 0.
            newPos = If(newPos < 0, 0, newPos)
            If _loopStartDragging Then
                Project.LoopStart = newPos
            ElseIf _loopEndDragging Then
                ' An end before the loop start is ignored. An end equal to the start gives length
                ' 0, which OnPaint then raises to one increment.
                If Not newPos < Project.LoopStart Then
                    Project.LoopLength = newPos - Project.LoopStart
                End If
            Else
                CurrentPosition = newPos
            End If
        Else
            ' With no button held, only the cursor changes, using the same grab zones as
            ' OnMouseDown so the cursor shows where a press would grab an edge.
            If e.Button = Windows.Forms.MouseButtons.None AndAlso Project IsNot Nothing AndAlso Project.LoopEnabled Then
                If e.X > Project.LoopStart * UnitSize AndAlso e.X < Project.LoopStart * UnitSize + Me.Height / 2 Then
                    Me.Cursor = Cursors.SizeWE
                ElseIf e.X > (Project.LoopStart + Project.LoopLength) * UnitSize - Me.Height / 2 AndAlso e.X < (Project.LoopStart + Project.LoopLength) * UnitSize Then
                    Me.Cursor = Cursors.SizeWE
                Else
                    Me.Cursor = Cursors.Default
                End If
            Else
                Me.Cursor = Cursors.Default
            End If
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' Order matters: the border is drawn unclipped, then the clip and the left-blank translation
    ''' apply to the background, and the scroll translation applies to ticks, labels and loop. The
    ''' playhead is drawn last, with the clip reset.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Using borderPen As New Drawing.Pen(GraphiteStyle.LineColor)
            e.Graphics.DrawRectangle(borderPen, 0, 0, Width - 1, Height - 1)
        End Using

        e.Graphics.SetClip(New Drawing.Rectangle(_leftBlank, 0, Width - _leftBlank - _rightBlank, Height))
        e.Graphics.TranslateTransform(_leftBlank, 0)
        GraphiteStyle.DrawSquaredButton(e.Graphics, New Drawing.Rectangle(-1, -1, Width - _leftBlank - _rightBlank + 2, Height + 2), Windows.Forms.ButtonState.Normal)
        e.Graphics.TranslateTransform(_offset, 0)
        e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim sf As New Drawing.StringFormat(Drawing.StringFormatFlags.NoWrap)
        sf.lineAlignment = drawing.stringAlignment.Center
        sf.alignment = Drawing.StringAlignment.Near
        e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.None

        Dim val As Integer
        Dim u As Integer = CInt(UnitSize)


        ' The first major tick is the offset rounded toward zero to a multiple of u, e.g. offset
        ' -100 and u 40 give -80.
        val = _offset \ u * u

        Dim increm As Single = Convert.ToSingle(TrackView.GetIncrement())
        Dim f As New Drawing.Font(Drawing.SystemFonts.DefaultFont.Name, CSng(Height / 2.5), Drawing.FontStyle.Regular, GraphicsUnit.Pixel)


        Dim lastPos As Integer = Integer.MinValue
        Dim requiredSize As Integer = CInt(e.Graphics.MeasureString("00" & Suffix, f).Width)
        ' Each pass draws one whole unit: a 10-pixel major tick, minor ticks, and a label if there
        ' is room.
        Do While val < Width - _offset - _leftBlank - _rightBlank
            Dim k As Integer = 10
            GraphiteStyle.DrawLine(e.Graphics, New Drawing.Point(val, Height - k), New Drawing.Point(val, Height))


            ' Minor ticks fall at each increment inside the unit. An increment of 0.25 gives 1 /
            ' 0.25 - 1 = 3 ticks, 5 pixels high, at u/4 spacing.
            For i As Integer = 1 To Convert.ToInt32(Decimal.Divide(1, TrackView.GetIncrement())) - 1
                k = 5
                GraphiteStyle.DrawLine(e.Graphics, New Drawing.Point(CInt(val + i * increm * u), Height - k), New Drawing.Point(CInt(val + i * increm * u), Height))
            Next

            ' A label is drawn only if it starts more than the width of "00" plus Suffix past the
            ' previous label, so at small unit sizes labels are skipped.
            If val > lastPos + requiredSize Then
                ' Label is the unit index plus StartValue, e.g. val 80 with u 40 and StartValue 1
                ' reads "3" followed by Suffix.
                GraphiteStyle.DrawText(e.Graphics, val / u + StartValue & Suffix, f, New Drawing.Rectangle(val + 2, 0, 100, Height - 1), sf, True, True)
                lastPos = val + 2
            End If

            val += u
        Loop
        f.Dispose()
        If Project IsNot Nothing AndAlso Project.LoopEnabled Then
            'Schleifenkörper
            If Project.LoopLength < (1 / 16) Then
                Project.LoopLength = Convert.ToDouble(TrackView.GetIncrement())
            End If
            Dim loopRectStart As Integer = CInt(Project.LoopStart * u)
            Dim loopRectEnd As Integer = CInt((Project.LoopStart + Project.LoopLength) * u)
            ' The gradient runs from opaque to clear over at most 50 pixels or half the loop
            ' width. Example: a loop from 80 to 200 fades from 81 to 130.
            Dim clr As Drawing.Drawing2D.LinearGradientBrush = New Drawing.Drawing2D.LinearGradientBrush(New Drawing.Point(loopRectStart + 1, 0), New Drawing.Point(CInt(loopRectStart + Math.Min(50, (loopRectEnd - loopRectStart) / 2)), 0), Drawing.Color.FromArgb(200, GraphiteStyle.TextColor), Drawing.Color.FromArgb(0, GraphiteStyle.TextColor))
            ' TileFlipX mirrors the gradient on each repeat, so the band fades in and out along
            ' the loop rather than jumping back to opaque.
            clr.WrapMode = Drawing.Drawing2D.WrapMode.TileFlipX
            e.Graphics.FillRectangle(clr, loopRectStart + 1, 1, loopRectEnd - loopRectStart - 2, 3)
            clr.Dispose()
            GraphiteStyle.DrawImage(e.Graphics, leftLoopEdge, New Drawing.Rectangle(loopRectStart, 0, leftLoopEdge.Width, leftLoopEdge.Height), False, True)
            GraphiteStyle.DrawImage(e.Graphics, rightLoopEdge, New Drawing.Rectangle(loopRectEnd - rightLoopEdge.Width, 0, rightLoopEdge.Width, rightLoopEdge.Height), False, True)
        End If

        If Me.Enabled Then
            ' Clipping is dropped so the playhead can extend over the blanks; the scroll
            ' translation still applies.
            e.Graphics.ResetClip()
            ' The playhead image is placed 8 pixels left of the position's pixel and sits on the
            ' bottom edge.
            Dim playheadX As Integer = CInt(CurrentPosition * u) - 8
            Dim playheadRect As New Drawing.Rectangle(playheadX, Height - playhead.Height, playhead.Width, playhead.Height)
            Dim checkingBitmap As Drawing.Bitmap = playhead
            ' Pressed look only while the left button is held, no loop edge is being dragged, and
            ' this control has mouse capture.
            If Control.MouseButtons = Windows.Forms.MouseButtons.Left AndAlso Not (_loopStartDragging Or _loopEndDragging) AndAlso Me.Capture Then
                checkingBitmap = playheadDown
            ElseIf playheadRect.Contains(PointToClient(Control.MousePosition) + New Drawing.Size(-_leftBlank - _offset, 0)) Then
                checkingBitmap = playheadHover
            End If
            e.Graphics.DrawImage(checkingBitmap, playheadRect)
        End If


    End Sub

    Private Sub DrawAndFillPolygon(ByVal gr As Drawing.Graphics, ByVal br As Drawing.Brush, ByVal p As Drawing.Pen, ByVal pts As Drawing.Point())
        ' Filling first lets the outline stay visible on top of the fill.
        gr.FillPolygon(br, pts)
        gr.DrawPolygon(p, pts)
    End Sub


    Public Property ScrolledOffset() As Integer
        Get
            Return _offset
        End Get
        Set(ByVal value As Integer)
            _offset = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Position in units, where one unit spans UnitSize pixels.
    ''' </summary>
    Public Property CurrentPosition() As Double
        Get
            Return _place
        End Get
        Set(ByVal value As Double)
            Dim oldPos As Double = _place
            _place = value

            Refresh()
            ' Raised on every assignment, even one that leaves the value unchanged, after the
            ' repaint.
            RaiseEvent PlacementChanged(Me)
        End Set
    End Property

    ''' <summary>
    ''' Setting the effect to None refuses all drag-and-drop onto the ruler.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        drgevent.Effect = Windows.Forms.DragDropEffects.None
    End Sub

    Private _showPart As Boolean
    Property ShowPart() As Boolean
        Get
            Return _showPart
        End Get
        Set(ByVal value As Boolean)
            _showPart = value
            Refresh()
        End Set
    End Property

    Private _partColor As Drawing.Color
    Property PartColor() As Drawing.Color
        Get
            Return _partColor
        End Get
        Set(ByVal value As Drawing.Color)
            _partColor = value
        End Set
    End Property

    Private _partLength As Double = 1
    Property PartLength() As Double
        Get
            Return _partLength
        End Get
        Set(ByVal value As Double)
            _partLength = value
        End Set
    End Property

    Private _unitSize As Double
    Property UnitSize() As Double
        Get
            ' While UseGlobalMeasureSize is true (the default), the application setting wins and
            ' values stored through the setter are not used.
            If UseGlobalMeasureSize Then
                Return My.Settings.MeasureSize
            End If
            Return _unitSize
        End Get
        Set(ByVal value As Double)
            _unitSize = value
        End Set
    End Property
    Private _partName As String
    Property PartName() As String
        Get
            Return _partName
        End Get
        Set(ByVal value As String)
            _partName = value
        End Set
    End Property

    Private _useGlobalMeasureSize As Boolean = True
    Property UseGlobalMeasureSize() As Boolean
        Get
            Return _useGlobalMeasureSize
        End Get
        Set(ByVal value As Boolean)
            _useGlobalMeasureSize = value
        End Set
    End Property
End Class
