' Plain stand-in for the Windows taskbar jump list of the Windows API Code Pack
' (Microsoft.WindowsAPICodePack.Taskbar). There is no Windows taskbar here: IsPlatformSupported
' is False, and no shell takes the list. Only the members the program calls.
Imports Microsoft.WindowsAPICodePack.Shell

Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Class TaskbarManager
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class JumpListLink
        Public Sub New(pathValue As String, titleValue As String)
        End Sub

        Public Property Arguments As String
        Public Property IconReference As IconReference
    End Class

    Public Class JumpList
        Public Shared Function CreateJumpList() As JumpList
            Return New JumpList
        End Function

        Public Sub ClearAllUserTasks()
        End Sub

        Public Sub AddUserTasks(ParamArray tasks As JumpListLink())
        End Sub

        ''' <summary>
        ''' There is no shell to hand the list to here.
        ''' </summary>
        Public Sub Refresh()
        End Sub
    End Class

End Namespace
