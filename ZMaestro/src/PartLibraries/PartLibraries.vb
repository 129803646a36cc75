' Keeps the shared list of part libraries. The list is filled on first access from the current
' user's folder, the all-users folder and, when present, the built-in folder beside the
' application. Every .zmp file in those trees is loaded deferred, so only its XML is read until
' that library's FinishLoad runs.
Imports System.IO
Imports System.Windows.Forms

Namespace PartLibraries
Public Module PartLibraries
    Public Const Extension As String = "zmp"
    Private _libraries As ObjectModel.Collection(Of Library)
    Public ReadOnly Property Libraries() As System.Collections.ObjectModel.Collection(Of Library)
        Get
            ' The list loads lazily on first read through LoadLibraries, while Init loads it again
            ' and replaces the collection.
            If _libraries Is Nothing Then LoadLibraries()
            Return _libraries
        End Get
    End Property

    ''' <summary>
    ''' Load Maestro Parts Libraries.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadLibraries()
        ' The collection is assigned before any loading, so LoadDir's adds through Libraries do
        ' not start a second load. If errors occur below, the list is still left empty or partial.
        _libraries = New Collections.ObjectModel.Collection(Of Library)
        Try
            If Not IO.Directory.Exists(GetUserFolderPath()) Then IO.Directory.CreateDirectory(GetUserFolderPath())
            If Not IO.Directory.Exists(GetAllUsersFolderPath()) Then IO.Directory.CreateDirectory(GetAllUsersFolderPath())
        Catch ex As Exception
        End Try
        Try
            LoadDir(GetUserFolderPath())
            LoadDir(GetAllUsersFolderPath())
            If System.IO.Directory.Exists(GetBuiltInFolderPath()) Then LoadDir(GetBuiltInFolderPath())
        Catch ex As Exception
        End Try
    End Sub
    Private Sub LoadDir(ByVal path As String)
        Try
            Dim Dir As New IO.DirectoryInfo(path)
            For Each f As IO.FileInfo In Dir.GetFiles()
                ' Subfolders are searched recursively below this loop. A library that fails to
                ' load is reported in two message boxes and skipped, so the rest still load.
                If f.Extension = ".zmp" Then
                    Try
                        Libraries.Add(Library.Load(f.FullName, True))
                    Catch ex As Exception
                        MessageBox.Show("There was an error when loading the part library:" & f.Name)
                        MessageBox.Show("The error was:" & ex.Message & ControlChars.NewLine & ex.StackTrace)
                    End Try
                End If
            Next
            For Each d As IO.DirectoryInfo In Dir.GetDirectories()
                LoadDir(d.FullName)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gets the path to the current user's Part Libraries.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserFolderPath() As String
        Return IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Z-Maestro Parts")
    End Function

    ''' <summary>
    ''' Gets the path to the all users folder.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllUsersFolderPath() As String
        Return IO.Path.Combine(Win32.GetFolderPath(Win32.FolderID.CommonDocuments, Win32.FolderType.Current), "Z-Maestro Parts")
    End Function

    ''' <summary>
    ''' Gets the path for the built-in parts.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBuiltInFolderPath() As String
        Return IO.Path.Combine(My.Application.Info.DirectoryPath, "Library")
    End Function

    ''' <summary>
    ''' Loads the libraries immediately instead of waiting for the first read of Libraries.
    ''' </summary>
    Public Sub Init()
        LoadLibraries()
    End Sub
    Private Sub LibrariesWatchThread()
        Try
            Using AllUsersUserWatcher As New System.IO.FileSystemWatcher(GetAllUsersFolderPath())
                Using UserWatcher As New System.IO.FileSystemWatcher(GetUserFolderPath())
                    AllUsersUserWatcher.EnableRaisingEvents = True
                    UserWatcher.EnableRaisingEvents = True
                    ' Application.Run starts a message loop on this thread, which keeps both
                    ' watchers alive and raising events until that loop ends. Any failure, such as
                    ' a missing folder, simply ends the method.
                    Application.Run()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Module
End Namespace
