' LinkLabel painted like the custom label, but with an underlined copy of its font. Link areas
' play no part in this drawing; the whole Text is drawn with one style.
Imports System.Windows.Forms

''' <summary>Custom LinkLabel.</summary>
Public Class GraphiteLinkLabel
	Inherits LinkLabel

#Region "System Controls Overrides"
	''' <summary>Custom LinkLabel</summary>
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

		' Output title
		Dim format As StringFormat = New StringFormat()
		Dim ralign As Rectangle

		If AutoEllipsis Then format.Trimming = StringTrimming.EllipsisCharacter

		SetAlignment(format, TextAlign)

		ralign = New Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical)
		' A new underlined font is built on every paint, and Using disposes it once the text is
		' drawn.
		Using underlineFont As New Font(Font, FontStyle.Underline)
			DrawText(e.Graphics, Text, underlineFont, ralign, format, Enabled, UseCompatibleTextRendering)
		End Using
	End Sub
#End Region
End Class
