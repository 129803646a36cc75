' Plays a one-shot blow-up animation of a bitmap in a layered window. BlowUp resets the frame and
' starts the timer. Each tick enlarges the image, optionally rotates it, and fades the window.
' SetImage centers each frame on a canvas 100 pixels larger than the source, so the canvas size
' stays the same while the picture grows.
Imports ZPixel
Imports ZPixel.GraphicsUtils
Public Class BlowUpForm

    Inherits  LayeredForm

    Private WithEvents timer1 As New Timer

    Private bit As Bitmap

    Private rot As Boolean

    Private currentFrame As Integer

    Public Sub New()
        MyBase.New(True)
    End Sub

    Public Property currentImage() As Bitmap
        Get
            Return bit
        End Get
        Set(ByVal value As Bitmap)
            ' The field must be set before SetImage, which sizes its canvas from currentImage.
            bit = value
            SetImage(bit)
        End Set
    End Property

    Public Property Rotate() As Boolean
        Get
            Return rot
        End Get
        Set(ByVal value As Boolean)
            rot = value
        End Set
    End Property

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' Frames step by 10, so frames 0 through 100 are drawn and the tick at 110 stops the
        ' timer; at 100 the opacity is 0.
        If currentFrame = 110 Then
            timer1.Enabled = False
        Else
            Dim st As New Bitmap(currentImage)
            Dim bitm As New Bitmap(st.Width + currentFrame, st.Height + currentFrame)
            Dim gr As Graphics = Global.System.Drawing.Graphics.FromImage(bitm)
            gr.DrawImage(st, New Rectangle(0, 0, st.Width + currentFrame, st.Height + currentFrame))
            gr.Dispose()
            st.Dispose()
            If rot Then
                ' The angle grows with the frame: 90 at frame 50 and 180 at frame 100.
                Dim rotated As Bitmap = GraphicsUtils.Rotate(bitm, CInt(currentFrame / 100 * 180))
                SetImage(rotated)
                rotated.Dispose()
            Else
                SetImage(bitm)
            End If
            bitm.Dispose()
            Opacity = (100 - currentFrame) / 100
            currentFrame += 10
        End If
    End Sub

    Private Sub SetImage(ByVal b1 As Bitmap)
        Dim b As New Bitmap(currentImage.Width + 100, currentImage.Height + 100)
        Dim g As Graphics = Global.System.Drawing.Graphics.FromImage(b)
        g.DrawImage(b1, New Point(b.Width / 2 - b1.Width / 2, b.Height / 2 - b1.Height / 2))
        g.Dispose()
        ' The previous image is disposed only after the new one has been assigned.
        Dim c As Bitmap = Image
        Image = b
        If c IsNot Nothing Then c.Dispose()
    End Sub

    Public Sub BlowUp()
        currentFrame = 0
        Refresh()
        Opacity = 0
        timer1.Enabled = True
    End Sub

    Private Sub BlowUpPPABForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        timer1.Interval = 5
        ShowInTaskbar = False
        TopMost = True
    End Sub

End Class
