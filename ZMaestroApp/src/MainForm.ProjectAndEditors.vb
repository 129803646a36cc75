' Wires the main window to one current project. Setting Project hands that project to the player
' and to every view and dialog, clears the part editors, and recomputes a read-only flag that
' gates the editing and saving tools. The constructor arranges the tool strips, subscribes to
' shared UI, undo, volume and update events, installs a one-track default project and starts a 100
' ms timer that feeds output peaks to the meter. Position changes from the player or the track
' view all go through SetPosition, which moves every cursor together. Selecting a part routes it
' to the editor that matches its type and clears the other editors.
Option Strict On
Imports ZMaestro.Playback
Imports ZMaestro
Imports GalneRia.GraphiteStyle

Partial Public Class MainForm
    Inherits GraphiteForm

    ''' <summary>
    ''' Shared playback engine. The constructor points UIEvents.Player at it, and its
    ''' PlayPositionChanged event drives SetPosition.
    ''' </summary>
    Private WithEvents player As New ProjectPlayer()
    Private WithEvents levelTimer As New Timer()
    ''' <summary>
    ''' Time of the last cursor update accepted during playback. SetPosition compares against it to
    ''' drop updates that arrive less than 10 ms apart.
    ''' </summary>
    Private lastSetPositionTime As Date = Now
    Public ReadOnly Property LowLevelPlayer() As ProjectPlayer
        Get
            Return player
        End Get
    End Property

    Public Property Project() As DOM.Project
        Get
            Return _project
        End Get
        Set(ByVal value As DOM.Project)

            _project = value

            ' The editors are cleared before the new project is handed out, so none of them keeps
            ' a part from the old project.
            rollEditor.Part = Nothing
            audEditor.audEdit.Part = Nothing
            drumEditor.Part = Nothing

            trkHeading.Project = Project()
            trkView.Project = Project()

            player.Project = Project()
            ProjectPropertiesForm.Project = Project()
            playControls.Project = Project()
            SoundFontForm.Project = Project()
            timSlider.Project = Project()
            recordView.Project = Project()

            ' ReadOnly is read only after _project is set, because it counts the new project's
            ' tracks.
            trkHeading.ReadOnly = [ReadOnly]
            trkView.ReadOnly = [ReadOnly]

            rollEditor.ReadOnly = [ReadOnly]
            audEditor.audEdit.ReadOnly = [ReadOnly]
            drumEditor.ReadOnly = [ReadOnly]

            tlsPart.Enabled = Not ([ReadOnly])
            tlsTrack.Enabled = Not ([ReadOnly])
            SplitPartsToolStripMenuItem.Enabled = Not ([ReadOnly])
            PlayPartsToolStripMenuItem.Enabled = Not ([ReadOnly])
            MergePartsToolStripMenuItem.Enabled = Not ([ReadOnly])
            SaveAsToolStripMenuItem.Enabled = Not ([ReadOnly])
            SaveToolStripButton.Enabled = Not ([ReadOnly])
            SaveToolStripMenuItem.Enabled = Not ([ReadOnly])
            ExportToToolStripMenuItem.Enabled = Not ([ReadOnly])

            TrackToolStripMenuItem.Enabled = Not ([ReadOnly])
            NewTrackToolStripMenuItem2.Enabled = Not ([ReadOnly])

            ' The title shows the project name and the read-only marker, so it is rebuilt for
            ' every new project.
            UpdateFormText()

            Refresh()

        End Set
    End Property

    ''' <summary>
    ''' True only when the project has more than three tracks and DigestMatches returns False. For
    ''' example, three tracks always gives False, and four tracks gives True unless the digest
    ''' matches. A project must already be assigned.
    ''' </summary>
    Public ReadOnly Property [ReadOnly]() As Boolean

        Get

            If Project().Tracks.Count <= 3 Then Return False

            If AssemblyDigest.DigestMatches() Then Return False

            Return True

        End Get

    End Property

    Private _filename As String = ""
    Private wasPlaying As Boolean = False
    Private resumeAfterDrag As Boolean = False
    ''' <summary>
    ''' Synthesizer whose gain follows the global playback volume while it is engaged.
    ''' </summary>
    Friend FluidSynthPlayBack As New ZMaestro.Playback.LowLevel.FluidSynthSynthesizer
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        AddHandler UndoRedo.UndoRedoUpdate, AddressOf UndoRedoHandler
        ' Called once directly so the Undo and Redo items start in the correct state before any
        ' undo event fires.
        UndoRedoHandler()

        UIEvents.Player = player
        AddHandler UIEvents.EnterRecordMode, AddressOf OnRecordModeEnter
        AddHandler UIEvents.LeaveTrackRecordMode, AddressOf OnRecordModeLeave
        AddHandler UIEvents.LeaveAllRecordMode, AddressOf OnRecordModeLeave
        AddHandler UIEvents.FocusControlChanged, AddressOf ControlFocusChanged
        AddHandler ZMaestro.DOM.AudioPart.SyncProgressChanged, AddressOf AudioPartSyncProgress
        AddHandler audEditor.audEdit.ToolTypeChanged, AddressOf AudioEditorToolChanged

        AddHandler UpdatesForm.UpdateReady, AddressOf UpdateAvailable

        AddHandler ZMaestro.Playback.VolumeManager.PlaybackVolumeChanged, AddressOf Me.VolumeManager_PlaybackVolumeChanged

        HelpProvider1.HelpNamespace = My.Settings.HelpName

        ' The panel is emptied and rejoined so the menu sits alone in row 0 and all tool strips
        ' share row 1 in a fixed order.
        MainToolStripContainer.TopToolStripPanel.Controls.Clear()

        MainToolStripContainer.TopToolStripPanel.Join(mnuMain, 0)
        MainToolStripContainer.TopToolStripPanel.Join(tlsAudio, 1)
        MainToolStripContainer.TopToolStripPanel.Join(tlsPart, 1)
        MainToolStripContainer.TopToolStripPanel.Join(tlsTrack, 1)
        MainToolStripContainer.TopToolStripPanel.Join(tlsMain, 1)

        tlsAudio.Visible = False
        tlsPart.Visible = True
        tlsTrack.Visible = True
        tlsMain.Visible = True

        ' The purchase entries and their separators appear only when the digest does not match.
        BuyNowToolStripMenuItem.Visible = Not (AssemblyDigest.DigestMatches())
        ToolStripSeparator12.Visible = Not (AssemblyDigest.DigestMatches())
        BuyNowToolStripButton.Visible = Not (AssemblyDigest.DigestMatches())
        BuyNowToolStripSeparator.Visible = Not (AssemblyDigest.DigestMatches())

        Mover()

        ' A saved height above zero reopens the bottom panel. Otherwise the current height is
        ' stored so there is a value to restore later.
        If My.Settings.BottomPanelHeight > 0 Then
            UnCollapseBottom()
        Else
            My.Settings.BottomPanelHeight = BottomPanel.Height
        End If

        BackColor = GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0)
        CustomScrollableControl.SetupContainer(trkView)
        CustomScrollableControl.SetupContainer(rollEditor)
        CustomScrollableControl.SetupContainer(drumEditor)

        SetSelectedControl(rollEditor)
        zomBar.Value = My.Settings.MeasureSize

        trkView.ProjectMenu = ProjectMenu
        trkHeading.ProjectMenu = ProjectMenu

        NewVideoTrackToolStripMenuItem.Visible = False
        VideoTrackToolStripMenuItem.Visible = False
        TextTrackToolStripMenuItem.Visible = False
        NewTextTrackToolStripMenuItem.Visible = False

        playControls.tmpo.UpdateBackground()

        My.Forms.PianoForm.Owner = Me
        My.Forms.DrumSetForm.Owner = Me

        ' Assigned through the property so the player and every view receive the default project
        ' and the read-only state is applied.
        Project = GetDefaultProject()

        UpdateRecentDocs()

        ' The peak meter refreshes every 100 ms whether or not playback is running.
        levelTimer.Interval = 100
        levelTimer.Enabled = True
        If My.Settings.FirstTime Then
            My.Settings.ShowTips = True
            My.Settings.FirstTime = False
        End If

        AddHandler UIEvents.TipShown, AddressOf TipShown

        ' Any failure while building the default sound font path or handing it to the player is
        ' swallowed, so construction continues without it.
        Try
            defSF = System.IO.Path.Combine(My.Application.Info.DirectoryPath, My.Settings.DefaultSFName)
            player.DefaultSoundFont = defSF
        Catch ex As Exception

        End Try
        UpdateMidiIn()
    End Sub

    ''' <summary>
    ''' Handles media keys. The command sits in the bits above 16 of LParam, so LParam is shifted
    ''' right 16 and masked with &amp;HFFF. Commands not listed here, and all other messages, go to
    ''' the base procedure.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_APPCOMMAND As Integer = &H319

        If m.Msg = WM_APPCOMMAND Then
            Dim command As Integer = CInt((m.LParam.ToInt64() >> 16) And &HFFF)
            Select Case command
                Case AppCommands.APPCOMMAND_MEDIA_PLAY
                    StartPlayback()
                Case AppCommands.APPCOMMAND_MEDIA_PAUSE
                    StopPlayback()
                Case AppCommands.APPCOMMAND_MEDIA_PLAY_PAUSE
                    playControls_PlayClicked()
                Case AppCommands.APPCOMMAND_MEDIA_PREVIOUSTRACK
                    playControls_BeginningClicked()
                Case AppCommands.APPCOMMAND_MEDIA_NEXTTRACK, AppCommands.APPCOMMAND_MEDIA_FAST_FORWARD
                    playControls_ForwardClicked()
                Case AppCommands.APPCOMMAND_MEDIA_RECORD
                    ' Pressing Record while already recording acts as play/pause. Otherwise every
                    ' selected track is armed and announced through UIEvents.
                    If UIEvents.IsRecording Then
                        playControls_PlayClicked()
                    Else
                        If Project IsNot Nothing Then
                            For Each t As DOM.Track In Project.Tracks
                                If t.Selection.IsSelected Then
                                    t.Selection.IsRecording = True
                                    UIEvents.RaiseEnterRecordMode(t)
                                End If
                            Next
                        End If
                    End If
                Case Else
                    MyBase.WndProc(m)
            End Select
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' Builds a project named "New Project" holding a single MIDI track with a guitar icon. It
    ''' serves as the startup project.
    ''' </summary>
    Public Function GetDefaultProject() As DOM.Project
        GetDefaultProject = New DOM.Project()
        GetDefaultProject.Name = "New Project"
        Dim track As New DOM.MIDITrack()
        track.Icon = InstrumentIcon.AcousticGuitar
        GetDefaultProject.Tracks.Add(track)
    End Function

    ''' <summary>
    ''' The title is the project name, then an optional read-only marker, then an edition word
    ''' chosen from DigestType. Any other digest type adds no edition word.
    ''' </summary>
    Private Sub UpdateFormText()

        Dim txt As String

        txt = Project().Name

        If [ReadOnly] Then
            txt += " (Read-Only) "
        End If

        txt += " - Z-Maestro "

        Select Case AssemblyDigest.DigestType()
            Case AssemblyDigest.DigestTypeEnum.Zero
                txt += "Beta"
            Case AssemblyDigest.DigestTypeEnum.One
                txt += "Lite"
            Case AssemblyDigest.DigestTypeEnum.Two
                txt += "Pro"
        End Select

        Text = txt

    End Sub

    Private Sub UndoRedoHandler()
        UndoToolStripMenuItem.Enabled = UndoRedo.CanUndo()
        RedoToolStripMenuItem.Enabled = UndoRedo.CanRedo()
    End Sub

    Private Sub trkView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trkView.MouseUp
        BottomPanel.Refresh()
    End Sub

    Private Sub trkView_SelectionChanged(ByVal sender As Object, ByVal p As ZMaestro.DOM.Part) Handles trkView.SelectionChanged
        ' The track view selects the tracks of the selected parts, which the headings show.
        trkHeading.Invalidate()

        ' Repeated notifications for the same part stop here, after the heading repaint, so the
        ' editors are not reassigned.
        If previouslySelected Is p Then Exit Sub
        previouslySelected = p

        ClipboardChanged()
        PlayPartToolStripButton.Enabled = p IsNot Nothing
        PlayPartsToolStripMenuItem.Enabled = PlayPartToolStripButton.Enabled

        If p Is Nothing Then
            rollEditor.Part = Nothing
            drumEditor.Part = Nothing
            audEditor.audEdit.Part = Nothing
        Else

            ' Each editor receives the part only when the type matches, and Nothing otherwise. For
            ' example, a MIDIDrum part goes to drumEditor and clears both rollEditor and the audio
            ' editor.
            rollEditor.Part = DirectCast(If(p.Type = ZMaestro.DOM.TrackPartType.MIDI, p, Nothing), ZMaestro.DOM.MIDIPart)
            drumEditor.Part = DirectCast(If(p.Type = ZMaestro.DOM.TrackPartType.MIDIDrum, p, Nothing), ZMaestro.DOM.MIDIPart)
            audEditor.audEdit.Part = DirectCast(If(p.Type = ZMaestro.DOM.TrackPartType.Audio, p, Nothing), ZMaestro.DOM.AudioPart)
            ' The visible editor is switched only while pBrowser is hidden, so the browser stays
            ' in front when it is open.
            If pBrowser.Visible = False Then
                SetSelectedEditor(p.Type())
            End If

            ' When playback is stopped and the track view cursor lies within the part's span, the
            ' position is broadcast again so the newly assigned editor shows the cursor.
            If UIEvents.IsPlaying() = False Then
                If trkView.CurrentPosition >= p.Start AndAlso trkView.CurrentPosition <= p.Start + p.Length + p.Repeats Then
                    SetPosition(trkView.CurrentPosition)
                End If
            End If

        End If

    End Sub

    Private Sub player_PlayPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles player.PlayPositionChanged
        SetPosition(player.PlayPosition)
    End Sub

    ''' <summary>
    ''' Volume events may arrive off the UI thread. In that case they are re-posted asynchronously
    ''' with BeginInvoke, then applied to the synthesizer gain (only while engaged) and to the
    ''' player's global volume.
    ''' </summary>
    Private Sub VolumeManager_PlaybackVolumeChanged(sender As Object, e As VolumeChangedEventArgs)

        If InvokeRequired Then

            BeginInvoke(New EventHandler(Of VolumeChangedEventArgs)(AddressOf VolumeManager_PlaybackVolumeChanged), sender, e)

        Else

            If FluidSynthPlayBack Is Nothing = False AndAlso FluidSynthPlayBack.Engaged Then FluidSynthPlayBack.Synthesizer.Gain = e.NewVolume

            If player Is Nothing = False Then player.GlobalVolume = e.NewVolume

        End If

    End Sub

    ''' <summary>
    ''' Uses the blocking Invoke, so a caller on another thread waits until all views are updated.
    ''' </summary>
    Public Sub SetPosition(ByVal pos As Double)
        If timSlider.InvokeRequired Then
            Me.Invoke(New Action(Of Double)(AddressOf SetPosition), pos)
        Else
            ' During playback, calls within 10 ms of the last accepted call are dropped. For
            ' example, calls at 0, 4 and 12 ms apply the first and the third. When stopped, every
            ' call applies and the timestamp is left unchanged.
            If UIEvents.IsPlaying() Then
                Dim ts As TimeSpan = Now - lastSetPositionTime
                Dim max As New TimeSpan(0, 0, 0, 0, 10)
                If ts < max Then
                    Exit Sub
                Else

                    lastSetPositionTime = Now
                End If
            End If
            ' Each meter channel combines the player's level with the audio driver's peak for the
            ' same channel.
            playControls.tmpo(0) = player.Level(0) + FluidSynthWrapper.AudioDriver.GetPeak(0)
            playControls.tmpo(1) = player.Level(1) + FluidSynthWrapper.AudioDriver.GetPeak(1)
            audEditor.audEdit.CurrentPosition = pos
            rollEditor.CurrentPosition = pos
            drumEditor.CurrentPosition = pos
            playControls.tmpo.Value = pos
            timSlider.CurrentPosition = pos
            trkView.CurrentPosition = pos
        End If
    End Sub

    ''' <summary>
    ''' Moves the current file to the end of the stored list, then rebuilds the menu from that list.
    ''' Removing the file first means reopening a listed file does not create a duplicate. An empty
    ''' list shows a single disabled "None" item.
    ''' </summary>
    Public Sub UpdateRecentDocs()
        Dim lst = My.Settings.RecentDocuments
        If lst Is Nothing Then
            My.Settings.RecentDocuments = New Specialized.StringCollection()
        End If
        Dim itm As ToolStripMenuItem

        If Filename <> "" Then
            My.Settings.RecentDocuments.Remove(Filename)
            ' Eviction happens before Add. With MaxRecentDocs at 5 and five entries, the oldest
            ' entry is removed, so the list stays at five.
            If My.Settings.RecentDocuments.Count >= My.Settings.MaxRecentDocs Then
                My.Settings.RecentDocuments.RemoveAt(0)
            End If
            My.Settings.RecentDocuments.Add(Filename)
        End If

        RecentDocumentsToolStripMenuItem.DropDownItems.Clear()

        If My.Settings.RecentDocuments.Count = 0 Then

            RecentDocumentsToolStripMenuItem.DropDownItems.Add(New ToolStripMenuItem("None") With {.Enabled = False})

        Else

            ' Inserting each item at index 0 reverses the stored order, so the newest file appears
            ' first. Tag holds the full path for RecentDocsClick.
            For Each v As String In My.Settings.RecentDocuments
                itm = New ToolStripMenuItem(IO.Path.GetFileNameWithoutExtension(v), My.Resources.Document16, AddressOf RecentDocsClick) With {.AutoToolTip = False, .ToolTipText = v, .Tag = v}
                Me.RecentDocumentsToolStripMenuItem.DropDownItems.Insert(0, itm)
            Next

        End If
    End Sub

    Private Sub ControlFocusChanged()

        ClipboardChanged()

        Select Case UIEvents.FocusedControl

            ' Select All is enabled only while one of these five views has focus.
            Case UIEvents.ControlFocusedEnum.TrackView _
             , UIEvents.ControlFocusedEnum.TrackHeadingView _
             , UIEvents.ControlFocusedEnum.RollEditor _
             , UIEvents.ControlFocusedEnum.DrumEditor _
             , UIEvents.ControlFocusedEnum.AudioEditor

                SelectAllToolStripMenuItem.Enabled = True

            Case Else

                SelectAllToolStripMenuItem.Enabled = False

        End Select

    End Sub

    Private Sub StatusTextChange(ByVal txt As String)
    End Sub

    Private Sub MainSplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
    End Sub

    ''' <summary>
    ''' Raised by AudioPart, possibly off the UI thread. It returns early once the form is being
    ''' disposed, and otherwise marshals with a blocking Invoke.
    ''' </summary>
    Private Sub AudioPartSyncProgress()

        If Disposing OrElse IsDisposed Then Exit Sub

        If InvokeRequired Then
            Invoke(New DOM.EmptyMethod(AddressOf AudioPartSyncProgress))
            Exit Sub
        End If

        If Project Is Nothing Then Exit Sub

        Dim max As Integer
        Dim cur As Integer
        DOM.AudioPart.GetSyncProgress(Project, max, cur)

        ' The progress controls hide when there is nothing to sync (max is 0) or syncing has
        ' finished. For example, max 8 and cur 3 shows the bar at 3 of 8. Maximum is set before
        ' Value so Value stays within the bar's range.
        If max = 0 OrElse cur >= max Then
            lblSyncAudio.Visible = False
            prgSyncAudio.Visible = False
        Else
            lblSyncAudio.Visible = True
            prgSyncAudio.Maximum = max
            prgSyncAudio.Minimum = 0
            prgSyncAudio.Value = cur
            prgSyncAudio.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Shows c and hides each of its siblings. c must have a parent.
    ''' </summary>
    Public Sub VisibleOnly(ByVal c As Control)
        Dim c2 As Control
        For Each c2 In c.Parent.Controls()
            c2.Visible = (c Is c2)
        Next
    End Sub

    ''' <summary>
    ''' The roll and drum editors share RollEditorContainer1. The editor's own parent is made
    ''' visible, the container is given the chosen editor, and then the container is made the only
    ''' visible child. Controls not listed here leave visibility unchanged.
    ''' </summary>
    Public Sub SetSelectedControl(ByVal c As Control)
        If c Is rollEditor Then
            VisibleOnly(rollEditor.Parent)
            RollEditorContainer1.RollEditor = rollEditor
            VisibleOnly(RollEditorContainer1)
        ElseIf c Is drumEditor Then
            VisibleOnly(drumEditor.Parent)
            RollEditorContainer1.RollEditor = drumEditor
            VisibleOnly(RollEditorContainer1)
        ElseIf c Is audEditor Then
            VisibleOnly(audEditor)
        ElseIf c Is pBrowser Then
            VisibleOnly(pBrowser)
        ElseIf c Is recordView Then
            VisibleOnly(recordView)
        End If
    End Sub

    ''' <summary>
    ''' Part types without a matching case leave the current editor showing.
    ''' </summary>
    Public Sub SetSelectedEditor(ByVal type As DOM.TrackPartType)
        Select Case type
            Case DOM.TrackPartType.Audio
                SetSelectedControl(audEditor)
            Case DOM.TrackPartType.MIDI
                SetSelectedControl(rollEditor)
            Case DOM.TrackPartType.MIDIDrum
                SetSelectedControl(drumEditor)
        End Select
    End Sub

    Private Sub TipShown(ByVal tip As String, ByVal help As String)
        globalTipHelp = help
        If My.Settings.ShowTips Then

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the audio editor's current tool onto the four select buttons. A tool outside these
    ''' four leaves all of them unchecked.
    ''' </summary>
    Private Sub AudioEditorToolChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        TimeSelectToolStripButton.Checked = audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.TimeSelect
        FreqSelectToolStripButton.Checked = audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.FrequencySelect
        RectSelectToolStripButton.Checked = audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.RectangleFrequencySelect
        LassoSelectToolStripButton.Checked = audEditor.audEdit.ToolType = AudioEditor.ToolTypeEnum.LassoFrequencySelect
    End Sub

    ''' <summary>
    ''' Between position updates the meter shows only the driver peaks. SetPosition adds the player
    ''' level on top when it runs.
    ''' </summary>
    Private Sub levelTimer_Tick(sender As Object, e As EventArgs) Handles levelTimer.Tick
        playControls.tmpo(0) = FluidSynthWrapper.AudioDriver.GetPeak(0)
        playControls.tmpo(1) = FluidSynthWrapper.AudioDriver.GetPeak(1)

        playControls.tmpo.FastRefresh()
    End Sub

    Private Sub btn_InstallUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateToolStripButton.Click
        UpdatesForm.InstallUpdate()
    End Sub

    ''' <summary>
    ''' Shows the update button, with the offered version in its tooltip, together with the
    ''' separator next to it.
    ''' </summary>
    Private Sub UpdateAvailable(ByVal info As UpdatesForm.UpdateInformation)
        UpdateToolStripButton.AutoToolTip = False
        UpdateToolStripButton.ToolTipText = "Update Z-Maestro to version " & info.Version.ToString
        UpdateToolStripButton.Visible = True
        BuyNowToolStripSeparator.Visible = True
    End Sub

    Private Sub MainForm_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        Mover()
    End Sub

    ''' <summary>
    ''' Playback stops before the save prompt, and a False result from AskToSave cancels the close.
    ''' When closing goes ahead, the bottom panel height is saved only if the panel is open. If the
    ''' digest does not match, a purchase page inside the help file is opened, and any launch
    ''' failure is ignored.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        StopPlayback()

        If AskToSave() Then

            If BottomPanel.Height > 0 Then
                My.Settings.BottomPanelHeight = BottomPanel.Height
            End If

            If AssemblyDigest.DigestMatches() Then Exit Sub

            Try
                System.Diagnostics.Process.Start(New ProcessStartInfo("hh.exe", """" & System.IO.Path.Combine(My.Application.Info.DirectoryPath, My.Settings.HelpName) & "::/purchase.html"""))

            Catch ex As Exception

            End Try

        Else
            e.Cancel = True
        End If

    End Sub

End Class
