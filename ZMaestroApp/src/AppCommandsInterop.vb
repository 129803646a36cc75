''' <summary>
''' Holds the Win32 WM_APPCOMMAND message ID; the private constructor blocks instantiation.
''' </summary>
Public Class AppCommandsInterop

    Private Sub New()
    End Sub

    Public Const WM_APPCOMMAND As Integer = &H319
End Class
