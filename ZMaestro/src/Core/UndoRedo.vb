Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports ZMaestro.DOM

Namespace Core
''' <summary>
''' The project's undo and redo history. SaveUndo is called just before an edit and keeps a
''' snapshot of the project as it was; Undo brings that snapshot back and keeps the edited state
''' for Redo. Snapshots are the binary serialization of the project, kept in files in a temporary
''' folder made by InitUndo and removed by Exit.
''' </summary>
Public Module UndoRedo

    ''' <summary>
    ''' One step of the history: its name, the project before the step, and (once undone) after it.
    ''' </summary>
    Public Class UndoEntry
        Private ReadOnly _name As String
        Friend BeforeFile As String
        Friend AfterFile As String

        Friend Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
    End Class

    Private ReadOnly _undos As New List(Of UndoEntry)
    Private _folder As String
    Private _fileCount As Integer

    ''' <summary>
    ''' The index of the step Undo would reverse; -1 when there is none.
    ''' </summary>
    Public currentUndo As Integer = -1

    ''' <summary>
    ''' The most steps kept; beyond it the oldest go. The program sets it from its settings.
    ''' </summary>
    Public MaxUndos As Integer = Integer.MaxValue

    ''' <summary>
    ''' True when the project was changed since it was last opened or saved.
    ''' </summary>
    Public Property SaveNeeded() As Boolean

    ''' <summary>
    ''' Raised whenever the history changes.
    ''' </summary>
    Public Event UndoRedoUpdate()

    Public ReadOnly Property Undos() As IList(Of UndoEntry)
        Get
            Return _undos.AsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Makes the folder that holds the snapshots.
    ''' </summary>
    Public Sub InitUndo()
        If _folder Is Nothing Then
            _folder = Path.Combine(Path.GetTempPath, "Z-Maestro Undo " & Process.GetCurrentProcess.Id)
            Directory.CreateDirectory(_folder)
        End If
    End Sub

    ''' <summary>
    ''' Drops the history and removes the snapshot folder.
    ''' </summary>
    Public Sub [Exit]()
        ClearUndos()
        If _folder IsNot Nothing AndAlso Directory.Exists(_folder) Then Directory.Delete(_folder, True)
        _folder = Nothing
    End Sub

    Public Function CanUndo() As Boolean
        Return currentUndo >= 0
    End Function

    Public Function CanRedo() As Boolean
        Return currentUndo + 1 < _undos.Count
    End Function

    ''' <summary>
    ''' Records the project as it is now, before the edit called name. Steps that were undone can no
    ''' longer be redone.
    ''' </summary>
    Public Sub SaveUndo(ByVal p As Project, ByVal name As String)
        RemoveFrom(currentUndo + 1)
        Dim u As New UndoEntry(name)
        u.BeforeFile = Snapshot(p)
        _undos.Add(u)
        While _undos.Count > MaxUndos
            RemoveStep(0)
        End While
        currentUndo = _undos.Count - 1
        SaveNeeded = True
        RaiseEvent UndoRedoUpdate()
    End Sub

    ''' <summary>
    ''' Reverses the last step: returns the project as it was before it.
    ''' </summary>
    Public Function Undo(ByVal p As Project) As Project
        Dim u = _undos(currentUndo)
        If u.AfterFile Is Nothing Then u.AfterFile = Snapshot(p)
        currentUndo -= 1
        SaveNeeded = True
        RaiseEvent UndoRedoUpdate()
        Return Restore(u.BeforeFile)
    End Function

    ''' <summary>
    ''' Applies again the step last undone: returns the project as it was after it.
    ''' </summary>
    Public Function Redo(ByVal p As Project) As Project
        Dim u = _undos(currentUndo + 1)
        currentUndo += 1
        SaveNeeded = True
        RaiseEvent UndoRedoUpdate()
        Return Restore(u.AfterFile)
    End Function

    ''' <summary>
    ''' Forgets the whole history, as when another project is opened.
    ''' </summary>
    Public Sub ClearUndos()
        RemoveFrom(0)
        currentUndo = -1
        SaveNeeded = False
        RaiseEvent UndoRedoUpdate()
    End Sub

    Private Sub RemoveFrom(ByVal index As Integer)
        For i = _undos.Count - 1 To index Step -1
            RemoveStep(i)
        Next
    End Sub

    Private Sub RemoveStep(ByVal i As Integer)
        For Each f In New String() {_undos(i).BeforeFile, _undos(i).AfterFile}
            If f IsNot Nothing AndAlso File.Exists(f) Then File.Delete(f)
        Next
        _undos.RemoveAt(i)
    End Sub

    Private Function Snapshot(ByVal p As Project) As String
        InitUndo()
        _fileCount += 1
        Dim f = Path.Combine(_folder, _fileCount & ".bin")
        Using s As New FileStream(f, FileMode.Create, FileAccess.Write)
            p.SaveBinary(s)
        End Using
        Return f
    End Function

    Private Function Restore(ByVal f As String) As Project
        Dim p As Project
        Using s As New FileStream(f, FileMode.Open, FileAccess.Read)
            p = Project.OpenBinary(s)
        End Using
        ' The sample arrays come back as new copies, so tempo-synced audio is stretched again.
        For Each t In p.Tracks
            If t.Type = TrackPartType.Audio Then
                For Each ap As AudioPart In t.Parts
                    If Not ap.OneShot Then ap.ReRenderAudio()
                Next
            End If
        Next
        Return p
    End Function
End Module
End Namespace
