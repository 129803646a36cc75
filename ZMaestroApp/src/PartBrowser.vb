Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestro.PartLibraries
Imports ZMaestro.Playback
Imports GalneRia.GraphiteStyle

''' <summary>
''' The part library browser of the bottom panel. It lists the parts of the loaded part libraries
''' by category; a part dragged from the list drops into the arrangement (TrackView takes a
''' Library as drag data), and Preview plays the selected part in a loop on a player of its own.
''' </summary>
Public Class PartBrowser

    Private Const AllParts As String = "All Parts"
    Private Const Uncategorized As String = "Uncategorized"

    Private _listed As Boolean
    Private _previewPlayer As ProjectPlayer

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        lstCategories.BackColor = GraphiteStyle.GetColor(0)
        lstCategories.ForeColor = GraphiteStyle.TextColor
        lstParts.ForeColor = GraphiteStyle.TextColor
    End Sub

    ''' <summary>
    ''' Fills the category list; the parts follow the selected category.
    ''' </summary>
    Public Sub RefreshLibraries()
        _listed = True
        lstCategories.Items.Clear()
        lstCategories.Items.Add(AllParts)
        For Each c As Category In [Enum].GetValues(GetType(Category))
            If c <> Category.None Then lstCategories.Items.Add(c.ToString())
        Next
        lstCategories.Items.Add(Uncategorized)
        lstCategories.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The libraries of a category list entry: every one for "All Parts", those without a
    ''' category for "Uncategorized", else those whose flags include the category.
    ''' </summary>
    Public Shared Function GetLibraries(ByVal categoryName As String) As List(Of Library)
        Select Case categoryName
            Case AllParts
                Return PartLibraries.Libraries.ToList()
            Case Uncategorized
                Return PartLibraries.Libraries.Where(Function(l) l.Categories = Category.None).ToList()
            Case Else
                Dim c As Category = CType([Enum].Parse(GetType(Category), categoryName), Category)
                Return PartLibraries.Libraries.Where(Function(l) (l.Categories And c) <> 0).ToList()
        End Select
    End Function

    ''' <summary>
    ''' A library's part name, or its file name when the part has none.
    ''' </summary>
    Private Shared Function GetName(ByVal l As Library) As String
        If l.Part IsNot Nothing AndAlso Not String.IsNullOrEmpty(l.Part.Name) Then Return l.Part.Name
        Return IO.Path.GetFileNameWithoutExtension(l.FileName)
    End Function

    Private Sub lstCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCategories.SelectedIndexChanged
        lstParts.BeginUpdate()
        lstParts.Items.Clear()
        If lstCategories.SelectedItem IsNot Nothing Then
            For Each l As Library In GetLibraries(CStr(lstCategories.SelectedItem))
                If l.Part Is Nothing Then Continue For
                Dim type As String = If(l.Part.Type = TrackPartType.Audio, "Audio", If(l.Part.Type = TrackPartType.MIDIDrum, "Drums", "Instrument"))
                Dim itm As New ListViewItem(New String() {GetName(l), type, (l.Part.Length + l.Part.Repeats).ToString(), l.Author, l.Package, l.Comments})
                itm.Tag = l
                lstParts.Items.Add(itm)
            Next
        End If
        lstParts.EndUpdate()
        PreviewToolStripButton.Checked = False
        PreviewToolStripButton.Enabled = False
    End Sub

    Private Function SelectedLibrary() As Library
        If lstParts.SelectedItems.Count = 0 Then Return Nothing
        Return CType(lstParts.SelectedItems(0).Tag, Library)
    End Function

    Private Sub lstParts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstParts.SelectedIndexChanged
        PreviewToolStripButton.Enabled = SelectedLibrary() IsNot Nothing
        ' A preview follows the selection.
        If PreviewToolStripButton.Checked Then
            StopPreview()
            If SelectedLibrary() Is Nothing Then PreviewToolStripButton.Checked = False Else StartPreview()
        End If
    End Sub

    ''' <summary>
    ''' Audio of a library is read when its part is first used.
    ''' </summary>
    Private Shared Function LoadLibrary(ByVal l As Library) As Boolean
        Try
            l.FinishLoad()
            Return True
        Catch ex As Exception
            MessageBox.Show("The part library could not be read. " & ex.Message, "Part Library", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function

    Private Sub lstParts_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstParts.ItemDrag
        Dim l As Library = CType(CType(e.Item, ListViewItem).Tag, Library)
        PreviewToolStripButton.Checked = False
        If LoadLibrary(l) Then lstParts.DoDragDrop(l, DragDropEffects.Copy)
    End Sub

    Private Sub lstParts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstParts.DoubleClick
        If SelectedLibrary() IsNot Nothing Then PreviewToolStripButton.Checked = Not PreviewToolStripButton.Checked
    End Sub

    Private Sub PreviewToolStripButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewToolStripButton.CheckedChanged
        If PreviewToolStripButton.Checked Then
            StartPreview()
        Else
            StopPreview()
        End If
    End Sub

    ''' <summary>
    ''' Builds a project of one track holding a copy of the part, in the project's tempo and key,
    ''' and loops it. The project's own playback stops first.
    ''' </summary>
    Public Function CreatePreviewProject(ByVal l As Library) As Project
        Dim proj As New Project
        Dim t As Track
        Select Case l.Part.Type
            Case TrackPartType.Audio
                t = New AudioTrack
            Case TrackPartType.MIDIDrum
                t = New MIDIDrumTrack
            Case Else
                Dim tMidi As New MIDITrack
                If Instruments.Instruments.ContainsKey(l.DefaultMIDICode) Then tMidi.InstrumentCode = Instruments.Instruments(l.DefaultMIDICode).MIDICode
                t = tMidi
        End Select
        Dim p As Part = CType(l.Part.Clone(), Part)
        p.Start = 0
        If MainForm.Project IsNot Nothing Then
            proj.Tempo = MainForm.Project.Tempo
            p.Transpose(l.Key, MainForm.Project.Key)
        End If
        t.Parts.Add(p)
        proj.Tracks.Add(t)
        proj.LoopStart = 0
        proj.LoopLength = p.Length + p.Repeats
        proj.LoopEnabled = True
        Return proj
    End Function

    Private Sub StartPreview()
        Dim l As Library = SelectedLibrary()
        If l Is Nothing OrElse Not LoadLibrary(l) Then
            PreviewToolStripButton.Checked = False
            Exit Sub
        End If
        MainForm.StopPlayback()
        If _previewPlayer Is Nothing Then
            _previewPlayer = New ProjectPlayer()
            _previewPlayer.DefaultSoundFont = MainForm.LowLevelPlayer.DefaultSoundFont
        End If
        _previewPlayer.Project = CreatePreviewProject(l)
        _previewPlayer.PlayPosition = 0
        _previewPlayer.Play()
    End Sub

    Private Sub StopPreview()
        If _previewPlayer IsNot Nothing AndAlso _previewPlayer.Playing Then _previewPlayer.Stop()
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible AndAlso Not _listed Then RefreshLibraries()
        If Not Visible Then PreviewToolStripButton.Checked = False
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.PartLibrary
    End Sub

End Class
