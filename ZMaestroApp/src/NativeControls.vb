Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Helpers for cursors, redraw, control themes and shell launches. The Win32 calls are made only
''' on Windows; elsewhere each helper does its job through Windows Forms.
''' </summary>
Module NativeControls

    Private Const WM_SETREDRAW As Integer = &HB

    <DllImport("user32.dll")>
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Private Function SetWindowTheme(ByVal hWnd As IntPtr, ByVal pszSubAppName As String, ByVal pszSubIdList As String) As Integer
    End Function

    Private ReadOnly Property IsWindows() As Boolean
        Get
            Return Environment.OSVersion.Platform = PlatformID.Win32NT
        End Get
    End Property

    ''' <summary>
    ''' Makes a cursor of the icon with its hot spot at (hotX, hotY): the icon file is turned into
    ''' a cursor file (type 2, the hot spot in place of planes and bit count of each entry).
    ''' </summary>
    Public Function CreateCursor(ByVal icon As Icon, ByVal hotX As Integer, ByVal hotY As Integer) As Cursor
        Dim ms As New MemoryStream
        icon.Save(ms)
        Dim data() As Byte = ms.ToArray()
        data(2) = 2
        Dim count As Integer = BitConverter.ToUInt16(data, 4)
        For i As Integer = 0 To count - 1
            Dim entry As Integer = 6 + i * 16
            BitConverter.GetBytes(CUShort(hotX)).CopyTo(data, entry + 4)
            BitConverter.GetBytes(CUShort(hotY)).CopyTo(data, entry + 6)
        Next
        Return New Cursor(New MemoryStream(data))
    End Function

    ''' <summary>
    ''' Stops the control from redrawing until ResumeDrawing.
    ''' </summary>
    Public Sub SuspendDrawing(ByVal ctrl As Control)
        If IsWindows Then
            SendMessage(ctrl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
        Else
            ctrl.SuspendLayout()
        End If
    End Sub

    Public Sub ResumeDrawing(ByVal ctrl As Control)
        If IsWindows Then
            SendMessage(ctrl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
        Else
            ctrl.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Gives a list or tree view the look of the file explorer. Only Windows has that theme.
    ''' </summary>
    Public Sub SetExplorerTheme(ByVal ctrl As Control)
        If IsWindows Then
            SetWindowTheme(ctrl.Handle, "explorer", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Starts the process; a failure is shown to the user instead of being thrown. Elsewhere than
    ''' on Windows a shell launch of a file or folder goes to xdg-open itself, which Mono's shell
    ''' launch finds but does not run.
    ''' </summary>
    Public Sub StartProcess(ByVal info As ProcessStartInfo)
        Try
            If info.UseShellExecute AndAlso Not IsWindows AndAlso info.Arguments = "" Then
                Process.Start("xdg-open", """" & info.FileName & """")
            Else
                Process.Start(info)
            End If
        Catch ex As Exception
            MessageBox.Show("Could not open """ & info.FileName & """. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
