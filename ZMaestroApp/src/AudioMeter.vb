' Draws a vertical level meter as a stack of thin bars lit from the bottom up by Level. Level is
' clamped to 0..1 and falls by at most 0.1 per assignment.
Imports System.Windows.Forms.ButtonRenderer

Public Class AudioMeter

    Inherits FastDrawControl

    Private WithEvents maxResetTim As New Timer

    Private _level As Double
    Private _dropVariance As Double = 0.1

    Public Property Level As Double
        Get
            Return _level
        End Get
        Set(value As Double)
            If value > 1 Then value = 1
            If value < 0 Then value = 0
            ' Larger drops are cut to 0.1: at 0.8, setting 0.2 gives 0.7.
            If value < Level - _dropVariance Then
                _level -= _dropVariance
            Else
                _level = value
            End If
            FastRefresh()
        End Set
    End Property

    Dim maxVal As Double

    Dim shouldReset As Boolean = True

    Protected Overrides Sub FastPaint(gr As System.Drawing.Graphics)
        gr.Clear(BackColor)
        If BackColor = Color.Transparent Then DrawParentBackground(gr, ClientRectangle, Me)
        ' Bars are 2 pixels tall on a 3-pixel pitch; with Height 30 there are 9 bars, bar i is lit
        ' when Level >= i/8, and the top one is red.
        Dim itemHei As Integer = Height \ 3 - 1
        Dim lgr As New Drawing2D.LinearGradientBrush(New Point(0, Height), New Point(0, Height - itemHei * 3), Color.Green, Color.Yellow)
        Dim lgrt As New Drawing2D.LinearGradientBrush(New Point(0, Height), New Point(0, Height - itemHei * 3), Color.FromArgb(127, Color.Green), Color.FromArgb(127, Color.Yellow))
        For i = 0 To itemHei - 1
            Dim rct As New Rectangle(1, Height - i * 3 - 3, Width - 2, 2)
            Dim bst As Brush
            If Level >= i / (itemHei - 1) Then
                If i = itemHei - 1 Then
                    bst = Brushes.Red
                Else
                    bst = lgr
                End If
            Else
                bst = lgrt
            End If
            ' Skipping the second-highest bar leaves a gap under the red one.
            If i <> itemHei - 2 Then gr.FillRectangle(bst, rct)
        Next
        lgr.Dispose()
        lgrt.Dispose()
    End Sub

End Class
