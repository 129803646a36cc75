''' <summary>
''' Top-level form in the Graphite look: its background is GraphiteStyle's base shade and its text
''' colour the style's TextColor, and both follow StyleChanged.
''' </summary>
Public Class GraphiteForm
	Inherits Form

	Public Sub New()
		MyBase.New()

		SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
		ApplyStyle()
		AddHandler GraphiteStyle.StyleChanged, AddressOf GraphiteStyle_StyleChanged
	End Sub

	Private Sub ApplyStyle()
		BackColor = GetColor(0)
		ForeColor = TextColor
	End Sub

	' StyleChanged may come from any thread; the colours are set on the form's own thread.
	Private Sub GraphiteStyle_StyleChanged()
		If IsDisposed Then Return
		If InvokeRequired Then
			BeginInvoke(New MethodInvoker(AddressOf GraphiteStyle_StyleChanged))
			Return
		End If
		ApplyStyle()
		Invalidate(True)
	End Sub

	' The module event would otherwise keep every closed form alive.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		RemoveHandler GraphiteStyle.StyleChanged, AddressOf GraphiteStyle_StyleChanged
		MyBase.Dispose(disposing)
	End Sub
End Class
