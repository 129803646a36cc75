' ToolStripRenderer that gives tool strips, menus, status strips and their panels the graphite
' look. Initialize, InitializePanel and InitializeItem set padding, margins and AutoSize as
' strips, panels and items are set up with this renderer. The render overrides draw backgrounds
' through DrawButton, choosing the state from each item's pressed, checked or selected flags. Text
' and arrows are drawn twice: first in a shadow color shifted by TextShadowOffset, then in the
' normal color at the original place.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

''' <summary>Custom Renderer for ToolStrip, ToolStripPanel, StatusStrip, and MenuStrips</summary>
Public Class GraphiteRenderer
	Inherits ToolStripRenderer

#Region "Public Methods"
	''' <summary>Custom Renderer for ToolStrip, ToolStripPanel, StatusStrip, and MenuStrips</summary>
	Sub New()

	End Sub
#End Region

#Region "Drawing Methods"
	' Overrides
	Protected Overrides Sub InitializeItem(ByVal item As ToolStripItem)
		MyBase.InitializeItem(item)
		' Status strip items keep their default padding and margin. Drop-down items get 1-pixel
		' padding, and top-level items get 2-pixel padding with a margin of 4 above and 3 below.
		If TypeOf item.Owner Is StatusStrip Then
		Else
			If item.IsOnDropDown Then
				item.Padding = New Padding(1)
			Else
				item.Padding = New Padding(2)
				item.Margin = New Padding(1, 4, 1, 3)
			End If
		End If
	End Sub

	Protected Overrides Sub InitializePanel(ByVal toolStripPanel As ToolStripPanel)
		MyBase.InitializePanel(toolStripPanel)
		toolStripPanel.Padding = New Padding(2)
	End Sub

	Protected Overrides Sub Initialize(ByVal toolStrip As System.Windows.Forms.ToolStrip)
		MyBase.Initialize(toolStrip)
		If TypeOf toolStrip Is MenuStrip Then
			toolStrip.Margin = New Padding(1)
		ElseIf TypeOf toolStrip Is StatusStrip Then
			toolStrip.Padding = New Padding(2)
		Else
			' Only a strip without a visible grip gets 5 pixels of left padding; with a grip, the
			' left padding is 0.
			If toolStrip.GripStyle = ToolStripGripStyle.Visible Then
				toolStrip.Padding = New Padding(0, 5, 5, 0)
			Else
				toolStrip.Padding = New Padding(5, 5, 5, 0)
			End If

			toolStrip.Margin = New Padding(2)
			toolStrip.AutoSize = True
		End If
	End Sub

	Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
		Dim bs As ButtonState
		bs = ButtonState.Normal
		' Checked ToolStripButtons draw pushed like pressed items, and hovered items draw flat.
		' The Normal state draws nothing, so the strip background shows through.
		If e.Item.Pressed OrElse (TypeOf e.Item Is ToolStripButton AndAlso DirectCast(e.Item, ToolStripButton).Checked) Then
			bs = ButtonState.Pushed
		ElseIf e.Item.Selected Then
			bs = ButtonState.Flat
		End If

		' e.Graphics here works in item coordinates, so only the item's size is used, placed at
		' the origin.
		If Not bs = ButtonState.Normal Then DrawButton(e.Graphics, New Rectangle(Point.Empty, e.Item.Bounds.Size), bs)
	End Sub

	Protected Overrides Sub OnRenderGrip(ByVal e As System.Windows.Forms.ToolStripGripRenderEventArgs)
		MyBase.OnRenderGrip(e)

		If e.GripStyle = ToolStripGripStyle.Visible Then
			Dim p1 As Pen = New Pen(LineColor, 1)
			Dim p2 As Pen = New Pen(LineShadow, 1)

			p1.DashStyle = Drawing2D.DashStyle.Custom
			p2.DashStyle = Drawing2D.DashStyle.Custom

			p1.DashPattern = New Single() {1, 1}
			p2.DashPattern = New Single() {1, 1}

			Dim GripBounds As Rectangle = e.GripBounds
			Dim imgRect As Rectangle = GripBounds

			' The grip area is narrowed to its middle half along one axis. A 12-wide horizontal
			' grip at x=0 becomes x=3 with width 6.
			If e.GripDisplayStyle = ToolStripGripDisplayStyle.Horizontal Then
				imgRect.X = GripBounds.X + (GripBounds.Width \ 4)
				imgRect.Width = GripBounds.Width \ 2
			Else
				imgRect.Y = GripBounds.Y + (GripBounds.Height \ 4)
				imgRect.Height = GripBounds.Height \ 2
			End If

			Dim i As Integer
			' Draws dotted lines every 2 pixels, each with a shadow line one pixel right and down
			' drawn first beneath it. The loop runs to Width\2 inclusive, so a width of 6 draws
			' lines at offsets 0, 2, 4 and 6.
			For i = 0 To imgRect.Width \ 2
				Dim x As Integer = (2 * i) + imgRect.X
				e.Graphics.DrawLine(p2, x + 1, imgRect.Y + 1, x + 1, imgRect.Bottom + 1)
				e.Graphics.DrawLine(p1, x, imgRect.Y, x, imgRect.Bottom)
			Next
			p1.Dispose()
			p2.Dispose()
		End If
	End Sub

	Protected Overrides Sub OnRenderItemCheck(ByVal e As System.Windows.Forms.ToolStripItemImageRenderEventArgs)
		MyBase.OnRenderItemCheck(e)
		If e.Item.Image Is Nothing Then
			' Only an item with no image of its own gets e.Image drawn again through
			' DrawImage. Mono passes no check glyph, so one is drawn for it.
			Dim img As Bitmap = e.Image
			If img Is Nothing Then
				img = New Bitmap(16, 16)
				Using g As Graphics = Graphics.FromImage(img)
					ControlPaint.DrawMenuGlyph(g, New Rectangle(0, 0, 16, 16), MenuGlyph.Checkmark, Color.Black, Color.Transparent)
				End Using
			End If
			DrawImage(e.Graphics, img, e.ImageRectangle, True, True)
		End If
	End Sub

	Protected Overrides Sub OnRenderArrow(ByVal e As System.Windows.Forms.ToolStripArrowRenderEventArgs)
		e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.None
		' The first pass draws the arrow in the shadow color, shifted by TextShadowOffset. The
		' rectangle is shifted back before the second pass, so the final arrow sits at its
		' original place on top of the shadow.
		e.ArrowColor = TextShadow
		e.ArrowRectangle = New Rectangle(e.ArrowRectangle.Location + TextShadowOffset, e.ArrowRectangle.Size)
		MyBase.OnRenderArrow(e)

		e.ArrowRectangle = New Rectangle(e.ArrowRectangle.Location - TextShadowOffset, e.ArrowRectangle.Size)
		e.ArrowColor = TextColor
		MyBase.OnRenderArrow(e)
	End Sub

	Protected Overrides Sub OnRenderSeparator(ByVal e As System.Windows.Forms.ToolStripSeparatorRenderEventArgs)
		If e.Vertical Then
			' Vertical separators span the middle half of the item height at its horizontal
			' centre, so a 6x20 item draws from (3,5) to (3,15). Horizontal separators cross the
			' full width at mid-height.
			DrawLine(e.Graphics, New Point(e.Item.Width \ 2, e.Item.Height \ 4), New Point(e.Item.Width \ 2, (3 * e.Item.Height) \ 4))
		Else
			DrawLine(e.Graphics, New Point(0, e.Item.Height \ 2), New Point(e.Item.Width, e.Item.Height \ 2))
		End If
	End Sub

	Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
		Dim bs As ButtonState
		Dim r As Rectangle
		bs = ButtonState.Normal
		If e.Item.Pressed Then
			bs = ButtonState.Pushed
		ElseIf e.Item.Selected AndAlso e.Item.Enabled Then
			bs = ButtonState.Flat
		End If

		r = New Rectangle(Point.Empty, e.Item.Bounds.Size)
		' A pressed top-level menu item's background extends 2 pixels lower. Drop-down items are
		' inset 2 pixels on the left and drawn 5 pixels narrower.
		If (Not e.Item.IsOnDropDown) AndAlso bs = ButtonState.Pushed Then
			r.Height += 2
		ElseIf e.Item.IsOnDropDown Then
			r.X += 2
			r.Width -= 5
		End If

		If Not bs = ButtonState.Normal Then DrawButton(e.Graphics, r, bs)
	End Sub

	Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
		Dim r As Rectangle = New Rectangle(Point.Empty, e.Item.Bounds.Size)
		Dim bs As ButtonState
		bs = ButtonState.Normal
		If e.Item.Pressed Then
			bs = ButtonState.Pushed
			' A pressed drop-down button's background is drawn 3 pixels taller than the item.
			r.Height += 3
		ElseIf e.Item.Selected Then
			bs = ButtonState.Flat
		End If

		If Not bs = ButtonState.Normal Then DrawButton(e.Graphics, r, bs)
	End Sub

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
		' Drop-downs and status strips get a flat fill with an outer line in LineColor and a
		' LineShadow line one pixel inside it. Menu strips get no background here.
		If e.ToolStrip.IsDropDown Then
			e.Graphics.Clear(GetColor(0.0))
			e.Graphics.DrawRectangle(New Pen(LineColor, 1), New Rectangle(0, 0, e.ToolStrip.Width - 1, e.ToolStrip.Height - 1))
			e.Graphics.DrawRectangle(New Pen(LineShadow, 1), New Rectangle(1, 1, e.ToolStrip.Width - 3, e.ToolStrip.Height - 3))
		ElseIf TypeOf e.ToolStrip Is StatusStrip Then
			e.Graphics.Clear(GetColor(0.0))
			e.Graphics.DrawRectangle(New Pen(LineColor, 1), New Rectangle(0, 0, e.ToolStrip.Width - 1, e.ToolStrip.Height - 1))
			e.Graphics.DrawRectangle(New Pen(LineShadow, 1), New Rectangle(1, 1, e.ToolStrip.Width - 3, e.ToolStrip.Height - 3))
		ElseIf TypeOf e.ToolStrip Is MenuStrip Then

		Else
			' The clip is saved and reset so DrawButton paints the whole strip even when only part
			' of it is being repainted. The clip is then restored for the rest of the rendering.
			Dim clip As Region = e.Graphics.Clip
			e.Graphics.ResetClip()

			DrawButton(e.Graphics, New Rectangle(0, 0, e.ToolStrip.Width, e.ToolStrip.Height), ButtonState.Normal)
			e.Graphics.Clip = clip
		End If
	End Sub

	Protected Overrides Sub OnRenderToolStripContentPanelBackground(ByVal e As System.Windows.Forms.ToolStripContentPanelRenderEventArgs)
		' Horizontal gradient from GetColor(0.0) at the left edge to GetColor(0.1) at the right
		' edge.
		Dim gr As LinearGradientBrush = New LinearGradientBrush(Point.Empty, New Point(e.ToolStripContentPanel.Width, 0), GetColor(0.0), GetColor(0.1))
		e.Graphics.FillRectangle(gr, New Rectangle(0, 0, e.ToolStripContentPanel.Width, e.ToolStripContentPanel.Height))
	End Sub

	Protected Overrides Sub OnRenderItemText(ByVal e As System.Windows.Forms.ToolStripItemTextRenderEventArgs)
		' The shadow pass runs first, offset by TextShadowOffset. The rectangle is then moved back
		' and the text is drawn again on top, in the enabled or disabled color.
		e.TextColor = TextShadow
		e.TextRectangle = New Rectangle(e.TextRectangle.Location + TextShadowOffset, e.TextRectangle.Size)
		MyBase.OnRenderItemText(e)

		' Draw text
		If e.Item.Enabled Then
			e.TextColor = TextColor
		Else
			e.TextColor = TextDisabled
		End If

		e.TextRectangle = New Rectangle(e.TextRectangle.Location - TextShadowOffset, e.TextRectangle.Size)
		MyBase.OnRenderItemText(e)
	End Sub

	Protected Overrides Sub OnRenderItemImage(ByVal e As System.Windows.Forms.ToolStripItemImageRenderEventArgs)
		' Only GraphiteToolStripButton images go through DrawImage, which is given the item's
		' enabled state; every other item uses the base image drawing.
		If TypeOf e.Item Is GraphiteToolStripButton Then
			DrawImage(e.Graphics, e.Image, e.ImageRectangle, e.Item.Enabled, True)
		Else
			MyBase.OnRenderItemImage(e)
		End If
	End Sub

	Protected Overrides Sub OnRenderStatusStripSizingGrip(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
		MyBase.OnRenderStatusStripSizingGrip(e)
	End Sub
#End Region
End Class
