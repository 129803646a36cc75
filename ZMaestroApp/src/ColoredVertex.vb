Imports System.Runtime.InteropServices

''' <summary>
''' A vertex with a position and a colour, laid out as EditorBase's vertex declaration expects:
''' three floats (12 bytes), then the colour as a 32-bit ARGB value at offset 12.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Structure ColoredVertex
    Public Position As SlimDX.Vector3
    Public Color As Integer

    Public Sub New(ByVal position As SlimDX.Vector3, ByVal argb As Integer)
        Me.Position = position
        Me.Color = argb
    End Sub
End Structure
