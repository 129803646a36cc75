''' <summary>
''' Push button drawn with GraphiteStyle.DrawButton: inactive when disabled, pushed while held
''' down, flat (lit) while hovered; the caption is drawn with DrawText, its shadow included.
''' </summary>
Public Class GraphiteButton
	Inherits Button

	Private _hot As Boolean
	Private _pressed As Boolean

	Public Sub New()
		MyBase.New()

		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.SupportsTransparentBackColor, True)
	End Sub

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		' The base paint is not called: the corners show the parent's colour.
		e.Graphics.Clear(If(Parent IsNot Nothing, Parent.BackColor, GetColor(0)))

		Dim state As ButtonState = ButtonState.Normal
		If Not Enabled Then
			state = ButtonState.Inactive
		ElseIf _pressed AndAlso _hot Then
			state = ButtonState.Pushed
		ElseIf _hot Then
			state = ButtonState.Flat
		End If
		DrawButton(e.Graphics, ClientRectangle, state)

		If Image IsNot Nothing Then e.Graphics.DrawImage(Image, (Width - Image.Width) \ 2, (Height - Image.Height) \ 2, Image.Width, Image.Height)

		' The & of a mnemonic is hidden and its letter underlined.
		Dim format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show}
		Dim r As Rectangle = ClientRectangle
		If state = ButtonState.Pushed Then r.Offset(0, 1)
		DrawText(e.Graphics, Text, Font, r, format, Enabled)
	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
		_hot = True
		Invalidate()
		MyBase.OnMouseEnter(e)
	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
		_hot = False
		Invalidate()
		MyBase.OnMouseLeave(e)
	End Sub

	Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
		If e.Button = MouseButtons.Left Then _pressed = True
		Invalidate()
		MyBase.OnMouseDown(e)
	End Sub

	Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
		_pressed = False
		Invalidate()
		MyBase.OnMouseUp(e)
	End Sub
End Class
