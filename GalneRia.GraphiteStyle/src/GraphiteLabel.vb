' Label that draws its own text. It clears to the back color and repaints the parent behind it
' when BackColor is Transparent. It then draws the text inside the padding, using the label's
' alignment, ellipsis and text-rendering settings.
Imports System.Windows.Forms

''' <summary>Custom Label.</summary>
Public Class GraphiteLabel
	Inherits Label

#Region "System Controls Overrides"
	''' <summary>Custom Label</summary>
	Public Overrides Property ForeColor() As Color
		Get
			Return MyBase.ForeColor
		End Get
		Set(ByVal value As Color)
			MyBase.ForeColor = value
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		e.Graphics.Clear(BackColor)

		' Label doesnt handle transparency properly (at base, its more like NotSolid).
		If BackColor = Color.Transparent Then
			ButtonRenderer.DrawParentBackground(e.Graphics, e.ClipRectangle, Me)
		End If

		' Output title
		Dim format As StringFormat = New StringFormat()
		Dim ralign As Rectangle

		If AutoEllipsis Then format.Trimming = StringTrimming.EllipsisCharacter

		SetAlignment(format, TextAlign)

		' The text area is the control size minus the padding on every side.
		ralign = New Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical)
		DrawText(e.Graphics, Text, Font, ralign, format, Enabled, UseCompatibleTextRendering)
	End Sub
#End Region
End Class
