' Plain stand-in for SlimDX (managed Direct3D), which no registry serves and which needs Direct3D:
' only the types the program names. Its Device draws line lists through GDI onto a surface it is given.
Namespace SlimDX

    Public Structure Vector3
        Public X As Single
        Public Y As Single
        Public Z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

End Namespace

Namespace SlimDX.Direct3D9

    ''' <summary>
    ''' A Direct3D 9 device. There is no Direct3D here: it draws through GDI onto the given surface.
    ''' </summary>
    Public Class Device
        Implements IDisposable

        Private ReadOnly _graphics As System.Drawing.Graphics

        Public Sub New(ByVal graphics As System.Drawing.Graphics)
            _graphics = graphics
        End Sub

        Public Property VertexDeclaration As VertexDeclaration

        ''' <summary>
        ''' Draws a line list: each pair of vertices is one line, in the colour of its first vertex. The
        ''' position (X, Y floats) and the ARGB colour are read where the vertex declaration puts them.
        ''' </summary>
        Public Sub DrawUserPrimitives(Of T As Structure)(ByVal primitiveType As PrimitiveType, ByVal primitiveCount As Integer, ByVal data() As T)
            If primitiveType <> PrimitiveType.LineList OrElse VertexDeclaration Is Nothing Then Exit Sub
            Dim posAt = VertexDeclaration.Elements.First(Function(el) el.Usage = DeclarationUsage.Position).Offset
            Dim colAt = VertexDeclaration.Elements.First(Function(el) el.Usage = DeclarationUsage.Color).Offset
            Dim size = Runtime.InteropServices.Marshal.SizeOf(GetType(T))
            Dim pin = Runtime.InteropServices.GCHandle.Alloc(data, Runtime.InteropServices.GCHandleType.Pinned)
            Try
                For i = 0 To Math.Min(primitiveCount * 2, data.Length) - 2 Step 2
                    Dim a = IntPtr.Add(pin.AddrOfPinnedObject(), i * size), b = IntPtr.Add(a, size)
                    Using pen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(Runtime.InteropServices.Marshal.ReadInt32(a, colAt)))
                        _graphics.DrawLine(pen, ReadSingle(a, posAt), ReadSingle(a, posAt + 4), ReadSingle(b, posAt), ReadSingle(b, posAt + 4))
                    End Using
                Next
            Finally
                pin.Free()
            End Try
        End Sub

        Private Shared Function ReadSingle(ByVal p As IntPtr, ByVal offset As Integer) As Single
            Return BitConverter.ToSingle(BitConverter.GetBytes(Runtime.InteropServices.Marshal.ReadInt32(p, offset)), 0)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class VertexDeclaration
        Implements IDisposable

        Private ReadOnly _elements() As VertexElement

        Public Sub New(ByVal device As Device, ByVal elements() As VertexElement)
            _elements = elements
        End Sub

        Public ReadOnly Property Elements As VertexElement()
            Get
                Return _elements
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Structure VertexElement
        Public Offset As Short
        Public Usage As DeclarationUsage

        ''' <summary>
        ''' Marks the end of a vertex declaration.
        ''' </summary>
        Public Shared ReadOnly VertexDeclarationEnd As New VertexElement(255, 0, DeclarationType.Unused, DeclarationMethod.Default, DeclarationUsage.Position, 0)

        Public Sub New(ByVal stream As Short, ByVal offset As Short, ByVal type As DeclarationType, ByVal method As DeclarationMethod, ByVal usage As DeclarationUsage, ByVal usageIndex As Byte)
            Me.Offset = offset
            Me.Usage = usage
        End Sub
    End Structure

    Public Enum DeclarationType
        Float3 = 2
        Color = 4
        Unused = 17
    End Enum

    Public Enum DeclarationMethod
        [Default] = 0
    End Enum

    Public Enum DeclarationUsage
        Position = 0
        Color = 10
    End Enum

    Public Enum PrimitiveType
        LineList = 2
    End Enum

End Namespace
