' Stand-in for ZSpeed's FastBufferInt32: an Int32 array view over unmanaged memory (such as a locked
' bitmap's Scan0), read and written through Marshal.
Imports System.Runtime.InteropServices

Namespace ZSpeed

    Public Class FastBufferInt32

        Private ReadOnly _ptr As IntPtr

        Public Sub New(ByVal ptr As IntPtr)
            _ptr = ptr
        End Sub

        Default Public Property Item(ByVal index As Integer) As Integer
            Get
                Return Marshal.ReadInt32(_ptr, index * 4)
            End Get
            Set(ByVal value As Integer)
                Marshal.WriteInt32(_ptr, index * 4, value)
            End Set
        End Property

    End Class

End Namespace
