' Implements the main window's menu and toolbar commands: startup file handling, track creation,
' deletion and reordering, undo and redo, new, open, save and revert, help and dialogs, and MIDI
' import and export plus audio export. Each command that edits the project calls UndoRedo.SaveUndo
' before the change, so an undo restores the earlier state. The export and import work functions
' run on a BackgroundWorker through ProgressForm.DoWork and get their inputs from an argument
' object filled in by the matching click handler. Audio export borrows the form's player, which it
' sets up for rendering and then restores in a Finally block.
Imports ZMaestro
Imports ZMaestro.DOM
Imports GalneRia.GraphiteStyle
Imports ZMaestro.Codecs
Imports System.ComponentModel
Imports ZMaestro.Progress
Imports System.Threading
Imports System.Collections.ObjectModel

Partial Public Class MainForm
    Inherits GraphiteForm

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Audio setup runs on a thread-pool thread so the form can finish showing without waiting
        ' for it.
        ThreadPool.QueueUserWorkItem(AddressOf InitializeAudioInBackground)
        My.Application.CloseSplash()
        ' The first command-line argument picks the action from its extension, compared in lower
        ' case: .zmm opens, .zmp imports a part library, .mid or .midi imports MIDI, and any other
        ' extension goes to audio import.
        If My.Application.CommandLineArgs.Count > 0 Then
            Dim argFile = My.Application.CommandLineArgs(0)
            If argFile.ToLower.EndsWith("." + "zmm".ToLower) Then
                Open(argFile, Nothing)
            ElseIf argFile.ToLower.EndsWith("." + "zmp".ToLower) Then
                If MessageBox.Show(Me, "Would you like to try importing this part library into Z-Maestro?", "Import", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Try
                        Dim fi As New IO.FileInfo(argFile)
                        ' The library is copied into the user part-library folder only if no file
                        ' with the same name is there yet, so an existing library is never
                        ' overwritten.
                        If Not IO.File.Exists(IO.Path.Combine(PartLibraries.PartLibraries.GetUserFolderPath(), fi.Name)) Then
                            fi.CopyTo(IO.Path.Combine(PartLibraries.PartLibraries.GetUserFolderPath(), fi.Name))
                        Else
                            MessageBox.Show("Could not import the part library. The file or a file with the same name already exists in your part library folder.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Catch ex As Exception
                        MessageBox.Show("There was an error while importing the part library. It may not have been a valid file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            ElseIf argFile.ToLower.EndsWith(".mid") OrElse argFile.ToLower.EndsWith(".midi") Then
                ImportMIDIProject(argFile, Nothing)
            Else
                ImportAudioProject(argFile, Nothing)
            End If
        Else
            ' The current project reference is kept so that a reference comparison after the
            ' welcome dialog shows whether the dialog replaced the project, for example by
            ' creating or opening one. Only in that case are the project properties offered.
            Dim lastProj = Project
            WelcomeForm.ShowDialog(Me)
            If lastProj IsNot Project AndAlso My.Settings.ShowProjectProps Then
                ProjectPropertiesForm.ShowDialog(Me)
                UpdateFormText()
            End If
        End If

        If My.Settings.ShowPiano Then
            PianoForm.Show(Me)
            PianoToolStripMenuItem.Checked = True
        End If
    End Sub

    Public Sub RecentDocsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Recent-document menu items carry the file path in their Tag.
        Open(CStr(DirectCast(sender, System.Windows.Forms.ToolStripItem).Tag), Nothing)
    End Sub

    Private Sub MoveUpTrackToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpTrackToolStripButton.Click, MoveTracksUpToolStripMenuItem.Click
        ' The undo snapshot is taken before any track moves.
        UndoRedo.SaveUndo(Project, "Move Track Up")

        ' The selected tracks are gathered first so that the track list is not changed while it is
        ' being enumerated.
        Dim selTracks As New Collection(Of Track)
        For Each t As Track In Project.Tracks
            If t.Selection.IsSelected Then
                selTracks.Add(t)
            End If
        Next

        ' Tracks are moved in list order, and a track at index 0 wraps to the end. Example with
        ' A,B,C where B and C are selected: B goes from 1 to 0, giving B,A,C, then C goes from 2
        ' to 1, giving B,C,A. The selected block moves up together.
        For Each t In selTracks
            Dim n = Project.Tracks.IndexOf(t)
            Project.Tracks.Remove(t)
            If n = 0 Then
                Project.Tracks.Insert(Project.Tracks.Count, t)
            Else
                Project.Tracks.Insert(n - 1, t)
            End If
        Next
        Me.Refresh()
    End Sub

    Private Sub MoveDownTrackToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownTrackToolStripButton.Click, MoveTracksDownToolStripMenuItem.Click

        UndoRedo.SaveUndo(Project, "Move Track Down")

        Dim selTracks As New Collection(Of Track)
        For Each t As Track In Project.Tracks
            If t.Selection.IsSelected Then
                selTracks.Add(t)
            End If
        Next

        Dim totCount = Project.Tracks.Count
        ' Tracks are processed from the bottom up. In top-down order the moves would cancel out:
        ' with A,B,C and A,B selected, A would move to 1 (B,A,C) and B would then move back to 1
        ' (A,B,C). Bottom-up gives A,C,B and then C,A,B.
        For i As Integer = selTracks.Count - 1 To 0 Step -1
            Dim tr = selTracks(i)
            Dim n = Project.Tracks.IndexOf(tr)
            Project.Tracks.Remove(tr)
            ' totCount is read before the loop. It still matches the list size when the check is
            ' made, because each track is removed and reinserted. A track that was last wraps to
            ' index 0.
            If n = totCount - 1 Then
                Project.Tracks.Insert(0, tr)
            Else
                Project.Tracks.Insert(n + 1, tr)
            End If
        Next
        Me.Refresh()
    End Sub
    Private Sub PianoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PianoToolStripMenuItem.Click
        ' The piano window's visibility follows the menu item's Checked state.
        PianoForm.Visible = PianoToolStripMenuItem.Checked
    End Sub

    Private Sub ProjectPropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectPropertiesToolStripMenuItem.Click, ProjPropsToolStripMenuItem.Click
        StopPlayback()
        ' A read-only project gets no undo snapshot, and the dialog's OK button is disabled, so
        ' the properties can be viewed but not applied.
        If Not Me.ReadOnly Then
            UndoRedo.SaveUndo(Project, "Change Project Properties")
        End If
        ProjectPropertiesForm.Project = Project
        ProjectPropertiesForm.Filename = Filename
        ProjectPropertiesForm.btnOK.Enabled = Not [ReadOnly]
        ProjectPropertiesForm.ShowDialog(Me)
        UpdateFormText()
        Me.Refresh()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click, OpenToolStripButton.Click
        If AskToSave() Then
            Open()
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Save(True)
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click, HelpToolStripButton.Click
        Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.TableOfContents)
    End Sub

    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Find, "Welcome")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox.ShowDialog(Me)
    End Sub

    Private Sub NewTrackToolStripButton_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles NewTrackToolStripMenuItem.DropDownItemClicked, NewTrackToolStripButton.DropDownItemClicked, NewTrackToolStripMenuItem2.DropDownItemClicked
        ' Unless AssemblyDigest.DigestMatches returns true, a project that already has three or
        ' more tracks cannot get another one, and the resource message is shown instead.
        If AssemblyDigest.DigestMatches() OrElse Project.Tracks.Count < 3 Then
            UndoRedo.SaveUndo(Project, "Create Track")
            Dim newTrk As DOM.Track = Nothing

            ' The three menus that create tracks share this handler. Each track type is matched
            ' against its item in every menu.
            If e.ClickedItem Is NewSoftwareInstrumentTrackToolStripMenuItem OrElse e.ClickedItem Is InstrumentTrackToolStripMenuItem OrElse e.ClickedItem Is InstTrackToolStripMenuItem Then
                newTrk = New MIDITrack
            ElseIf e.ClickedItem Is NewDrumTrackToolStripMenuItem OrElse e.ClickedItem Is DrumTrackToolStripMenuItem OrElse e.ClickedItem Is DrumTrackToolStripMenuItem2 Then
                newTrk = New MIDIDrumTrack
            ElseIf e.ClickedItem Is NewAudioTrackToolStripMenuItem OrElse e.ClickedItem Is AudioTrackToolStripMenuItem OrElse e.ClickedItem Is AudioTrackToolStripMenuItem2 Then
                newTrk = New AudioTrack
            ElseIf e.ClickedItem Is NewVideoTrackToolStripMenuItem OrElse e.ClickedItem Is VideoTrackToolStripMenuItem OrElse e.ClickedItem Is VideoTrackToolStripMenuItem2 Then
                newTrk = New VideoTrack
            ElseIf e.ClickedItem Is NewTextTrackToolStripMenuItem OrElse e.ClickedItem Is TextTrackToolStripMenuItem OrElse e.ClickedItem Is TextTrackToolStripMenuItem2 Then
                newTrk = New TextTrack
            End If

            ' All existing tracks are deselected so that the new track, appended at the end, is
            ' the only selected track.
            For Each t As DOM.Track In Project.Tracks
                t.Selection.IsSelected = False
            Next

            newTrk.Selection.IsSelected = True
            newTrk.Name = "New Track"
            Project.Tracks.Add(newTrk)
            trkHeading.Invalidate()
            trkView.Invalidate()
        Else
            MessageBox.Show(My.Resources.LiteTrackMessage, My.Resources.LiteCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub DeleteTrackToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTrackToolStripMenuItem.Click, DeleteTrackToolStripButton.Click
        UndoRedo.SaveUndo(Project, "Delete Track")

        ' Selected tracks are gathered before any removal. A track that is in record mode is taken
        ' out of it, and the leave event is raised while the track is still in the project.
        Dim selTracks As New Collection(Of Track)
        For Each t As Track In Project.Tracks
            If t.Selection.IsSelected Then
                selTracks.Add(t)
                If t.Selection.IsRecording Then
                    t.Selection.IsRecording = False
                    UIEvents.RaiseLeaveTrackRecordMode(t)
                End If
            End If
        Next

        For Each t In selTracks
            Project.Tracks.Remove(t)
        Next
        trkHeading.Invalidate()
        trkView.Invalidate()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click, SaveToolStripButton.Click
        Save(False)
    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        If UndoRedo.CanUndo Then
            ' Undo returns the project to use from now on, and it replaces the current one. The
            ' view is refreshed even when nothing could be undone.
            Project = UndoRedo.Undo(Project)
        End If
        Me.Refresh()
    End Sub

    Private Sub RedoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click
        If UndoRedo.CanRedo Then
            ' Works like undo: the returned project replaces the current one.
            Project = UndoRedo.Redo(Project)
        End If
        Me.Refresh()
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click, NewToolStripButton.Click
        ' Playback is stopped before the save prompt. If the user cancels the prompt, the project
        ' is kept, but playback stays stopped.
        StopPlayback()
        If AskToSave() Then
            SetPosition(0.0)
            Project = GetDefaultProject()
            Filename = ""
            ' The undo history is cleared so that snapshots of the old project cannot be restored
            ' over the new one.
            UndoRedo.ClearUndos()
            Me.Refresh()
            UpdateMidiIn()
            If My.Settings.ShowProjectProps Then ProjectPropertiesForm.ShowDialog(Me)
        End If
    End Sub

    Private Sub RevertToLastSavedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevertToLastSavedToolStripMenuItem.Click
        ' Reverting reopens the file at the current Filename. A failure to load is caught and
        ' reported, and the project in memory is not replaced.
        If MessageBox.Show("Are you sure you want to revert back to the last saved copy of this project? All of your changes since the last save will be deleted.", "Revert to Last Saved", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Try
                Open(Filename, Nothing)
            Catch ex As Exception
                MessageBox.Show("There was a problem loading the last saved copy and Z-Maestro couldn't revert to it.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    Private Sub DrumSetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrumSetToolStripMenuItem.Click
        DrumSetForm.Visible = DrumSetToolStripMenuItem.Checked
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        ' The options dialog always opens on its first tab, and MIDI input is refreshed only when
        ' the user confirms with OK.
        OptionsForm.TabControl1.SelectedIndex = 0
        If OptionsForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            UpdateMidiIn()
        End If
    End Sub

    Private Function MIDIExportWork(ByVal args As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object
        ' Runs on the background worker. The output file is created or truncated before any track
        ' is written.
        Dim meArgs As MIDIExportArgs = DirectCast(args, MIDIExportArgs)
        Dim fi As New System.IO.FileInfo(meArgs.Filename)
        Using fs As System.IO.FileStream = fi.Open(IO.FileMode.Create)
            Dim mw As New MIDIWriter()
            mw.MIDIStream = fs
            mw.Project = meArgs.Project
            mw.WriteHeader()
            ' Melodic MIDI tracks get channels in order starting at 0, and channel 9 is skipped
            ' because it is kept for drum tracks. For example, the ninth melodic track gets
            ' channel 8 and the tenth gets 10, while every drum track is written to channel 9.
            Dim curMIDITrack As Byte = 0
            For Each t As Track In Project.Tracks
                ' If the export is cancelled partway, the file is closed and the tracks written so
                ' far stay in it.
                If bw.CancellationPending Then
                    fs.Close()
                    Return Nothing
                ElseIf t.Type = TrackPartType.MIDI Then
                    mw.WriteMIDITrack(t, curMIDITrack)
                    curMIDITrack += 1
                    If curMIDITrack = 9 Then curMIDITrack += 1
                ElseIf t.Type = TrackPartType.MIDIDrum Then
                    mw.WriteMIDITrack(t, 9)
                Else
                    MessageBox.Show("The track " & t.Name & " is an audio track and therefore cannot be exported to a MIDI file.", "Audio Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Progress is the share of tracks handled so far. For the third of four tracks, 3
                ' / 4 * 100 gives 75.
                bw.ReportProgress((Project.Tracks.IndexOf(t) + 1) / Project.Tracks.Count * 100)
            Next
            fs.Close()
        End Using
        Return Nothing
    End Function

    Private Sub ExportToMIDIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToMIDIToolStripMenuItem.Click
        StopPlayback()
        sfdMIDIExport.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
        If sfdMIDIExport.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Dim meArgs As New MIDIExportArgs
            meArgs.Project = Project
            meArgs.Filename = sfdMIDIExport.FileName

            ' The file name and the project are handed to MIDIExportWork through a MIDIExportArgs
            ' object.
            ProgressForm.DoWork("Exporting Project", New ProgressForm.DoWorkWithProgress(AddressOf MIDIExportWork), meArgs, True, Me)
        End If
    End Sub

    Private Function ExportAudioWork(ByVal obj As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object
        Dim eaArgs As ExportAudioArgs = DirectCast(obj, ExportAudioArgs)

        Dim duraMeasures As Double

        Dim progTracker As New ZMaestro.Progress.TaskProgress
        Dim progReporter = New BackgroundWorkerProgress(bw, progTracker)
        Try
            ' Solo export is kept on only when at least one track has Headphones set. The loop
            ' clears Solo when it finds such a track, and the negation then flips it back to true.
            ' If no track has Headphones, Solo stays true through the loop and the negation turns
            ' it off, so all tracks are exported.
            If eaArgs.Solo Then
                For Each t In eaArgs.Project.Tracks
                    If t.Headphones Then eaArgs.Solo = False : Exit For
                Next
                eaArgs.Solo = Not eaArgs.Solo
            End If

            ' The length in measures is the largest value of Start + Length + Repeats among the
            ' parts of the tracks being exported. With solo on, only tracks that have Headphones
            ' set are counted.
            For Each t In eaArgs.Project.Tracks
                If Not eaArgs.Solo OrElse t.Headphones Then
                    For Each p In t.Parts
                        duraMeasures = Math.Max(duraMeasures, p.Start + p.Length + p.Repeats)
                    Next
                End If
            Next

            eaArgs.Player.SampleRate = eaArgs.SampleRate
            Const bps As Integer = 16
            Dim numChannels = 2
            Dim wf As New ZMaestro.Codecs.WaveFormat(eaArgs.SampleRate, bps, numChannels)
            Using fs As New IO.FileStream(eaArgs.Filename, IO.FileMode.Create)
                Using wea = CodecManager.EncoderFromFilename(eaArgs.Filename).GetWriter(fs, eaArgs.Config)
                    Dim samplesTotal As Double
                    ' Here samplesTotal is first a duration in seconds: 60 / tempo gives seconds
                    ' per beat, and the factor 4 makes it seconds per measure. At tempo 120 a
                    ' measure lasts 2 s, so 10 measures plus 2 extra seconds make 22 s. A looped
                    ' section uses the loop length and starts at the loop start, and in that case
                    ' no extra seconds are added.
                    samplesTotal = 60.0 / eaArgs.Project.Tempo * 4
                    If eaArgs.LoopingSect AndAlso eaArgs.Project.LoopEnabled Then
                        samplesTotal *= eaArgs.Project.LoopLength
                        eaArgs.Player.PlayPosition = eaArgs.Project.LoopStart
                    Else
                        eaArgs.Player.PlayPosition = 0
                        samplesTotal *= duraMeasures
                        samplesTotal += eaArgs.ExtraSeconds
                    End If
                    ' Rendering is done in chunks of up to 30 seconds, and each chunk gets a
                    ' progress weight equal to its share of the total time. For 75 s there are 3
                    ' chunks, weighted 30/75 = 0.4, 0.4 and (75 - 60) / 75 = 0.2.
                    Dim cycleProgs(CInt(Math.Ceiling(samplesTotal / 30) - 1)) As Double
                    cycleProgs(cycleProgs.Length - 1) = (samplesTotal - 30 * (cycleProgs.Length - 1)) / samplesTotal
                    For curCycle As Integer = 0 To cycleProgs.Length - 2
                        cycleProgs(curCycle) = 30 / samplesTotal
                    Next
                    progTracker.StartFractionedTask(cycleProgs)

                    ' From this point on samplesTotal counts sample frames. For example, 75 s at
                    ' 44100 Hz gives 3,307,500 frames.
                    samplesTotal *= eaArgs.SampleRate
                    Dim buff() As Byte

                    eaArgs.Player.InitForRender()
                    eaArgs.Player.Project = eaArgs.Project
                    eaArgs.Player.AllowTrackSolo = eaArgs.Solo

                    eaArgs.Player.InterpolationType = ZMaestro.Playback.InterpolationType.Cubic

                    Dim curSamples As Long = 0
                    ' The loop bound is the total frame count times wf.nBlockAlign, so it is
                    ' measured in bytes, the same unit as curSamples.
                    While curSamples < CInt(Math.Floor(samplesTotal) * wf.nBlockAlign)
                        ' Each buffer holds the frames still to be rendered, curSamples /
                        ' nBlockAlign being the frames already done, capped at 30 seconds of
                        ' frames. This keeps each pass lined up with one progress weight in
                        ' cycleProgs, and NextTask moves on to the next weight after each pass.
                        ReDim buff(CInt(Math.Min(Math.Ceiling(samplesTotal - curSamples / wf.nBlockAlign), 30 * eaArgs.SampleRate) * wf.nBlockAlign - 1))
                        eaArgs.Player.RenderSegment(buff, 0, buff.Length, wf, progTracker)
                        wea.Write(buff, 0, buff.Length)
                        curSamples += buff.Length
                        progTracker.NextTask()
                    End While
                End Using
            End Using

            ' If the user asked for it, the finished file is opened with its associated
            ' application through the shell.
            If eaArgs.Launch Then
                Dim launchInfo As New ProcessStartInfo(eaArgs.Filename)
                launchInfo.UseShellExecute = True
                NativeControls.StartProcess(launchInfo)
            End If
        Finally
            ' The player leaves render mode and goes back to a sample rate of 22050, even if the
            ' export failed.
            eaArgs.Player.UninitForRender()
            eaArgs.Player.SampleRate = 22050
        End Try
        Return Nothing
    End Function
    Private Sub ExportToAudioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToAudioToolStripMenuItem.Click
        StopPlayback()
        ' Export is refused while any non-one-shot audio part is still syncing to the tempo. Every
        ' part of an audio track is treated as an AudioPart.
        For Each t In Project.Tracks
            If t.Type = TrackPartType.Audio Then
                For Each p As AudioPart In t.Parts
                    If Not p.OneShot AndAlso p.IsRenderingSync Then
                        MessageBox.Show("Please wait for all adaptive audio parts to finish syncing to your project's tempo. Progress can be monitored in the bottom right.", "Audio Syncing", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Next
            End If
        Next

        sfdAudioExport.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
        ' The encoder, and therefore the output format, is chosen from the extension of the chosen
        ' file name. The export sample rate is taken from the encoder configuration.
        sfdAudioExport.Filter = CodecManager.EncoderFileFilter
        If sfdAudioExport.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ExportOptionsForm.Encoder = CodecManager.EncoderFromFilename(sfdAudioExport.FileName)
            If ExportOptionsForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim eaArgs As New ExportAudioArgs
                eaArgs.Project = Me.Project
                eaArgs.Filename = sfdAudioExport.FileName
                eaArgs.Player = Me.player
                eaArgs.Config = ExportOptionsForm.Config
                eaArgs.SampleRate = eaArgs.Config.Format.nSamplesPerSec
                eaArgs.ExtraSeconds = ExportOptionsForm.ExtraSeconds
                eaArgs.Launch = ExportOptionsForm.PostLaunch
                eaArgs.LoopingSect = ExportOptionsForm.RespectLooping
                eaArgs.Solo = ExportOptionsForm.RespectSolo

                Dim rwcea = ProgressForm.DoWork("Exporting Project", New ProgressForm.DoWorkWithProgress(AddressOf ExportAudioWork), eaArgs, True, Me)
                ' An error raised by the background work is reported from the result that DoWork
                ' returns.
                If rwcea IsNot Nothing AndAlso rwcea.Error IsNot Nothing Then MessageBox.Show("An error occurred while exporting the project. " + rwcea.Error.Message)
            End If
        End If

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub HelpToolStripStatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the help topic for the control that has focus. Both note editors share one topic,
        ' and both recorders share another. Any other focus opens the help file at its default
        ' page.
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "parts.html")
            Case UIEvents.ControlFocusedEnum.TrackHeadingView
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "tracks.html")
            Case UIEvents.ControlFocusedEnum.RollEditor
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "editing.html")
            Case UIEvents.ControlFocusedEnum.DrumEditor
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "editing.html")
            Case UIEvents.ControlFocusedEnum.InstRecorder
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "recording.html")
            Case UIEvents.ControlFocusedEnum.PartLibrary
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "partlibrary.html")
            Case UIEvents.ControlFocusedEnum.AudioEditor
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "audio.html")
            Case UIEvents.ControlFocusedEnum.AudioRecorder
                Help.ShowHelp(Me, My.Settings.HelpName, HelpNavigator.Topic, "recording.html")
            Case Else
                Help.ShowHelp(Me, My.Settings.HelpName)
        End Select
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        ' Select All applies only to the focused editor or view. Any other focus selects nothing,
        ' but the form is still refreshed.
        Select Case UIEvents.FocusedControl
            Case UIEvents.ControlFocusedEnum.TrackView
                trkView.SelectAll()
            Case UIEvents.ControlFocusedEnum.TrackHeadingView
                trkHeading.SelectAll()
            Case UIEvents.ControlFocusedEnum.RollEditor
                rollEditor.SelectAll()
            Case UIEvents.ControlFocusedEnum.DrumEditor
                drumEditor.SelectAll()
            Case UIEvents.ControlFocusedEnum.AudioEditor
                audEditor.audEdit.SelectAll()
        End Select

        Me.Refresh()
    End Sub

    Private Sub ProjectInstrumentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectInstrumentsToolStripMenuItem.Click
        StopPlayback()
        SoundFontForm.Project = Project
        SoundFontForm.btnOK.Enabled = Not [ReadOnly]
        ' The undo snapshot is saved before the dialog opens, and MIDI input is refreshed only
        ' when the dialog returns OK.
        If Not [ReadOnly] Then UndoRedo.SaveUndo(Project, "Change Project Soundfonts")
        If SoundFontForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            UpdateMidiIn()
        End If
    End Sub

    ''' <summary>
    ''' Runs as background work. The path arrives as the argument, and the file is read through a
    ''' ProgressStream so that reading can be tracked as progress.
    ''' </summary>
    Friend Function ImportMIDIProjectWork(ByVal obj As Object, bw As System.ComponentModel.BackgroundWorker) As Object
        Dim importPath As String = CStr(obj)
        Using fs = New System.IO.FileStream(importPath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim ps = New ProgressStream(fs)
            Dim progRep = New BackgroundWorkerProgress(bw, ps)
            Dim imported = MIDIReader.MIDIToProject(ps)
            fs.Close()
            ' The imported project takes its name from the file name without its extension, for
            ' example "song" for "song.mid". The project is returned as the worker's result.
            imported.Name = IO.Path.GetFileNameWithoutExtension(importPath)
            Return imported
        End Using
    End Function
End Class
