' Paints the group box itself instead of using the base GroupBox drawing. OnPaint clears to the
' back color, draws a frame with DrawButton in its inactive state, blanks a strip behind the
' caption, and then draws the caption over that strip. The frame starts 5 pixels below the top, so
' the caption strip lies across the frame's top edge.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Imports ZPixel.GraphicsUtils

''' <summary>Custom GroupBox</summary>
Public Class GraphiteGroupBox
	Inherits GroupBox

#Region "Public Methods"
	''' <summary>Custom GroupBox</summary>
	Public Sub New()
		MyBase.New()
		' Double buffering hides the clear-then-draw sequence in OnPaint. ResizeRedraw repaints
		' the whole control on any resize, because the frame is sized from the full client area.
		SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
	End Sub
#End Region

#Region "Drawing Methods"
	' Private Methods
	Private Sub DrawGroupOutline(ByVal gr As Graphics, ByVal r As Rectangle)
		gr.SmoothingMode = SmoothingMode.HighQuality

		' Three nested rounded outlines, each inset one more pixel and two pixels smaller. For a
		' 100x50 rect they are 99x49 at 0,0, then 97x47 at 1,1, then 95x45 at 2,2.
		Dim outline As RectangleF = New RectangleF(r.X, r.Y, r.Width - 1, r.Height - 1)
		Dim outerPath As GraphicsPath = GetRoundedRect(outline, 2)

		outline = New RectangleF(r.X + 1, r.Y + 1, r.Width - 3, r.Height - 3)
		Dim innerPath As GraphicsPath = GetRoundedRect(outline, 2)

		outline = New RectangleF(r.X + 2, r.Y + 2, r.Width - 5, r.Height - 5)
		Dim faintPath As GraphicsPath = GetRoundedRect(outline, 2)

		Dim brushOutline As Brush = Nothing
		Dim brushLine As Brush = New SolidBrush(LineColor)
		Dim brushOutlineFaint As Brush = Nothing

		' Both gradients run vertically from the top of r to its bottom. The outer one fades in
		' toward the bottom, while the faint inner one fades out.
		brushOutline = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), Color.Transparent, GetColor(0.1))
		brushOutlineFaint = New LinearGradientBrush(r.Location, New Point(r.X, r.Bottom), GetColor(0.2), Color.Transparent)

		gr.DrawPath(New Pen(brushOutline), outerPath)
		gr.DrawPath(New Pen(brushLine), innerPath)
		gr.DrawPath(New Pen(brushOutlineFaint), faintPath)
	End Sub
#End Region

#Region "System Controls Overrides"
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		e.Graphics.Clear(BackColor)

		Dim groupRect As Rectangle = ClientRectangle
		' The frame moves down 5 pixels and shrinks by the same amount, so its bottom stays at the
		' client bottom while the caption at y=0 overlaps its top line.
		groupRect.Y += 5
		groupRect.Height -= 5

		DrawButton(e.Graphics, groupRect, ButtonState.Inactive)

		' Output title
		Dim titleSize As Size = TextRenderer.MeasureText(Text, Font, Size.Empty, TextFormatFlags.NoPadding)
		' The caption box starts 5 pixels from the left, and Inflate(2,0) widens it by 2 on each
		' side. A 40-wide caption gives a 44-wide box at x=3, and filling that box hides the frame
		' line under the text.
		Dim titleRect As Rectangle = New Rectangle(5, 0, titleSize.Width, titleSize.Height)

		titleRect.Inflate(2, 0)

		Using titleBrush As New SolidBrush(BackColor)
			e.Graphics.FillRectangle(titleBrush, titleRect)
		End Using

		Dim titleFormat As StringFormat = New StringFormat()
		titleFormat.Alignment = StringAlignment.Center
		titleFormat.LineAlignment = StringAlignment.Center

		DrawText(e.Graphics, Text, Font, titleRect, titleFormat, Enabled, False)
	End Sub
#End Region
End Class
