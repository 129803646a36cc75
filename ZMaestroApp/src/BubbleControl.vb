Imports ZPixel
Imports GalneRia.GraphiteStyle.GraphiteStyle

Public Class BubbleControl
    Inherits LayeredForm

    Private Const WS_EX_NOACTIVATE As Integer = 134217728
    Private Const WM_MOUSEACTIVATE As Integer = 33
    Private Const MA_NOACTIVATE As Integer = 3

    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' Field initializers run after MyBase.New, so BubbleOriginX and BubbleOriginY are still Near
    ''' when UpdateImage renders at the end. The 1x1 bitmap only fills Image until that render
    ''' replaces it. Overrides of ContentSize and OnPaint are called from here before a subclass
    ''' constructor body has run.
    ''' </summary>
    Public Sub New(ByVal clickThrough As Boolean)
        MyBase.New(clickThrough)

        Image = New Bitmap(1, 1)

        ShowInTaskbar = False
        TopMost = True
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent

        UpdateImage()
    End Sub

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' This works together with the WS_EX_NOACTIVATE style added in CreateParams and the
    ''' WM_MOUSEACTIVATE answer in WndProc, so the bubble takes activation neither when shown nor
    ''' when clicked.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Answering WM_MOUSEACTIVATE with MA_NOACTIVATE, and not passing it on, tells Windows not to
    ''' activate the window on a click. Every other message goes to the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_MOUSEACTIVATE
                m.Result = CType(MA_NOACTIVATE, IntPtr)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Only MainBounds and UpdateImage read these, so changing them after construction shows
    ''' nothing until UpdateImage runs again.
    ''' </summary>
    Public Property BubbleOriginX As StringAlignment = StringAlignment.Near
    Public Property BubbleOriginY As StringAlignment = StringAlignment.Near

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
    End Sub

    ''' <summary>
    ''' UpdateImage calls this with a Graphics over the content bitmap and a clip rectangle covering
    ''' all of it. The half-transparent ellipse therefore fills the content area, and the text wraps
    ''' to its width starting at the top.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Using ellipseBrush As New SolidBrush(Color.FromArgb(127, Color.Red))
            e.Graphics.FillEllipse(ellipseBrush, e.ClipRectangle)
        End Using

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Using textBrush As New SolidBrush(TextColor), textFormat As New StringFormat With {.LineAlignment = StringAlignment.Near}
            e.Graphics.DrawString("This is a big test string that is meant to fill the entire bubble's width and wrap at least once. If only all of the strings I used were this big...", SystemFonts.DefaultFont, textBrush, e.ClipRectangle, textFormat)
        End Using
    End Sub

    ''' <summary>
    ''' ContentSize sets the bubble size that MainBounds uses. UpdateImage still draws into a fixed
    ''' 300x300 bitmap, so any part of MainBounds beyond that is cut off.
    ''' </summary>
    Protected Overridable ReadOnly Property ContentSize As Size
        Get
            Return New Size(300, 300)
        End Get
    End Property

    ''' <summary>
    ''' Width and height are passed to FromLTRB as right and bottom, and five pixels are kept free
    ''' on the pointer's side. With 300x300, Near vertical gives (0,5)-(300,300) and Far vertical
    ''' gives (0,0)-(300,295). Center vertical with Far horizontal gives (0,0)-(295,300), and Center
    ''' with Center keeps nothing free.
    ''' </summary>
    Protected ReadOnly Property MainBounds As Rectangle
        Get
            Dim content As Size = ContentSize
            Dim bubbleWidth As Integer = content.Width
            Dim bubbleHeight As Integer = content.Height
            Dim bubbleLeft As Integer = 0
            Dim bubbleTop As Integer = 0
            Select Case BubbleOriginY
                Case StringAlignment.Near
                    bubbleTop += 5
                Case StringAlignment.Center
                    Select Case BubbleOriginX
                        Case StringAlignment.Near
                            bubbleLeft += 5
                        Case StringAlignment.Far
                            bubbleWidth -= 5
                    End Select
                Case StringAlignment.Far
                    bubbleHeight -= 5
            End Select

            Return Rectangle.FromLTRB(bubbleLeft, bubbleTop, bubbleWidth, bubbleHeight)
        End Get
    End Property

    Protected Sub UpdateImage()
        Dim result As Bitmap = New Bitmap(300, 300)

        Using g As Graphics = Graphics.FromImage(result)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Dim bubbleBounds As Rectangle = Me.MainBounds
            ' The 6-pixel inset leaves room for the 5-pixel border pen, which straddles the path.
            ' For example, (0,5)-(300,300) becomes (6,11)-(294,294).
            bubbleBounds.Inflate(-6, -6)
            Dim gp As Drawing2D.GraphicsPath = GraphicsUtils.GetRoundedRect(bubbleBounds, 10.0F)
            ' This brush is not in a Using block because the pointer triangles below also fill
            ' with it. It is disposed by hand once they are drawn.
            Dim borderBrush As New SolidBrush(GetColor(-0.2))
            Using fillBrush As New SolidBrush(Color.FromArgb(200, GetColor(0.0))), borderPen As New Pen(borderBrush, 5)
                g.FillPath(fillBrush, gp)
                g.DrawPath(borderPen, gp)
            End Using

            Dim originPoint As Point
            ' HORIZONTAL ORIGIN POINT
            Select Case BubbleOriginX
                Case StringAlignment.Near
                    ' Left edge of the origin point = left edge of bubble.
                    originPoint.X = bubbleBounds.Left
                Case StringAlignment.Center
                    ' The Double average is converted implicitly to Integer, e.g. (6 + 294) / 2.0
                    ' gives 150.
                    originPoint.X = (bubbleBounds.Left + bubbleBounds.Right) / 2.0
                Case StringAlignment.Far
                    originPoint.X = bubbleBounds.Right
            End Select

            ' VERTICAL ORIGIN POINT
            Select Case BubbleOriginY
                ' A triangle is drawn only for Near and Far, with its tip 10 pixels beyond the
                ' edge. For example, a top of 11 puts the tip at 1, inside the 5 + 6 pixels
                ' reserved above, and a bottom of 289 puts it at 299, still inside the bitmap.
                ' With Center no triangle is drawn, and the X worked out above goes unused.
                Case StringAlignment.Near
                    originPoint.Y = bubbleBounds.Top
                    g.FillPolygon(borderBrush, {originPoint + New Size(10, 0), originPoint + New Size(-10, 0), originPoint + New Size(0, -10)})
                Case StringAlignment.Center
                    originPoint.Y = (bubbleBounds.Top + bubbleBounds.Bottom) / 2.0
                Case StringAlignment.Far
                    originPoint.Y = bubbleBounds.Bottom
                    g.FillPolygon(borderBrush, {originPoint + New Size(10, 0), originPoint + New Size(-10, 0), originPoint + New Size(0, 10)})
            End Select
            borderBrush.Dispose()
            gp.Dispose()

            ' A further 20-pixel margin gives the content rectangle, e.g. (6,11)-(294,294) becomes
            ' (26,31)-(274,274), which is 248 by 243. If MainBounds is 52 pixels or less in either
            ' direction, the size is zero or negative and the Bitmap constructor throws.
            bubbleBounds.Inflate(-20, -20)
            Using contentImage As Bitmap = New Bitmap(bubbleBounds.Width, bubbleBounds.Height)
                Using contentG As Graphics = Graphics.FromImage(contentImage)
                    OnPaint(New PaintEventArgs(contentG, New Rectangle(0, 0, contentImage.Width, contentImage.Height)))
                End Using
                g.DrawImage(contentImage, bubbleBounds.Location)
            End Using
        End Using

        Image = result
    End Sub

    ''' <summary>
    ''' The bubble closes as soon as it loses focus.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Close()
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
    End Sub

End Class
