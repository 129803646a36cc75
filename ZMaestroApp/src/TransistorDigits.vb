' Draws a number as a row of segment-style digits by calling DrawDigit for each character, and
' reports how far the row extends. GetX and GetY map points on a 12-by-15 grid onto a given width
' and height.
Partial Module TransistorDigits

    ''' <summary>
    ''' For example, x = 6 with width 24 gives 12.
    ''' </summary>
    Private Function GetX(ByVal x As Single, ByVal width As Single) As Single
        Return x * width / 12
    End Function

    Private Function GetY(ByVal y As Single, ByVal height As Single) As Single
        Return y * height / 15
    End Function

    ''' <summary>
    ''' An empty list returns False.
    ''' </summary>
    Private Function IsNumberAvailable(ByVal number As Integer, ByVal ParamArray listOfNumbers() As Integer) As Boolean
        If listOfNumbers.Length > 0 Then
            For Each n As Integer In listOfNumbers
                If n = number Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each digit or "-" (drawn as -1) advances the offset 15 units and a "." advances it only 2.
    ''' The dot itself is shown through the preceding character's hasDot flag. For example, "-1.5"
    ''' draws "-" at 0 and "1" with a dot at 15; the "." moves the offset to 32, "5" is drawn at 32,
    ''' and the result is 47.
    ''' </summary>
    Public Function DisplayNumber(ByVal g As Graphics, ByVal number As String, ByVal drect As RectangleF) As Single
        Dim offset As Single = 0
        Try
            Dim hasDot As Boolean = False
            Dim chars() As Char = number.ToCharArray
            For i As Integer = 0 To chars.Length - 1
                Dim c As Char = chars(i)
                If i < chars.Length - 1 AndAlso chars(i + 1) = "." Then
                    hasDot = True
                Else
                    hasDot = False
                End If
                If c <> "." Then
                    If c = "-" Then
                        DrawDigit(g, -1, New Point(CInt(drect.X + offset), CInt(drect.Y)), hasDot, drect.Height)
                    Else
                        ' Any character other than a digit, "-" or "." makes Short.Parse throw;
                        ' the catch stops drawing and the function returns the width drawn so far.
                        DrawDigit(g, Short.Parse(c.ToString), New Point(CInt(drect.X + offset), CInt(drect.Y)), hasDot, drect.Height)
                    End If
                    offset += 15
                Else
                    offset += 2
                End If
            Next
        Catch ex As Exception
        End Try
        Return offset
    End Function

End Module
