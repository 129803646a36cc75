' Plain stand-in for IconReference of the Windows API Code Pack (Microsoft.WindowsAPICodePack.Shell):
' a module path and an icon index. Only the members the program calls.
Namespace Microsoft.WindowsAPICodePack.Shell

    Public Structure IconReference
        Public Sub New(moduleName As String, resourceId As Integer)
            Me.ModuleName = moduleName
            Me.ResourceId = resourceId
        End Sub

        Public Property ModuleName As String
        Public Property ResourceId As Integer
    End Structure

End Namespace
