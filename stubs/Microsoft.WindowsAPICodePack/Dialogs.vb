' Plain stand-in for the task dialog of the Windows API Code Pack (Microsoft.WindowsAPICodePack.Dialogs).
' There is no Windows task dialog here: IsPlatformSupported is False, so callers take their own
' MessageBox path. Only the members the program calls.
Namespace Microsoft.WindowsAPICodePack.Dialogs

    Public Enum TaskDialogResult
        None = &H0
        Yes = &H2
        No = &H4
        Cancel = &H8
    End Enum

    Public Class TaskDialogButton
        Public Event Click As EventHandler

        Public Sub New(name As String, text As String)
        End Sub

        Public Property [Default] As Boolean
    End Class

    Public Class TaskDialog
        Private _result As TaskDialogResult = TaskDialogResult.None

        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property InstructionText As String
        Public Property Caption As String
        Public Property Cancelable As Boolean
        Public Property OwnerWindowHandle As IntPtr
        Public ReadOnly Property Controls As New System.Collections.ObjectModel.Collection(Of TaskDialogButton)

        ''' <summary>
        ''' No dialog can be shown here: returns the result given to Close, or None.
        ''' </summary>
        Public Function Show() As TaskDialogResult
            Return _result
        End Function

        Public Sub Close(result As TaskDialogResult)
            _result = result
        End Sub
    End Class

End Namespace
