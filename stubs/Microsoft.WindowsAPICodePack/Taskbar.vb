' Plain stand-in for the Windows taskbar jump list of the Windows API Code Pack
' (Microsoft.WindowsAPICodePack.Taskbar). There is no Windows taskbar here: IsPlatformSupported
' is False and Refresh hands the list to no shell. Only the members the program calls.
Imports Microsoft.WindowsAPICodePack.Shell

Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Class TaskbarManager
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public MustInherit Class JumpListTask
    End Class

    Public Class JumpListLink
        Inherits JumpListTask

        Public Sub New(pathValue As String, titleValue As String)
            Path = pathValue
            Title = titleValue
        End Sub

        Public Property Path As String
        Public Property Title As String
        Public Property Arguments As String
        Public Property IconReference As IconReference
    End Class

    Public Class JumpList
        Private ReadOnly _userTasks As New List(Of JumpListTask)

        Public Shared Function CreateJumpList() As JumpList
            Return New JumpList
        End Function

        Public Sub ClearAllUserTasks()
            _userTasks.Clear()
        End Sub

        Public Sub AddUserTasks(ParamArray tasks As JumpListTask())
            _userTasks.AddRange(tasks)
        End Sub

        ''' <summary>
        ''' There is no shell to hand the list to here.
        ''' </summary>
        Public Sub Refresh()
        End Sub
    End Class

End Namespace
