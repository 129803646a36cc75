''' <summary>
''' Draws a piano keyboard of Keys semitones and turns left-button mouse input into note numbers.
''' Each paint lays out white keys of equal width and overlays black keys. It also hit-tests the
''' current mouse position against those keys, so painting itself raises PianoKeyPressed, and the
''' mouse handlers only trigger repaints. GetSelectedKey repeats the same hit-test without drawing,
''' so a drag repaints only when the key under the cursor changes from the one kept in previousKey.
''' Releasing the button raises the event with -1.
''' </summary>
Public Class Piano
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Semitone offsets within an octave for the seven white keys (C to B) and the five black keys,
    ''' used to turn a white or black key index into a note number.
    ''' </summary>
    Private WhiteKeyArray() As Integer = {0, 2, 4, 5, 7, 9, 11}
    Private BlackKeyArray() As Integer = {1, 3, 6, 8, 10}
    Private _keys As Integer = 128

    ''' <summary>
    ''' Width of one white key: Keys*7/12 white keys share the control width, so 128 keys on a
    ''' 747-pixel control gives about 10 pixels. This initializer sees the width at construction,
    ''' and OnPaint and GetSelectedKey recompute it before use.
    ''' </summary>
    Private keyWidth As Single = Me.Width / (Keys * 7 / 12)


    Public Event PianoKeyPressed(ByVal sender As Object, ByVal e As PianoKeyPressedEventArgs)

    ''' <summary>
    ''' Starts from the saved setting; changing the property shows only on the next repaint.
    ''' </summary>
    Private _showNames As Boolean = My.Settings.ShowNoteNames
    Public Property ShowNames() As Boolean
        Get
            Return _showNames
        End Get
        Set(ByVal value As Boolean)
            _showNames = value
        End Set
    End Property

    ''' <summary>
    ''' Note number last reported by OnPaint, or -1 when no key is held. OnMouseMove compares
    ''' against it to avoid repainting while the cursor stays on one key.
    ''' </summary>
    Private previousKey As Integer = -1

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Refresh paints synchronously, and the hit-test during painting raises PianoKeyPressed
        ' for the key under the cursor.
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        If e.Button = Windows.Forms.MouseButtons.Left And Me.Focused Then
            ' Repaint, and so report a new note, only when the drag reaches a different key.
            If Me.GetSelectedKey <> previousKey Then
                Refresh()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        Refresh()

        previousKey = -1

        ' The value -1 tells handlers that no key is held any more.
        RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(-1))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Needed because the Opaque style stops the background from being painted before OnPaint.
        e.Graphics.Clear(Me.BackColor)

        keyWidth = Me.Width / (Keys * 7 / 12)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim i As Integer

        Dim grad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, Me.Height), Color.LightGray, Color.White)
        Dim b As SolidBrush = New SolidBrush(Color.White)
        Dim k As SolidBrush = New SolidBrush(Color.Black)
        Dim blackgrad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, (Me.Height * 0.75)), Color.Black, Color.DarkGray)

        Dim previous As Integer = -1
        Dim kk As Integer = -1

        Dim whitenum As Integer = 0

        Dim r As Rectangle
        ' The Double bound is converted to Integer for the loop, so it is rounded rather than
        ' truncated.
        For i = 0 To (Keys * 7 / 12)

            r = New Rectangle((keyWidth * i), -3, keyWidth, Me.Height + 3 - 1)


            ' Keys outside the invalidated area are skipped, but whitenum still advances on every
            ' C so later octave labels stay correct.
            If Not r.IntersectsWith(e.ClipRectangle) Then
                If i Mod 7 = 0 Then
                    whitenum += 1
                End If
                Continue For
            End If

            Dim rect As Drawing2D.GraphicsPath = ZPixel.GraphicsUtils.GetRoundedRect(r, 3)

            ' A white key counts as pressed when the cursor is over it with the left button down;
            ' if several match, the last index wins.
            If r.Contains(Me.PointToClient(System.Windows.Forms.Control.MousePosition)) AndAlso Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
                e.Graphics.FillPath(b, rect)
                previous = i
            Else
                e.Graphics.FillPath(grad, rect)
            End If
            e.Graphics.DrawPath(Pens.LightGray, rect)
            rect.Dispose()

            ' Only every seventh white key, a C, is labelled, with its octave number counting from
            ' 0.
            If ShowNames AndAlso (i Mod 7 = 0) Then
                Dim key As StringFormat
                key = New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)
                key.Alignment = StringAlignment.Center
                key.LineAlignment = StringAlignment.Far
                Using f As New Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Pixel)
                    e.Graphics.DrawString("C" & whitenum.ToString, f, Brushes.Black, New Rectangle(keyWidth * i, Me.Height - 18, keyWidth, 16), key)
                End Using
                key.Dispose()
                whitenum += 1
            End If
        Next

        Dim blacknum As Integer = 0
        Dim arc As Rectangle
        Dim rect2 As Drawing2D.GraphicsPath

        ' Here i is a white-key index. A black key sits after white keys 0, 1, 3, 4 and 5 of each
        ' octave (C, D, F, G, A), offset by two thirds of a key width, two thirds wide and three
        ' quarters high. blacknum counts them so that kk ends as a zero-based black-key index.
        For i = 0 To (Keys - 1)
            Select Case (i Mod 7)
                Case 0, 1, 3, 4, 5

                    blacknum += 1

                    arc = New Rectangle(keyWidth * i + (keyWidth * 2 / 3), 0, (keyWidth * 2 / 3), (Me.Height * 3 / 4))
                    rect2 = ZPixel.GraphicsUtils.GetRoundedRect(arc, 2)
                    If arc.Contains(Me.PointToClient(System.Windows.Forms.Control.MousePosition)) AndAlso Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
                        e.Graphics.FillPath(blackgrad, rect2)
                        kk = blacknum - 1
                    Else
                        e.Graphics.FillPath(k, rect2)
                    End If
                    e.Graphics.DrawPath(Pens.DarkGray, rect2)
                    rect2.Dispose()

            End Select
        Next

        grad.Dispose()
        b.Dispose()
        k.Dispose()
        blackgrad.Dispose()

        If previous < 0 And kk < 0 Then
            previousKey = -1
            Exit Sub
        End If

        ' Black keys lie on top of white ones, so a black hit takes priority. For example, kk=7
        ' gives octave 1 plus BlackKeyArray(2)=6, note 18, and previous=9 gives 12 plus
        ' WhiteKeyArray(2)=4, note 16.
        If kk > -1 Then
            Dim keyNum As Integer = Math.Floor(kk / 5) * 12 + BlackKeyArray(kk Mod 5)

            previousKey = keyNum

            RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(keyNum))
        ElseIf previous > -1 And kk < 0 Then
            Dim keyNum As Integer = Math.Floor(previous / 7) * 12 + WhiteKeyArray(previous Mod 7)

            previousKey = keyNum

            RaiseEvent PianoKeyPressed(Me, New PianoKeyPressedEventArgs(keyNum))
        End If
    End Sub

    ''' <summary>
    ''' Repeats the hit-test from OnPaint without drawing. It returns the note under the cursor
    ''' while the left button is down, checking black keys first, or -1 if there is none.
    ''' </summary>
    Protected Function GetSelectedKey() As Integer

        keyWidth = Me.Width / (Keys * 7 / 12)

        Dim white As Integer = -1
        Dim black As Integer = -1

        Dim i As Integer
        For i = 0 To (Keys * 7 / 12)
            Dim r As Rectangle = New Rectangle(keyWidth * i, 0, keyWidth, Me.Height - 1)

            If (r.Contains(Me.PointToClient(System.Windows.Forms.Control.MousePosition)) AndAlso Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then white = i
        Next


        Dim num As Integer = 0
        For i = 0 To (Keys - 1)
            Select Case (i Mod 7)
                Case 0, 1, 3, 4, 5

                    num += 1

                    Dim r As Rectangle = New Rectangle(keyWidth * i + (keyWidth * 2 / 3), 0, (keyWidth * 2 / 3), (Me.Height * 3 / 4))
                    If (r.Contains(Me.PointToClient(System.Windows.Forms.Control.MousePosition)) AndAlso Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then black = num - 1

            End Select
        Next

        Dim v As Integer = -1

        If white < 0 And black < 0 Then
            Return v
        ElseIf black > -1 Then
            Dim keyNum As Integer = Math.Floor(black / 5) * 12 + BlackKeyArray(black Mod 5)
            v = keyNum
        ElseIf white > -1 And black < 0 Then
            Dim keyNum As Integer = Math.Floor(white / 7) * 12 + WhiteKeyArray(white Mod 7)
            v = keyNum
        End If
        Return v
    End Function

    Public Property Keys() As Integer
        Get
            Return _keys
        End Get
        Set(ByVal value As Integer)
            _keys = value
        End Set
    End Property


    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Dim keyWidth As Single = Me.Width / (Keys * 7 / 12)
        ' Repaint so the keys are laid out for the new width; OnPaint recomputes keyWidth itself.
        Me.Invalidate()
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Double buffering avoids flicker, and Opaque skips background painting, which OnPaint
        ' covers by clearing the surface itself.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.ResizeRedraw Or ControlStyles.Opaque Or ControlStyles.UserPaint, True)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)

        ' Refuses anything dragged over the keyboard.
        drgevent.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' NoteNumber is octave*12 plus the semitone, counted from the leftmost C, or -1 when the key
    ''' is released.
    ''' </summary>
    Public Class PianoKeyPressedEventArgs

        ' Fields
        Public NoteNumber As Integer

        ' Methods
        Sub New(ByVal number As Integer)
            Me.NoteNumber = number
        End Sub

        Sub New()
        End Sub
    End Class

End Class
