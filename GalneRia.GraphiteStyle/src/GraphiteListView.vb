' Owner-drawn ListView. Rows get alternating bands and a rounded outline when selected. Headers
' are drawn as squared buttons with vertically centred text that follows each column's alignment,
' and subitems use the default text drawing. The constructor turns on OwnerDraw and full-row
' selection so that these overrides do the painting.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Imports ZPixel.GraphicsUtils

''' <summary>Custom ListView</summary>
Public Class GraphiteListView
	Inherits ListView

#Region "Public Methods"
	' Constructor
	''' <summary>Custom ListView</summary>
	Public Sub New()
		SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
		OwnerDraw = True
		FullRowSelect = True
		BackColor = GetColor(0.0)
	End Sub
#End Region

#Region "System Controls Overrides"
	' On item draw
	Protected Overrides Sub OnDrawItem(ByVal e As DrawListViewItemEventArgs)
		e.DrawDefault = False
		MyBase.OnDrawItem(e)

		' Odd item indexes (1, 3, 5...) get a band filled with GetColor(0.1), which gives
		' alternating row shading.
		If e.ItemIndex Mod 2 = 1 Then
			Using bandBrush As New SolidBrush(GetColor(0.1))
				e.Graphics.FillRectangle(bandBrush, e.Bounds)
			End Using
		End If

		' In Details view the text comes from OnDrawSubItem, so drawing it here as well would draw
		' it twice.
		If Not View = View.Details Then e.DrawText()

		If e.Item.Selected Then
			Dim outline As Rectangle = e.Bounds
			' Shrinking by one keeps the outline's right and bottom edges inside the item bounds.
			outline.Width -= 1
			outline.Height -= 1

			Dim outerPath As GraphicsPath = GetRoundedRect(outline, 2)

			Using outlinePen As New Pen(LineColor)
				e.Graphics.DrawPath(outlinePen, outerPath)
			End Using
		End If
	End Sub

	' On column header draw
	Protected Overrides Sub OnDrawColumnHeader(ByVal e As DrawListViewColumnHeaderEventArgs)
		MyBase.OnDrawColumnHeader(e)

		Dim state As ButtonState
		' state starts at the enum's zero value, Normal. Selected headers draw pushed and hot
		' headers draw flat. Because e.State is compared for equality, a combined state matches
		' neither and stays Normal.
		state = If(e.State = ListViewItemStates.Selected, ButtonState.Pushed, state)
		state = If(e.State = ListViewItemStates.Hot, ButtonState.Flat, state)

		DrawSquaredButton(e.Graphics, e.Bounds, state)

		Dim format As StringFormat = New StringFormat
		format.LineAlignment = StringAlignment.Center
		format.Alignment = StringAlignment.Near

		Select Case e.Header.TextAlign
			Case HorizontalAlignment.Right
				format.Alignment = StringAlignment.Far

			Case HorizontalAlignment.Center
				format.Alignment = StringAlignment.Center
		End Select

		' The header text is inset 4 pixels from every side of the header bounds.
		DrawText(e.Graphics, e.Header.Text, e.Font, Rectangle.Inflate(e.Bounds, -4, -4), format, True, True)
	End Sub

	' On subitem draw
	Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)
		MyBase.OnDrawSubItem(e)

		e.DrawText()
	End Sub

	' On background paint
	Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaintBackground(pevent)
	End Sub
#End Region
End Class
