Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle
Imports System.Runtime.InteropServices
Imports ZMaestro

Public Class SoundFontForm
    Inherits GraphiteForm
    <DllImport("Shell32", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function ShellExecuteEx(ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean
    End Function

    Private SFList As New Specialized.StringCollection
    Private proj As Project
    Private dragger As New ImageListDrag
    Private dragImages As New ImageList
    Private hasSetProps As Boolean = False
    Private Class SoundfontResult
        Public Name As String
        Public Author As String
        Public Copyright As String
        Public Comments As String
        Public Size As String
    End Class
    Private WithEvents sfInfoWorker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Represents the Win32 API ShellExecuteEx structure.
    ''' </summary>
    ''' <remarks>
    ''' This structure was migrated from the API SDK header file Shellapi.h 
    ''' This structure is used to set input and output information for the 
    ''' ShellExecuteEx function
    ''' </remarks>
    Public Structure SHELLEXECUTEINFO
        ''' <summary>
        ''' The size, in bytes, of the structure.
        ''' </summary>
        Public cbSize As Integer
        ''' <summary>
        ''' Flags that indicate the content and validity of the other structure members. 
        ''' This member can be a combination of SEE_MASK Values
        ''' </summary>
        Public fMask As Integer
        ''' <summary>
        ''' A window handle to any message boxes that the system might produce while 
        ''' executing this function.
        ''' </summary>
        Public hwnd As IntPtr
        ''' <summary>
        ''' A pointer to a null-terminated string, referred to in this case 
        ''' as a verb, that specifies the action to be performed. The set of available 
        ''' verbs depends on the particular file or folder. Generally, the actions available 
        ''' from an object's shortcut menu are available verbs. This parameter can be NULL, 
        ''' in which case the default verb is used if available. If not, the "open" verb is 
        ''' used. If neither verb is available, the system uses the first verb listed in the 
        ''' registry.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public lpVerb As String
        ''' <summary>
        ''' The address of a null-terminated string that specifies the name of the file or 
        ''' folder on which to execute the specified verb. This can be a fully qualified path 
        ''' or simply the file name of an application. If a relative path is used, it is resolved 
        ''' against the current working directory of this process, not the current working directory 
        ''' for the items being acted upon. This parameter can be a Shell namespace path using ":" 
        ''' characters. See Shell Namespace Extensions for information about name spaces.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public lpFile As String
        ''' <summary>
        ''' The address of a null-terminated string that contains the application parameters. 
        ''' The parameters must be separated by spaces. If the lpFile member specifies a document 
        ''' file, lpParameters should be NULL.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public lpParameters As String
        ''' <summary>
        ''' The address of a null-terminated string that specifies the name of the working 
        ''' directory. If this member is NULL, the current directory is used as the working directory.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public lpDirectory As String
        ''' <summary>
        ''' Flags that specify how an application is to be shown when it is opened. 
        ''' This member can be one of the SW_ values listed in Winuser.h, or 0 if lpFile specifies 
        ''' a non-application file type. If SEE_MASK_HMONITOR is specified, nShow overrides any 
        ''' showCmd value specified in the STARTUPINFO structure passed to CreateProcessAsUser. If 
        ''' an application is being activated for the first time, the application should call 
        ''' ShowWindow with the nShow parameter set to the nCmdShow value specified in the 
        ''' STARTUPINFO structure when the process was created; otherwise, ShowWindow displays 
        ''' the window according to the first nShow value specified.
        ''' </summary>
        Public nShow As Integer
        ''' <summary>
        ''' The value ShellExecuteEx sets this member to an application instance handle if 
        ''' successful, or to an error value if unsuccessful. This value is set only if 
        ''' SEE_MASK_NOCLOSEPROCESS is specified. This handle can be passed to the GetProcessId 
        ''' function to obtain the process identifier if one is not already present. Although this 
        ''' member is declared as HINSTANCE for compatibility with 16-bit Windows applications, 
        ''' it is not a true HINSTANCE. However, you may use it only in comparisons to determine 
        ''' whether it is greater or less than 32.
        ''' </summary>
        Public hInstApp As IntPtr
        ''' <summary>
        ''' The address of an absolute ITEMIDLIST structure (PIDL) to execute. This member is 
        ''' ignored if SEE_MASK_IDLIST is not set.
        ''' </summary>
        Public lpIDList As IntPtr
        ''' <summary>
        ''' The address of a null-terminated string containing a Shell ProgID or a class name, 
        ''' depending on the SEE_MASK value specified in fMask.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPTStr)> _
        Public lpClass As String
        ''' <summary>
        ''' The handle to the registry key for the file type. This value is available only if 
        ''' SEE_MASK_CLASSKEY is set.
        ''' </summary>
        Public hkeyClass As IntPtr
        ''' <summary>
        ''' A keyboard shortcut to associate with the application. The low-order word 
        ''' is the virtual key code, and the high-order word is a modifier value. 
        ''' For a list of modifier values, see the description of the WM_SETHOTKEY 
        ''' message. This value is available only if SEE_MASK_HOTKEY is set.
        ''' </summary>
        Public dwHotKey As Integer
        ''' <summary>
        ''' The handle to the application's icon. This value is available only if 
        ''' SEE_MASK_ICON is set.
        ''' </summary>
        Public hIcon As IntPtr
        ''' <summary>
        ''' The handle to the newly started application. This member is set on return and 
        ''' is always NULL unless SEE_MASK_NOCLOSEPROCESS is set.
        ''' </summary>
        Public hProcess As IntPtr
    End Structure

    Public Property Project() As ZMaestro.DOM.Project
        Get
            Return proj
        End Get
        Set(ByVal value As ZMaestro.DOM.Project)
            proj = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dragImages.ColorDepth = ColorDepth.Depth32Bit
        ' The drag image list holds a single 64×64 image at index 0, which StartDrag(0) uses.
        dragImages.ImageSize = New Size(64, 64)
        dragImages.Images.Add(My.Resources.SoundFont64)

    End Sub

    Private Sub SoundFontForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SoundFonts.SoundFonts.Clear()
        SoundFonts.LoadSoundFonts()

        ' Image index 0 must be the SoundFont icon, because list items and file nodes use index 0.
        ' The folder icon is looked up by its key.
        imlSoundfonts.Images.Clear()
        imlSoundfonts.Images.Add(My.Resources.SoundFont16)
        imlSoundfonts.Images.Add("folder", My.Resources.folder_closed_16)
        trvAvailable.Nodes.Clear()
        trvAvailable.Nodes.Add("nodAllUsers", "Public SoundFonts", "folder", "folder")
        trvAvailable.Nodes.Add("nodCurrUser", "My SoundFonts", "folder", "folder")

        ' The list is copied so each entry can be trimmed to a path relative to its folder. The
        ' user folder is checked first, so a path under both roots goes under "My SoundFonts". A
        ' path under neither root is added at the top level with its full text.
        Dim sfArr(SoundFonts.SoundFonts.Count - 1) As String
        SoundFonts.SoundFonts.CopyTo(sfArr, 0)

        For i As Integer = 0 To sfArr.Length - 1
            If sfArr(i).StartsWith(SoundFonts.GetUserFolderPath) = True Then
                sfArr(i) = sfArr(i).Remove(0, SoundFonts.GetUserFolderPath.Length)
                ' For file nodes, Text and Tag hold the same relative name. The two folder nodes
                ' have no Tag, and the code tests Tag IsNot Nothing to tell files from folders.
                trvAvailable.Nodes("nodCurrUser").Nodes.Add(New TreeNode(sfArr(i)) With {.Tag = sfArr(i)})
            ElseIf sfArr(i).StartsWith(SoundFonts.GetAllUsersFolderPath) = True Then
                sfArr(i) = sfArr(i).Remove(0, SoundFonts.GetAllUsersFolderPath.Length)
                trvAvailable.Nodes("nodAllUsers").Nodes.Add(New TreeNode(sfArr(i)) With {.Tag = sfArr(i)})
            Else
                trvAvailable.Nodes.Add(New TreeNode(sfArr(i)) With {.Tag = sfArr(i)})
            End If
        Next


        trvAvailable.ExpandAll()

        ' The detail labels stay hidden until a lookup succeeds. The name label shows the count
        ' until then.
        lblName.Text = SoundFonts.SoundFonts.Count.ToString & " SoundFonts available"
        lblAuthor.Visible = False
        lblCopyright.Visible = False
        lblSize.Visible = False
        hasSetProps = False
        lstProject.Items.Clear()

        ' Project must be set before the form loads, because its list is read here.
        For Each item As String In proj.SoundFonts
            lstProject.Items.Add(item, 0)
        Next
    End Sub

    Private Function IsAvailSelected() As Boolean
        ' This is True only when a file node is selected and no project item has the same text,
        ' ignoring case. Add, drag and double-click all go through it, so the same name is not
        ' added twice.
        If trvAvailable.SelectedNode IsNot Nothing AndAlso trvAvailable.SelectedNode.Tag IsNot Nothing Then
            For Each item As ListViewItem In lstProject.Items
                If item.Text.Equals(trvAvailable.SelectedNode.Text, StringComparison.InvariantCultureIgnoreCase) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This searches the tree recursively and selects the first node whose text matches the
    ''' selected project item. The caller must make sure an item is selected, because
    ''' SelectedItems(0) is read on every visit.
    ''' </summary>
    Private Function CheckNodes(ByVal nodes As TreeNodeCollection) As Boolean
        For Each node As TreeNode In nodes
            If node.Text = lstProject.SelectedItems(0).Text Then
                ' The tree's AfterSelect handler selects the matching list item, and that item
                ' selects its node again. Skipping an unchanged selection stops the two handlers
                ' from triggering each other over and over.
                If trvAvailable.SelectedNode IsNot node Then
                    trvAvailable.SelectedNode = node
                End If
                Return True
            ElseIf node.Nodes.Count > 0 Then
                If CheckNodes(node.Nodes) = True Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Private Sub lstProject_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstProject.DragDrop
        ' Only Unicode text offered as a copy is accepted. The dragged node's text is that
        ' relative name.
        If (e.Data.GetDataPresent(DataFormats.UnicodeText, True) = True) AndAlso ((e.AllowedEffect And DragDropEffects.Copy) <> DragDropEffects.None) Then
            Dim dataString As String = CStr(e.Data.GetData(DataFormats.UnicodeText, True))
            lstProject.Items.Add(dataString, 0)
        End If
    End Sub

    Private Sub lstProject_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstProject.DragEnter
        ' If the effect is left unset, the cursor shows the drop as refused.
        If (e.Data.GetDataPresent(DataFormats.UnicodeText, True) = True) AndAlso ((e.AllowedEffect And DragDropEffects.Copy) <> DragDropEffects.None) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub lstProject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstProject.SelectedIndexChanged
        Dim selected As Boolean = lstProject.SelectedItems.Count > 0
        btnUp.Enabled = selected
        btnDown.Enabled = selected
        btnRemove.Enabled = selected
        If selected = True Then
            CheckNodes(trvAvailable.Nodes)
        End If
        GetSoundFontPropsAsync()
    End Sub

    Private Sub trvAvailable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvAvailable.AfterSelect
        Dim avail As Boolean = IsAvailSelected()
        btnAdd.Enabled = avail
        For Each item As ListViewItem In lstProject.Items
            ' This is the other half of the selection sync. An item that is already selected is
            ' not set again.
            If item.Text = e.Node.Text AndAlso item.Selected = False Then
                item.Selected = True
            End If
        Next
        GetSoundFontPropsAsync()
    End Sub

    Private Sub trvAvailable_GiveFeedback(ByVal sender As System.Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles trvAvailable.GiveFeedback
        dragger.DragDrop()
    End Sub

    Private Sub trvAvailable_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trvAvailable.ItemDrag
        ' The dragged node is selected first, so IsAvailSelected checks the node being dragged and
        ' not the previous selection.
        If e.Item IsNot trvAvailable.SelectedNode Then
            trvAvailable.SelectedNode = DirectCast(e.Item, TreeNode)
        End If
        If IsAvailSelected() = True Then
            Dim ptr As IntPtr = dragImages.Handle
            dragger.Imagelist = dragImages
            dragger.Owner = trvAvailable
            dragger.StartDrag(0)
            ' DoDragDrop does not return until the drop ends, so CompleteDrag runs after the drop.
            DoDragDrop(New DataObject(DataFormats.UnicodeText, DirectCast(e.Item, TreeNode).Text), DragDropEffects.Copy)
            dragger.CompleteDrag()
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If IsAvailSelected() = True Then
            lstProject.Items.Add(trvAvailable.SelectedNode.Text, 0)
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstProject.SelectedItems.Count > 0 Then
            lstProject.Items.Remove(lstProject.SelectedItems(0))
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The project's list is replaced with the list in its shown order. This is the only place
        ' the project is changed, so Cancel leaves it as it was.
        proj.SoundFonts.Clear()
        For Each item As ListViewItem In lstProject.Items
            proj.SoundFonts.Add(item.Text)
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If lstProject.SelectedItems.Count > 0 AndAlso lstProject.Items.Count > 1 Then
            Dim item As ListViewItem = lstProject.SelectedItems(0)
            ' The new index is worked out before RemoveAt, because removing the item clears
            ' SelectedIndices. Moving the first item up wraps it to the end. With items A, B, C,
            ' moving A up gives B, C, A.
            Dim newIndex As Integer = lstProject.SelectedIndices(0) - 1
            If newIndex < 0 Then
                newIndex = lstProject.Items.Count - 1
            End If
            lstProject.Items.RemoveAt(lstProject.SelectedIndices(0))
            lstProject.Items.Insert(newIndex, item)
            ' Removing the item drops its selection, so it is selected again to keep the buttons
            ' enabled for the next move.
            item.Selected = True
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If lstProject.SelectedItems.Count > 0 AndAlso lstProject.Items.Count > 1 Then
            Dim item As ListViewItem = lstProject.SelectedItems(0)
            ' Moving the last item down wraps it to index 0. With A, B, C, moving C down gives C,
            ' A, B.
            Dim newIndex As Integer = lstProject.SelectedIndices(0) + 1
            If newIndex >= lstProject.Items.Count Then
                newIndex = 0
            End If
            lstProject.Items.RemoveAt(lstProject.SelectedIndices(0))
            lstProject.Items.Insert(newIndex, item)
            item.Selected = True
        End If
    End Sub

    Private Sub SoundFontForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "soundfonts.html")
    End Sub

    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        ' This always opens the user's folder, never the shared one.
        Dim psi As New ProcessStartInfo(SoundFonts.GetUserFolderPath)
        psi.Verb = "explore"
        psi.UseShellExecute = True
        NativeControls.StartProcess(psi)
    End Sub

    ''' <summary>
    ''' This handles both controls' HandleCreated and themes both each time, so each one is themed
    ''' once its own handle exists.
    ''' </summary>
    Private Sub lstProject_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProject.HandleCreated, trvAvailable.HandleCreated
        NativeControls.SetExplorerTheme(lstProject)
        NativeControls.SetExplorerTheme(trvAvailable)
    End Sub

    Private Sub GetSoundFontPropsAsync()
        ' Only one lookup runs at a time. A request made while the worker is busy is dropped, not
        ' queued.
        If sfInfoWorker.IsBusy = False Then
            Dim sfName As String = Nothing
            ' The name comes from whichever control has focus, so the details follow the control
            ' the user is working in.
            If lstProject.Focused = True AndAlso lstProject.SelectedItems.Count > 0 Then
                sfName = lstProject.SelectedItems(0).Text
            ElseIf trvAvailable.Focused = True AndAlso IsAvailSelected() = True Then
                sfName = trvAvailable.SelectedNode.Text
            End If
            If sfName IsNot Nothing Then
                ' Relative names are matched against the full paths by ending. The first match
                ' wins, so "Piano.sf2" resolves to the first path that ends in "Piano.sf2".
                If IO.Path.IsPathRooted(sfName) = False Then
                    For Each item As String In SoundFonts.SoundFonts
                        If item.EndsWith(sfName, StringComparison.InvariantCultureIgnoreCase) Then
                            sfName = item
                            Exit For
                        End If
                    Next
                End If
                sfInfoWorker.RunWorkerAsync(sfName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This runs on a worker thread and must not touch controls. The result is handed to
    ''' RunWorkerCompleted through e.Result.
    ''' </summary>
    Private Sub sfInfoWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles sfInfoWorker.DoWork
        Dim soundfontName As String = CStr(e.Argument)
        Dim sf As New ZAudio.SoundFont.SoundFont(soundfontName)
        Dim tmpResult As New SoundfontResult
        If IO.File.Exists(soundfontName) = True Then
            Dim ioinfo As New IO.FileInfo(soundfontName)
            Dim fsize As Long = ioinfo.Length
            ' The limits are strict, so exactly 1024 bytes shows as "1024 bytes", and 1,572,864
            ' bytes shows as "1.50 MB". Size stays Nothing if the file is missing.
            If fsize > 1024 ^ 3 Then
                tmpResult.Size = (ioinfo.Length / (1024 ^ 3)).ToString("0.00") & " GB"
            ElseIf fsize > 1024 ^ 2 Then
                tmpResult.Size = (ioinfo.Length / (1024 ^ 2)).ToString("0.00") & " MB"
            ElseIf fsize > 1024 Then
                tmpResult.Size = (ioinfo.Length / 1024).ToString("0.00") & " KB"
            Else
                tmpResult.Size = ioinfo.Length.ToString & " bytes"
            End If
        End If
        tmpResult.Name = sf.FileInfo.BankName
        tmpResult.Author = sf.FileInfo.Author
        tmpResult.Copyright = sf.FileInfo.Copyright
        tmpResult.Comments = sf.FileInfo.Comments
        e.Result = tmpResult
    End Sub

    Private Sub sfInfoWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles sfInfoWorker.RunWorkerCompleted
        ' On an error the labels keep their old text and visibility.
        If e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            Dim tmpResult As SoundfontResult = DirectCast(e.Result, SoundfontResult)
            lblName.Text = tmpResult.Name
            lblAuthor.Text = tmpResult.Author
            lblCopyright.Text = tmpResult.Copyright
            lblSize.Text = tmpResult.Size
            lblAuthor.Visible = True
            lblCopyright.Visible = True
            lblSize.Visible = True
            hasSetProps = True
        End If
    End Sub

    <System.STAThread()> _
    Private Sub ShellExecuteExProc(ByVal args As SHELLEXECUTEINFO)
        ShellExecuteEx(args)
    End Sub

    ''' <summary>
    ''' Node text is relative. A node under My SoundFonts uses the user folder. Otherwise the
    ''' all-users folder is tried first, and the user folder is used if the file is not there.
    ''' </summary>
    Private Function SelectedSoundFontPath() As String
        If trvAvailable.SelectedNode.Parent IsNot trvAvailable.Nodes("nodCurrUser") AndAlso IO.File.Exists(IO.Path.Combine(SoundFonts.GetAllUsersFolderPath, trvAvailable.SelectedNode.Text)) = True Then
            Return IO.Path.Combine(SoundFonts.GetAllUsersFolderPath, trvAvailable.SelectedNode.Text)
        End If
        Return IO.Path.Combine(SoundFonts.GetUserFolderPath, trvAvailable.SelectedNode.Text)
    End Function

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        If trvAvailable.SelectedNode IsNot Nothing AndAlso trvAvailable.SelectedNode.Tag IsNot Nothing Then
            Dim sfName As String = SelectedSoundFontPath()
            Dim info As New SHELLEXECUTEINFO
            ' The shell checks cbSize, so it must be set to the size of the marshalled structure.
            info.cbSize = Runtime.InteropServices.Marshal.SizeOf(CObj(info))
            info.fMask = &HC ' SEE_MASK_INVOKEIDLIST = &HC
            info.lpVerb = "properties"
            info.lpFile = sfName
            info.nShow = 5 ' SW_SHOW = 5
            info.hwnd = Me.Handle
            ' The shell call runs on its own thread, so the click handler returns without waiting
            ' for it.
            Dim tmpThread As New Threading.Thread(AddressOf ShellExecuteExProc)
            tmpThread.SetApartmentState(Threading.ApartmentState.STA)
            tmpThread.Start(info)
        End If
    End Sub

    Private Sub OpenContainingFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenContainingFolderToolStripMenuItem.Click
        If trvAvailable.SelectedNode IsNot Nothing AndAlso trvAvailable.SelectedNode.Tag IsNot Nothing Then
            Dim sfName As String = SelectedSoundFontPath()
            ' The path is quoted so that paths containing spaces reach /select in one piece.
            Dim psi As New ProcessStartInfo("explorer.exe", "/select,""" & sfName & """")
            psi.UseShellExecute = True
            NativeControls.StartProcess(psi)
        End If
    End Sub

    Private Sub trvAvailable_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvAvailable.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The right-clicked node is selected first, because the menu handlers act on the
            ' selected node. Folder nodes get no menu.
            trvAvailable.SelectedNode = e.Node
            If e.Node.Tag IsNot Nothing Then
                SoundFontMenu.Show(trvAvailable, e.Location)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The menu handlers read the tree's selected node. Selecting a list item has already selected
    ''' the matching node through CheckNodes, so the menu acts on that file.
    ''' </summary>
    Private Sub lstProject_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstProject.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso lstProject.SelectedItems.Count = 1 Then
            SoundFontMenu.Show(lstProject, e.Location)
        End If
    End Sub

    Private Sub trvAvailable_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvAvailable.NodeMouseDoubleClick
        ' This reuses the Add logic, including its duplicate check, and only for file nodes.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Node.Tag IsNot Nothing Then
            btnAdd_Click(btnAdd, e)
        End If
    End Sub

End Class
