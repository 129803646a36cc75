' Shows a ListView whose items can be owner-drawn with a rounded highlight and whose
' double-clicked items launch a blow-up animation. A single BlowUpForm is kept and reused for
' every double-click. The image it animates comes from BlowUpImageList, looked up by the item's
' key or index, not from the list's own image lists. BlowUp controls whether the animation runs,
' Rotate whether it spins, and CoolDraw whether the custom drawing is used.
Imports System.Windows.Forms
Imports ZPixel.GraphicsUtils
Imports System.Drawing.Imaging

Public Class BlowUpListView

    Inherits  ListView

    Dim buf As New BlowUpForm

    Private _blowUp As Boolean = True
    Private _rotate As Boolean = False

    Private _coolDraw As Boolean = True

    Public Property BlowUpImageList As ImageList

    Public Sub New()
        MyBase.New
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        ' OwnerDraw routes item and header painting to OnDrawItem and OnDrawColumnHeader.
        OwnerDraw = True
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        If HitTest(e.Location).Item IsNot Nothing AndAlso BlowUpImageList IsNot Nothing Then
            Dim sender As ListViewItem = HitTest(e.Location).Item

            ' An item with neither key nor index has no image to animate, so only the base
            ' handling runs.
            If sender.ImageKey = "" And sender.ImageIndex = -1 Then 'Prevent crash
                MyBase.OnMouseDoubleClick(e)
                Exit Sub
            ElseIf sender.ImageIndex = -1 Then
                buf.currentImage = BlowUpImageList.Images(sender.ImageKey)
            ElseIf sender.ImageKey = Nothing Then
                buf.currentImage = BlowUpImageList.Images(sender.ImageIndex)
            End If
            If BlowUp AndAlso buf.currentImage IsNot Nothing Then
                ' Half the image size plus the icon's location gives the screen point of the
                ' picture's center; subtracting half the form size centers the form on that point.
                Dim p As Point = PointToScreen(New Point(buf.currentImage.Width / 2, buf.currentImage.Height / 2))
                p += CType(sender.GetBounds(ItemBoundsPortion.Icon).Location, Size)
                p.X = p.X - buf.Width / 2
                p.Y = p.Y - buf.Height / 2
                buf.Location = p
                buf.Rotate = Rotate
                buf.BlowUp()
                buf.Show()
                ' Focus goes back to the list once the form is shown.
                Focus()
            End If
        End If
        MyBase.OnMouseDoubleClick(e)
    End Sub

    Protected Overrides Sub OnDrawItem(e As System.Windows.Forms.DrawListViewItemEventArgs)
        If CoolDraw Then
            Try
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                ' Any non-zero state, such as selected or focused, draws a rounded gradient behind
                ' the icon, sized from LargeImageList.
                If e.State <> 0 Then
                    Using lgr As New Drawing2D.LinearGradientBrush(New Point(0, e.Item.Position.Y - 1), New Point(0, e.Item.Position.Y + LargeImageList.ImageSize.Height), SystemColors.GradientActiveCaption, SystemColors.ActiveCaption), rrPath As Drawing2D.GraphicsPath = GetRoundedRect(New Rectangle(e.Item.Position, New Size(LargeImageList.ImageSize.Width, LargeImageList.ImageSize.Height)), 10)
                        e.Graphics.FillPath(lgr, rrPath)
                    End Using
                End If
                If e.Item.ImageKey = "" Then
                    e.Graphics.DrawImage(e.Item.ImageList.Images(e.Item.ImageIndex), e.Item.Position)
                Else
                    e.Graphics.DrawImage(e.Item.ImageList.Images(e.Item.ImageKey), e.Item.Position)
                End If
                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                e.DrawText(TextFormatFlags.Bottom Or TextFormatFlags.EndEllipsis Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak)
            Catch
                e.DrawText(TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter)
            End Try
        Else
            e.DrawDefault = True
        End If
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDrawColumnHeader(e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs)
        ' Headers keep the default drawing, which owner-draw mode otherwise leaves to this
        ' handler.
        e.DrawDefault = True
        MyBase.OnDrawColumnHeader(e)
    End Sub

    Public Property BlowUp() As Boolean
        Get
            Return _blowUp
        End Get
        Set(ByVal value As Boolean)
            _blowUp = value
        End Set
    End Property

    Public Property Rotate() As Boolean
        Get
            Return _rotate
        End Get
        Set(ByVal value As Boolean)
            _rotate = value
        End Set
    End Property

    Public Property CoolDraw() As Boolean
        Get
            Return _coolDraw
        End Get
        Set(ByVal value As Boolean)
            _coolDraw = value
        End Set
    End Property

End Class
