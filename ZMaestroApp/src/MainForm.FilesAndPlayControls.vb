' Handles the main window's menus, toolbars and transport controls: opening, saving and importing
' projects, the split/merge part modes, switching the bottom panel between editors and the
' library, and driving the player. File operations follow one path. AskToSave decides whether the
' current work may be dropped, a dialog picks the source, and a *Work function runs through
' ProgressForm with a BackgroundWorker and hands back a Project or an Error. Open(Project, path)
' then installs that project, clears undo history and resets the play position. The handlers share
' Project, Filename, UndoRedo.SaveNeeded, trkView.SpecialMode and the wasPlaying flag that
' ForwardStarted sets and ForwardFinished reads. Menu-item and play-control check states mirror
' each other and are kept in step by hand in each handler.
Imports ZMaestro.DOM
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports GalneRia.GraphiteStyle
Imports ZMaestro.Codecs
Imports ZSpeed.ProjectExtensions
Imports ZMaestro.Audio
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class MainForm
    Inherits GraphiteForm

    'Imports a MIDI file:
    Private Sub ImportFromMIDIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromMIDIToolStripMenuItem.Click
        ' AskToSave returns False when the user cancels or a requested save does not succeed, so
        ' the import is skipped and the current project stays loaded.
        If AskToSave() Then
            ImportMIDIProject()
        End If
    End Sub

    'Worker for importing an audio stream/file:
    Friend Function ImportAudioProjectWork(ByVal obj As Object, ByVal bw As BackgroundWorker) As Object
        ' obj is either an AudioStream, as passed by ImportAudioCDProject, or a file path, as
        ' passed by ImportAudioProject; for a path, CodecManager picks a decoder from the file
        ' name and opens a stream on it.
        Dim strm As AudioStream
        If TypeOf (obj) Is AudioStream Then
            strm = obj
        ElseIf TypeOf (obj) Is String Then
            strm = CodecManager.DecoderFromFilename(obj).GetStream(obj)
        Else
            ' Any other argument type ends the work here; the callers check the Error of the
            ' returned result before using Result.
            Throw New ArgumentException("The passed object was not an audio stream or a file name.", "obj")
        End If
    
        'Create the audio part:
        Dim prt = AudioPart.FromAudioFile(strm, bw)
        'Create the track:
        Dim trk As New AudioTrack
        'Add the part to the track:
        trk.Parts.Add(prt)
        'Create the project and add the track:
        Dim prj As New Project()
        'Resize to tempo:
        prt.Length = (CDbl(prt.ReadOnlyChannel(0).Count) / prt.Format.nSamplesPerSec) * (prj.Tempo / 60.0 / 4.0)
        ' The part length set just above turns the sample count of channel 0 into project time:
        ' samples / nSamplesPerSec gives seconds, then it is multiplied by Tempo/60/4 of the fresh
        ' Project. For example, 441000 samples at 44100 Hz is 10 seconds, and at a tempo of 120
        ' that is 10 × 0.5 = 5.0.
        prj.Tracks.Add(trk)
    
        ' A path gives both the project name and OriginalFile. A stream carries no name, so the
        ' name comes from ofdAudioImport.FileName, which ImportAudioCDProject sets to "Track N"
        ' before starting this work.
        If TypeOf (obj) Is String Then
            prj.Name = Path.GetFileNameWithoutExtension(obj)
            prt.OriginalFile = obj
        Else
            prj.Name = Path.GetFileNameWithoutExtension(ofdAudioImport.FileName)
        End If
    
        ' Track and part take the project's name, so a single-file import shows one name
        ' throughout.
        trk.Name = prj.Name
        prt.Name = prj.Name
    
        Return prj
    End Function

    'Imports audio from an audio file:
    Private Sub ImportFromAudioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromAudioToolStripMenuItem.Click
        ' The file picker only appears after the save prompt has been accepted or skipped.
        If AskToSave() Then
            ImportAudioProject()
        End If
    End Sub

    'Handles if the Undo/Redo menu items are enabled or disabled:
    Private Sub EditToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.DropDownOpening
        ' Undos is indexed by currentUndo: the entry at currentUndo is the step Undo would revert
        ' and the entry after it is the step Redo would replay, so each menu caption names that
        ' step.
        If UndoRedo.CanUndo() Then
            UndoToolStripMenuItem.Text = "Undo " & UndoRedo.Undos(UndoRedo.currentUndo).Name
        Else
            UndoToolStripMenuItem.Text = "Undo"
        End If
        If UndoRedo.CanRedo() Then
            RedoToolStripMenuItem.Text = "Redo " & UndoRedo.Undos(UndoRedo.currentUndo + 1).Name
        Else
            RedoToolStripMenuItem.Text = "Redo"
        End If
        ClipboardChanged()
    End Sub

    'Splits parts on drum pattern boundries:
    Private Sub SplitPartsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitPartsToolStripButton.Click, SplitPartsToolStripMenuItem.Click
        ' Works as a toggle shared by the toolbar button and menu item. When split mode is not
        ' active, split is checked and merge is unchecked, because the two modes exclude each
        ' other. When split mode is already active, all four checks are cleared.
        If trkView.SpecialMode <> TrackView.SpecialModeEnum.SplitParts Then
            MergePartsToolStripButton.Checked = False
            MergePartsToolStripMenuItem.Checked = False
            SplitPartsToolStripMenuItem.Checked = True
            SplitPartsToolStripButton.Checked = True
        Else
            MergePartsToolStripButton.Checked = False
            MergePartsToolStripMenuItem.Checked = False
            SplitPartsToolStripMenuItem.Checked = False
            SplitPartsToolStripButton.Checked = False
        End If
        ' The mode is derived from the button's check state just set, so SpecialMode and the
        ' checks cannot drift apart.
        trkView.SpecialMode = If(SplitPartsToolStripButton.Checked, TrackView.SpecialModeEnum.SplitParts, TrackView.SpecialModeEnum.None)
    End Sub

    'Merge parts on drum pattern boundries:
    Private Sub MergePartsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MergePartsToolStripButton.Click, MergePartsToolStripMenuItem.Click
        ' Mirrors the split handler: entering merge mode clears the split checks, and clicking
        ' again while in merge mode clears everything.
        If trkView.SpecialMode <> TrackView.SpecialModeEnum.MergeParts Then
            SplitPartsToolStripButton.Checked = False
            SplitPartsToolStripMenuItem.Checked = False
            MergePartsToolStripMenuItem.Checked = True
            MergePartsToolStripButton.Checked = True
        Else
            SplitPartsToolStripButton.Checked = False
            SplitPartsToolStripMenuItem.Checked = False
            MergePartsToolStripMenuItem.Checked = False
            MergePartsToolStripButton.Checked = False
        End If
        trkView.SpecialMode = If(MergePartsToolStripButton.Checked, TrackView.SpecialModeEnum.MergeParts, TrackView.SpecialModeEnum.None)
    End Sub

    'Opens up a dialog to activate the full version:
    Private Sub BuyNowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuyNowToolStripMenuItem.Click, BuyNowToolStripButton.Click
        ' Shared by the menu item and the toolbar button.
        AssemblyDigest.OpenActivationForm()
    End Sub

    'Imports audio from an audio cd:
    Private Sub ImportFromAudioCDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromAudioCDToolStripMenuItem.Click
        ' Playback stops before any prompt. AndAlso means the save prompt is not shown at all when
        ' DigestMatches is False, and the import runs only when both checks pass.
        StopPlayback()
        If AssemblyDigest.DigestMatches() AndAlso AskToSave() Then
            ImportAudioCDProject(Nothing)
        End If
    End Sub

    'Opens up a dialog to check for updates to the program online:
    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        UpdatesForm.ShowDialog(Me)
    End Sub

    'Opens up a "Samples" directory:
    Private Sub SampleProjectsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SampleProjectsToolStripMenuItem.Click
        ' The Samples folder is looked for beside the running assembly, and nothing happens when
        ' it is missing. The "explore" verb with UseShellExecute opens the folder in the shell's
        ' file browser.
        If Directory.Exists(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Samples")) Then
            Dim sps As ProcessStartInfo = New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Samples"))
            sps.Verb = "explore"
            sps.UseShellExecute = True
            NativeControls.StartProcess(sps)
        End If
    End Sub

    'Plays the selected part in the project.
    Private Sub PlayPartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayPartToolStripButton.Click, PlayPartsToolStripMenuItem.Click
        ' Turns the selected parts into a looped play range and starts playback at its start.
        ' Nothing happens without a project.
        If Project IsNot Nothing Then
            'Stops playback if the project is currently playing.
            StopPlayback()
            ' The undo point is saved before the Headphones flags and loop settings change, so
            ' this whole setup can be undone as one step named "Setup Play Selection".
            UndoRedo.SaveUndo(Project, "Setup Play Selection")
            'Makes sure that the mode is set to none.
            If trkView.SpecialMode <> TrackView.SpecialModeEnum.None Then
                ' Any split or merge mode is cleared, with all four checks, so the track view is
                ' back in normal mode while playing.
                MergePartsToolStripMenuItem.Checked = False
                MergePartsToolStripButton.Checked = False
                SplitPartsToolStripMenuItem.Checked = False
                SplitPartsToolStripButton.Checked = False
                trkView.SpecialMode = TrackView.SpecialModeEnum.None
            End If
            'Loops through the part bounds to define the start and length of the play area:
            Dim s As Double = Double.PositiveInfinity
            ' s starts at +infinity and b at 0, so the first selected part wins the Min and later
            ' ones can only widen the range.
            Dim b As Double = 0
            For Each t In Project.Tracks
                ' Headphones is cleared on every track and set again only on tracks that hold at
                ' least one selected part; AllowTrackSolo is switched on later in this handler.
                t.Headphones = False
                For Each p In t.Parts
                    If (p.Selection.IsSelected) Then
                        t.Headphones = True
                        s = Math.Min(s, p.Start)
                        ' A part's end counts Start + Length + Repeats; for example, Start 2,
                        ' Length 1 and Repeats 1 give 4.
                        b = Math.Max(b, p.Start + p.Length + p.Repeats)
                    End If
                Next
            Next
            'Sets the Loop start and length values to be the start and length of the play selection:
            If (b > 0 AndAlso s < Double.PositiveInfinity) Then
                ' With nothing selected, s stays +infinity and b stays 0, so this block is skipped
                ' and nothing plays, though the undo point was still saved. For parts spanning 2
                ' to 4 and 5 to 6, LoopStart is 2 and LoopLength is 4.
                Project.LoopStart = s
                Project.LoopLength = b - s
                Project.LoopEnabled = True
                playControls.LoopButton.Checked = True
                'Sets the timeline positionning slider to be at the start of the play selection:
                SetPosition(s)
                Refresh()
                'Starts playback.
                player.Project = Project
                ' The player gets the project and start position before Play, so playback begins
                ' at the start of the selection, not at the old position.
                player.PlayPosition = s
                player.AllowTrackSolo = True
                player.Play()
                ' The Play button is checked by hand so the transport shows the playback started
                ' here.
                playControls.PlayButton.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the bottom editor panel. When it is already shown, the panel collapses and the
    ''' editor and library checks are cleared.
    ''' </summary>
    Private Sub EditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditorToolStripMenuItem.Click
        LibraryToolStripMenuItem.Checked = False
        If EditorToolStripMenuItem.Checked Then
            CollapseBottom()
            EditorToolStripMenuItem.Checked = False
            playControls.LibraryButton.Checked = False
            playControls.EditButton.Checked = False
        Else
            'Find out which editor they were using before:
            If drumEditor.Part IsNot Nothing Then
                ' The editor to show is picked by which one already holds a part: the drum editor
                ' first, then the audio editor, and otherwise rollEditor.
                SetSelectedControl(drumEditor)
            ElseIf (audEditor.audEdit.Part IsNot Nothing) Then
                SetSelectedControl(audEditor)
            Else
                SetSelectedControl(rollEditor)
            End If
            ' The panel is expanded after the control is selected, and the check states then show
            ' the editor, not the library.
            UnCollapseBottom()
            EditorToolStripMenuItem.Checked = True
            playControls.LibraryButton.Checked = False
            playControls.EditButton.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles the library in the bottom panel. The editor check is cleared first because the panel
    ''' shows one of the two at a time.
    ''' </summary>
    Private Sub LibraryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LibraryToolStripMenuItem.Click
        EditorToolStripMenuItem.Checked = False
        If LibraryToolStripMenuItem.Checked Then
            CollapseBottom()
            LibraryToolStripMenuItem.Checked = False
            playControls.LibraryButton.Checked = False
            playControls.EditButton.Checked = False
        Else
            UnCollapseBottom()
            SetSelectedControl(pBrowser)
            ' Focus moves to the browser so keyboard input goes to it right away.
            pBrowser.Focus()
            LibraryToolStripMenuItem.Checked = True
            playControls.LibraryButton.Checked = True
            playControls.EditButton.Checked = False
        End If
    End Sub

    Private Sub SpectrogramToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpectrogramToolStripMenuItem.Click
        ' A ratio of 1 is read as spectrogram off, both here and in
        ' AudioEditorToolStripMenuItem_DropDownOpening. Turning it on only sets 0.25 when the
        ' ratio is exactly 1, so a ratio the user already changed, for example 0.4, is kept.
        If SpectrogramToolStripMenuItem.Checked Then
            If audEditor.audEdit.WaveformSpectrumRatio = 1 Then
                audEditor.audEdit.WaveformSpectrumRatio = 0.25
            End If
        Else
            audEditor.audEdit.WaveformSpectrumRatio = 1
        End If
        audEditor.audEdit.Refresh()
    End Sub

    Private Sub AudioEditorToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles AudioEditorToolStripMenuItem.DropDownOpening
        ' The check is rebuilt from the current ratio each time the menu opens, so it follows
        ' changes made inside the editor.
        SpectrogramToolStripMenuItem.Checked = audEditor.audEdit.WaveformSpectrumRatio < 1
    End Sub

    Private Sub RightScaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightScaleToolStripMenuItem.Click
        ' The scale's visibility simply follows the menu item's check state; the left scale below
        ' works the same way.
        audEditor.sclRight.Visible = RightScaleToolStripMenuItem.Checked
    End Sub

    Private Sub LeftScaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftScaleToolStripMenuItem.Click
        audEditor.sclLeft.Visible = LeftScaleToolStripMenuItem.Checked
    End Sub

    Private Sub SpectrogramColorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpectrogramColorsToolStripMenuItem.Click
        SpectrumColorsForm.ShowDialog(Me)
    End Sub

    Private Sub TimeSelectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeSelectToolStripButton.Click
        audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.TimeSelect
    End Sub

    Private Sub FreqSelectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FreqSelectToolStripButton.Click
        audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.FrequencySelect
    End Sub

    Private Sub RectSelectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RectSelectToolStripButton.Click
        audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.RectangleFrequencySelect
    End Sub

    Private Sub LassoSelectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LassoSelectToolStripButton.Click
        audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.LassoFrequencySelect
    End Sub

    Private Sub audEditor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles audEditor.VisibleChanged
        ' The audio toolbar is shown only while the audio editor is visible.
        tlsAudio.Visible = audEditor.Visible
    End Sub

    Private Sub ShowMasterTrackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowMasterTrackToolStripMenuItem.Click
        ' Any open timeline type counts as open and is closed; opening always chooses the Volume
        ' timeline.
        If Project Is Nothing Then Return
        If Project.Selection.TimelineOpen <> TimelineType.None Then
            Project.Selection.TimelineOpen = TimelineType.None
            ShowMasterTrackToolStripMenuItem.Checked = False
        Else
            Project.Selection.TimelineOpen = TimelineType.Volume
            ShowMasterTrackToolStripMenuItem.Checked = True
        End If
        Refresh()
    End Sub

    Private Sub ProjectMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ProjectMenu.Opening
        ' Track pasting is offered only when the project is not read-only and CanPasteTrack
        ' reports something to paste.
        PasteTrackToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso CanPasteTrack()
    End Sub

    Public Function SaveProjectWork(ByVal obj As Object, ByVal bw As BackgroundWorker) As Object
        ' obj must be a SaveProjectArgs. The function returns Nothing, and callers only look at
        ' the result's Error.
        Dim args As SaveProjectArgs = CType(obj, SaveProjectArgs)
        args.Project.SavePackage(args.Filename)
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves to Filename, or asks for a new path when there is none or forceNew is set. On success
    ''' SaveNeeded is cleared, which AskToSave relies on to know whether the save worked.
    ''' </summary>
    Public Sub Save(Optional ByVal forceNew As Boolean = False)
        StopPlayback()
        If Project Is Nothing Then Return
        ' The Save As branch is taken when the project has never been saved or the caller forces a
        ' new file.
        If Filename = String.Empty Or forceNew Then 'Save As
            sfdSave.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments

            If sfdSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Try
                    Dim args As New SaveProjectArgs
                    ' Only the default name is replaced, so saving as "Song1" renames a "New
                    ' Project" to "Song1" but leaves a project the user named alone.
                    If Project.Name = "New Project" Then
                        Project.Name = Path.GetFileNameWithoutExtension(sfdSave.FileName)
                    End If
                    args.Project = Project
                    args.Filename = sfdSave.FileName
                    ' The worker's Error is rethrown so that the one Catch below reports every
                    ' failure.
                    Dim args2 = ProgressForm.DoWorkWithoutProgress("Saving Project", AddressOf SaveProjectWork, args, False, Me)
                    If args2.Error IsNot Nothing Then
                        Throw args2.Error
                    End If
                    ' Filename and SaveNeeded change only after the write succeeds; the Filename
                    ' setter also refreshes the title and the Revert item.
                    Filename = sfdSave.FileName
                    UndoRedo.SaveNeeded = False
                Catch ex As Exception
                    MessageBox.Show("There was an error saving the file. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        Else
            Try
                Dim args As New SaveProjectArgs
                args.Project = Project
                args.Filename = Filename
                Dim args2 = ProgressForm.DoWorkWithoutProgress("Saving Project", AddressOf SaveProjectWork, args, False, Me)
                If args2.Error IsNot Nothing Then
                    Throw args2.Error
                End If
                ' Only a successful write clears SaveNeeded; on failure it stays True, so
                ' AskToSave treats the save as not done.
                UndoRedo.SaveNeeded = False
            Catch ex As Exception
                MessageBox.Show("There was an error saving the file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' Recent documents and the title are refreshed on every path, including a cancelled dialog
        ' or a failed save.
        UpdateRecentDocs()
        UpdateFormText()
    End Sub

    Public Function OpenProjectWork(ByVal obj As Object, ByVal bw As BackgroundWorker) As Object
        ' The file is first read as XML. Any exception rewinds the stream to 0 and reads it again
        ' as a package, and an error from that second attempt leaves this function.
        Using strm As New FileStream(CStr(obj), FileMode.Open, FileAccess.Read)
            Try
                Return Project.OpenXML(strm, False, True) 'Try to open this file as an XML file (.zms)
            Catch ex As Exception
                strm.Position = 0
                Return Project.OpenPackage(strm) 'Opens this file as a package (.zmp)
            End Try
        End Using
    End Function

    Public Function Open(Optional ByVal owner As IWin32Window = Nothing) As Boolean
        ofdOpen.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' AndAlso means the file is opened only when the dialog returns OK; a missing owner falls
        ' back to this form.
        Return ofdOpen.ShowDialog(If(owner Is Nothing, Me, owner)) = Windows.Forms.DialogResult.OK AndAlso Open(ofdOpen.FileName, owner)
    End Function

    Public Function AskOpen(ByVal fname As String) As Boolean
        ' The file is opened only when the current work may be dropped.
        Return AskToSave() AndAlso Open(fname)
    End Function

    Public Function Open(ByVal fname As String, Optional ByVal owner As IWin32Window = Nothing) As Boolean
        StopPlayback()
        Dim ret As Boolean = False
        Try
            ' The worker's Error is rethrown into the Catch, which shows the message and returns
            ' False.
            Dim args = ProgressForm.DoWorkWithoutProgress("Loading Project", AddressOf OpenProjectWork, fname, False, If(owner Is Nothing, Me, owner))
            If args.Error IsNot Nothing Then
                Throw args.Error
            End If
            ' Open(Project) can still return False, when the user declines the track-limit prompt.
            ret = Open(CType(args.Result, Project), fname) 'args.Result is an opened project if there was no error.
        Catch ex As Exception
            MessageBox.Show("There was an error opening the file. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function

    Public Function Open(ByVal p As Project, Optional ByVal filepath As String = "") As Boolean
        StopPlayback()
        ' A project with more than 3 tracks needs the user's consent when DigestMatches is False.
        ' Answering No returns False and keeps the current project. Answering Yes goes on with the
        ' same steps as any other open.
        If p.Tracks.Count > 3 AndAlso AssemblyDigest.DigestMatches() = False Then
            If MessageBox.Show("The project you are trying to open contains more than 3 tracks. Only 3 tracks are allowed in the Lite version of Z-Maestro. Would you like to open this project as read-only?", "Track Limit", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If
        ' The project is installed first and the undo history cleared right after, so no undo step
        ' from the previous project can be applied to the new one.
        Project = p
        UndoRedo.ClearUndos()
        ' Assigning Filename also updates the title and enables Revert only for a non-empty path,
        ' so imports opened with "" start without a file.
        Filename = filepath
        SetPosition(0)
        UpdateRecentDocs()
        UpdateFormText()

        UpdateMidiIn()
        playControls.LoopButton.Checked = Project.LoopEnabled
        ' SaveNeeded is cleared after the loading steps, so the freshly opened project counts as
        ' unchanged.
        UndoRedo.SaveNeeded = False
        ' With looping on, playback is ready to start at the loop start; otherwise it starts at 0.
        If Project.LoopEnabled Then
            player.PlayPosition = Project.LoopStart
        Else
            player.PlayPosition = 0
        End If
        Refresh()

        Return True
    End Function

    Public Function ImportAudioProject(Optional ByVal owner As IWin32Window = Nothing) As Boolean
        ofdAudioImport.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
        'Add a supported format filter:
        ofdAudioImport.Filter = CodecManager.DecoderFileFilter
        Return ofdAudioImport.ShowDialog(If(owner Is Nothing, Me, owner)) = Windows.Forms.DialogResult.OK AndAlso ImportAudioProject(ofdAudioImport.FileName, owner)
    End Function

    Public Function ImportAudioProject(ByVal fname As String, Optional ByVal owner As IWin32Window = Nothing) As Boolean
        Try
            ' ImportAudioProjectWork receives the path. A Nothing result falls through to the
            ' final Return False.
            Dim args = ProgressForm.DoWork("Importing Audio", AddressOf ImportAudioProjectWork, fname, True, If(owner Is Nothing, Me, owner))
            If args IsNot Nothing AndAlso args.Error IsNot Nothing Then
                MessageBox.Show("There was an error opening the audio file. " & args.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            ElseIf args IsNot Nothing Then
                ' No path is passed, so Filename becomes "" and the first save of the imported
                ' project goes through Save As.
                Open(CType(args.Result, Project)) 'args.Result is an opened project if there was no error.
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("There was an error opening the audio file. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    Public Function ImportMIDIProject(Optional ByVal owner As IWin32Window = Nothing) As Boolean
        ofdMIDIImport.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
        If ofdMIDIImport.ShowDialog(If(owner Is Nothing, Me, owner)) = Windows.Forms.DialogResult.OK Then
            Return ImportMIDIProject(ofdMIDIImport.FileName, owner)
        Else
            Return False
        End If
    End Function

    Public Function ImportMIDIProject(ByVal fname As String, Optional ByVal owner As IWin32Window = Nothing) As Boolean
        Try
            ' The project is opened with an empty path, so, as with audio imports, the first save
            ' asks for a file name.
            Dim args = ProgressForm.DoWork("Importing MIDI", AddressOf ImportMIDIProjectWork, fname, False, If(owner Is Nothing, Me, owner))
            If args IsNot Nothing AndAlso args.Error IsNot Nothing Then
                MessageBox.Show("There was an error opening the MIDI file. " & args.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                Return Open(CType(args.Result, Project), "") 'args.Result is an opened project if there was no error.
            End If
        Catch ex As Exception
            MessageBox.Show("An error occurred while importing the MIDI file. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns True when the caller may discard the current project, and False when the user
    ''' cancels or a requested save does not clear SaveNeeded.
    ''' </summary>
    Public Function AskToSave() As Boolean
        StopPlayback()
        ' No prompt appears without unsaved changes or when the project is read-only; both cases
        ' return True at once.
        If UndoRedo.SaveNeeded = True AndAlso [ReadOnly] = False Then
            ' A TaskDialog is used where the platform supports it, with a plain Yes/No/Cancel
            ' MessageBox otherwise.
            If TaskDialog.IsPlatformSupported Then
                'Use a TaskDialog as a better MessageBox dialog
                Dim twtd As TaskDialog = New TaskDialog()
                twtd.InstructionText = "Do you want to save changes to " + Project.Name + "?"
                twtd.OwnerWindowHandle = Handle
                twtd.Caption = My.Application.Info.ProductName
                twtd.Cancelable = True
                Dim tdbYes As TaskDialogButton = New TaskDialogButton("Yes", "Save")
                tdbYes.Default = True
                Dim tdbNo As TaskDialogButton = New TaskDialogButton("No", "Don't Save")
                Dim tdbCancel As TaskDialogButton = New TaskDialogButton("Cancel", "Cancel")
                ' Each custom button closes the dialog with the matching TaskDialogResult, so the
                ' checks below can compare results directly.
                AddHandler tdbYes.Click, Sub(s As Object, ev As EventArgs) twtd.Close(TaskDialogResult.Yes)
                AddHandler tdbNo.Click, Sub(s As Object, ev As EventArgs) twtd.Close(TaskDialogResult.No)
                AddHandler tdbCancel.Click, Sub(s As Object, ev As EventArgs) twtd.Close(TaskDialogResult.Cancel)
                twtd.Controls.Add(tdbYes)
                twtd.Controls.Add(tdbNo)
                twtd.Controls.Add(tdbCancel)
                Dim tdResult As TaskDialogResult = twtd.Show()
                If tdResult = TaskDialogResult.Cancel Then
                    Return False
                End If
                If tdResult = TaskDialogResult.Yes Then
                    ' Save clears SaveNeeded only on success, so a cancelled Save As or a failed
                    ' write returns False and the caller keeps the current project.
                    Save()
                    Return Not UndoRedo.SaveNeeded
                End If
                ' Don't Save answers True, and the unsaved changes are dropped by the caller.
                Return True
            Else
                'Use a MessageBox dialog
                Dim ret As DialogResult = MessageBox.Show("Do you want to save your work?", "Save?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If ret = Windows.Forms.DialogResult.Cancel Then
                    Return False
                ElseIf ret = Windows.Forms.DialogResult.Yes Then
                    Save()
                    Return Not UndoRedo.SaveNeeded
                End If
                Return True
            End If
        Else
            Return True
        End If
    End Function

    Public Function ImportAudioCDProject(Optional ByVal owner As IWin32Window = Nothing) As Boolean
        If CDImportForm.ShowDialog(If(owner Is Nothing, Me, owner)) = Windows.Forms.DialogResult.OK Then
            Try
                ' ImportAudioProjectWork receives a stream with no name and takes the project name
                ' from this field, so track 3 becomes a project named "Track 3".
                ofdAudioImport.FileName = "Track " & CDImportForm.TrackNumber.ToString()
                Dim args = ProgressForm.DoWork("Importing Audio", AddressOf ImportAudioProjectWork, CDImportForm.GetAudioStream(), True, If(owner Is Nothing, Me, owner))
                If args IsNot Nothing AndAlso args.Error IsNot Nothing Then
                    MessageBox.Show("There was an error importing the audio track. " & args.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf args IsNot Nothing Then
                    Open(CType(args.Result, Project)) 'args.Result is an opened project if there was no error.
                    Return True
                End If
            Catch ex As Exception
                MessageBox.Show("There was an error importing the audio track. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Setting the path also refreshes the window title and the Revert menu item.
    ''' </summary>
    Public Property Filename() As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
            UpdateFormText()
            ' Revert is possible only when the project has a file on disk.
            RevertToLastSavedToolStripMenuItem.Enabled = Not (_filename = "")
        End Set
    End Property

    Private Sub playControls_BackwardClicked() Handles playControls.BackwardClicked
        ' Moves back 1.0 and clamps at 0, so a position of 0.4 goes to 0. While playing, the
        ' player is stopped, moved and restarted so the jump takes effect.
        If player.Playing Then
            player.Stop()
            player.PlayPosition = Math.Max(0, player.PlayPosition - 1.0)
            player.Play()
        Else
            SetPosition(Math.Max(0, timSlider.CurrentPosition - 1.0))
        End If
    End Sub

    Private Sub playControls_BeginningClicked() Handles playControls.BeginningClicked
        If player.Playing Then
            player.Stop()
            ' When looping and past the loop start, the first press goes to LoopStart and the next
            ' press goes to 0. With LoopStart 8 at position 10 it jumps to 8, and at 8 it jumps to
            ' 0 because the position is no longer greater than LoopStart.
            If Project.LoopEnabled AndAlso player.PlayPosition > Project.LoopStart Then
                player.PlayPosition = Project.LoopStart
            Else
                player.PlayPosition = 0
            End If
            player.Play()
        Else
            If Project.LoopEnabled AndAlso timSlider.CurrentPosition > Project.LoopStart Then
                SetPosition(Project.LoopStart)
            Else
                SetPosition(0)
            End If
        End If
    End Sub

    Private Sub playControls_FinishDrag(ByVal sender As Object, ByVal e As PlayControlStrip.FinishDragEventArgs) Handles playControls.FinishDrag
        ' Only a drag that changed the split is acted on.
        If playControls.SplitPosition <> e.OriginalPosition Then
            ' Dragged shut: CollapseBottom stores the current height, which is now 0, so the
            ' height from before the drag is written over it to restore later.
            If playControls.SplitPosition = 0 Then
                CollapseBottom()
                My.Settings.BottomPanelHeight = e.OriginalPosition
            ElseIf e.OriginalPosition = 0 Then
                ' Dragged open from 0: the checks are restored to match whichever of library or
                ' editor is showing.
                If pBrowser.Visible Then
                    playControls.LibraryButton.Checked = True
                    LibraryToolStripMenuItem.Checked = True
                Else
                    playControls.EditButton.Checked = True
                    EditorToolStripMenuItem.Checked = True
                End If
            Else
                ' Any other resize stores the new height as the one to restore later.
                My.Settings.BottomPanelHeight = BottomPanel.Height
            End If
        End If
    End Sub

    Private Sub playControls_ForwardClicked() Handles playControls.ForwardClicked
        ' Stepping forward happens only in record mode; otherwise ForwardStarted and
        ' ForwardFinished handle fast-forward by speed.
        If UIEvents.IsRecording Then
            If player.Playing Then
                player.Stop()
                player.PlayPosition = player.PlayPosition + 1.0
                player.Play()
            Else
                SetPosition(timSlider.CurrentPosition + 1.0)
            End If
        End If
    End Sub

    Private Sub playControls_ForwardFinished() Handles playControls.ForwardFinished
        ' On release, playback that was already running goes back to speed 1, and playback started
        ' only for the fast-forward is stopped.
        If Not UIEvents.IsRecording AndAlso player.Playing Then
            If wasPlaying Then
                player.Frequency = 1
            Else
                StopPlayback()
            End If
        End If
    End Sub

    Private Sub playControls_ForwardStarted() Handles playControls.ForwardStarted
        If Not UIEvents.IsRecording Then
            ' wasPlaying records whether playback was running before the press, so ForwardFinished
            ' knows whether to keep it.
            If player.Playing Then
                wasPlaying = True
            Else
                wasPlaying = False
                StartPlayback()
            End If
            ' Frequency 2 plays at double speed while the forward button is held.
            player.Frequency = 2
        End If
    End Sub

    Private Sub playControls_LoopSectionClicked() Handles playControls.LoopSectionClicked
        ' The loop flag follows the Loop button, and the refresh redraws the loop region.
        Project.LoopEnabled = playControls.LoopButton.Checked
        Refresh()
    End Sub

    Private Sub playControls_PlayClicked() Handles playControls.PlayClicked
        ' In record mode Play toggles recording. Stopping clears IsRecording on each recording
        ' track and raises the leave event for it, then the event for all tracks.
        If UIEvents.IsRecording Then
            If recordView.IsRecording Then
                recordView.Stop()
                For Each t In Project.Tracks
                    If t.Selection.IsRecording Then
                        t.Selection.IsRecording = False
                        UIEvents.RaiseLeaveTrackRecordMode(t)
                    End If
                Next
                UIEvents.RaiseLeaveAllRecordMode()
                playControls.PlayButton.Checked = False
            Else
                recordView.Start()
                playControls.PlayButton.Checked = True
            End If
        Else
            ' Outside record mode Play toggles normal playback.
            If player.Playing = False Then
                StartPlayback()
            Else
                StopPlayback()
            End If
        End If
    End Sub

    'Collapses the bottom panel without unchecking the checked objects associated with it:
    Private Sub playControls_SwitchToCollapsedEvent() Handles playControls.SwitchToCollapsedEvent
        CollapseBottom()
    End Sub

    Private Sub CollapseBottom()
        ' All four checks are cleared and the current height is saved before the panel is zeroed.
        ' Zeroing first would store 0 as the height to restore.
        EditorToolStripMenuItem.Checked = False
        LibraryToolStripMenuItem.Checked = False
        playControls.EditButton.Checked = False
        playControls.LibraryButton.Checked = False
        My.Settings.BottomPanelHeight = BottomPanel.Height
        BottomPanel.Height = 0
    End Sub

End Class
