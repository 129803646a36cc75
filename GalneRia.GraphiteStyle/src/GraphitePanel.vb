' Panel that paints a border or fill, chosen by DisplayMode, after the base panel paints. Inset,
' Outset and Flat map to DrawButton states, and Panel maps to a squared button. SquaredInset draws
' a fill with two nested rectangles inset by PaintPadding, and WorkspaceInactive draws a plain
' fill. Any mode not tested in OnPaint adds nothing to the base painting. SquaredInset and
' WorkspaceInactive also reset BackColor when the parent's back color changes.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Imports ZPixel.GraphicsUtils

''' <summary>Custom Panel</summary>
Public Class GraphitePanel
	Inherits Panel

#Region "System Controls Overrides"
	''' <summary>
	''' These insets are read only by the SquaredInset drawing; the other modes ignore them.
	''' </summary>
	Private _PaintPadding As Padding
	<Localizable(True), BrowsableAttribute(True)> Public Overloads Property PaintPadding() As Padding
		Get
			Return _PaintPadding
		End Get
		Set(ByVal value As Padding)
			_PaintPadding = value
		End Set
	End Property

	Private _DisplayMode As GraphiteBorderStyle
	Public Overloads Property DisplayMode() As GraphiteBorderStyle
		Get
			Return _DisplayMode
		End Get
		Set(ByVal value As GraphiteBorderStyle)
			_DisplayMode = value
		End Set
	End Property

	' Custom Panel
	Public Sub New()
		MyBase.New()

		' ResizeRedraw repaints the whole panel on resize, since the borders are drawn from
		' ClientRectangle.
		SetStyle(ControlStyles.ResizeRedraw, True)
	End Sub

	' Paint (Draw Graphite Panel border by display mode)
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		MyBase.OnPaint(e)

		' An empty clip rectangle means there is nothing to repaint, so all drawing is skipped.
		If Not e.ClipRectangle.Width = 0 Then
			If Not e.ClipRectangle.Height = 0 Then
				If DisplayMode = GraphiteBorderStyle.Inset Then
					DrawButton(e.Graphics, ClientRectangle, ButtonState.Pushed)
				ElseIf DisplayMode = GraphiteBorderStyle.Outset Then
					DrawButton(e.Graphics, ClientRectangle, ButtonState.Normal)
				ElseIf DisplayMode = GraphiteBorderStyle.Flat Then
					DrawButton(e.Graphics, ClientRectangle, ButtonState.Inactive)
				ElseIf DisplayMode = GraphiteBorderStyle.SquaredInset Then
					Dim OuterRect As Rectangle = ClientRectangle
					' The outline is inset by PaintPadding and made one pixel smaller, so its
					' right and bottom lines fall inside the client area. A 100x50 panel with
					' padding 2 on all sides gives a rectangle at 2,2 sized 95x45.
					OuterRect = New Rectangle(OuterRect.X + PaintPadding.Left, OuterRect.Y + PaintPadding.Top, (OuterRect.Width - 1) - PaintPadding.Horizontal, (OuterRect.Height - 1) - PaintPadding.Vertical)

					' The second line sits one pixel inside the first and is drawn in the fill
					' color.
					Dim InnerRect As Rectangle = New Rectangle(OuterRect.X + 1, OuterRect.Y + 1, OuterRect.Width - 2, OuterRect.Height - 2)

					Dim BrushF As SolidBrush = New SolidBrush(GetColor(-0.1))

					' The clear covers the whole panel, including the padding area, before the two
					' rectangles are drawn.
					e.Graphics.Clear(GetColor(-0.1))

					Using OuterPen As New Pen(LineColor), InnerPen As New Pen(BrushF)
						e.Graphics.DrawRectangle(OuterPen, OuterRect)
						e.Graphics.DrawRectangle(InnerPen, InnerRect)
					End Using
					BrushF.Dispose()
				ElseIf DisplayMode = GraphiteBorderStyle.Panel Then
					DrawSquaredButton(e.Graphics, ClientRectangle, ButtonState.Normal)
				ElseIf DisplayMode = GraphiteBorderStyle.WorkspaceInactive Then
					e.Graphics.Clear(GetColor(-0.1))
				End If
			End If
		End If
	End Sub

	' Paint (Draw Squared Inset Panel on Parent's Backcolor Change)
	Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
		MyBase.OnParentBackColorChanged(e)

		If DisplayMode = GraphiteBorderStyle.SquaredInset OrElse DisplayMode = GraphiteBorderStyle.WorkspaceInactive Then
			' Keeps BackColor equal to the fill these modes paint.
			BackColor = GetColor(-0.1)
		End If
	End Sub
#End Region
End Class
