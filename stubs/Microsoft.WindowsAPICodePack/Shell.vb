' Plain stand-in for IconReference of the Windows API Code Pack (Microsoft.WindowsAPICodePack.Shell):
' a module path and an icon index, which no shell reads here. Only the members the program calls.
Namespace Microsoft.WindowsAPICodePack.Shell

    Public Class IconReference
        Public Sub New(moduleName As String, resourceId As Integer)
        End Sub
    End Class

End Namespace
