' Draws the left-hand column of track headings and handles clicks on it. The column holds a
' "Tracks" header with a mixer toggle, an optional 50-pixel master timeline row, and then one row
' per track with its icon, editable name, a strip of buttons and, when the mixer is shown, volume
' and pan sliders. OnPaint lays the rows out top to bottom from TrackStart, and DrawTrackHeading
' stores each row's rectangle in the track's Selection.Rect. OnMouseClick, OnMouseDown and
' MixerCheck hit-test against those stored rectangles, so a click resolves against the layout of
' the last paint. PopupTrack carries the track that a menu was opened for into that menu's item
' handlers, and the menus' close handlers reset it.
Imports ZMaestro
Imports GalneRia.GraphiteStyle
Imports Graphite = GalneRia.GraphiteStyle.GraphiteStyle
Imports System.Drawing.Drawing2D
Imports ZMaestro.DOM
Imports ZMaestroApp.Rendering
Imports ZMaestroCore

Partial Public Class TrackHeadingView
    ''' <summary>
    ''' When Nothing, painting draws only the header and the mixer toggle, and mouse handling stops
    ''' after the mixer-toggle test.
    ''' </summary>
    Private _project As Project
    ''' <summary>
    ''' Backing field for ShowMixer; MixerCheck reads this field directly instead of the property.
    ''' </summary>
    Private _showingMix As Boolean
    ''' <summary>
    ''' Every painted row's y is offset by this value, so the master timeline row (if any) or the
    ''' first track starts here.
    ''' </summary>
    Private _trackStart As Integer 'Account for any displacement (toolbar/timeline).
    ''' <summary>
    ''' Set once the first undo of a slider change has been saved; OnMouseDown resets it, so one
    ''' press-and-drag on a slider records a single undo step rather than one per mouse move.
    ''' </summary>
    Private _staticMixUndo As Boolean
    ''' <summary>
    ''' Starts hidden and is placed over a track's title to rename it; Enter commits to
    ''' CurrentEditTrack, while Escape or losing focus hides it and drops the typed text.
    ''' </summary>
    Private WithEvents txtEdit As TextBox
    ''' <summary>
    ''' Holds the track being renamed without keeping it alive; if that track is collected, the
    ''' getter returns Nothing and Enter changes no track.
    ''' </summary>
    Private _currentEditTrack As System.WeakReference
    ''' <summary>
    ''' The track a track, icon or timeline menu was opened for; set to Nothing when the master
    ''' timeline menu is opened, because that menu acts on the project.
    ''' </summary>
    Private PopupTrack As Track

    ''' <summary>
    ''' Items are added in the order of the InstrumentIcon values, so an item's index converts
    ''' straight back to its icon in IconMenu_ItemClicked.
    ''' </summary>
    Private WithEvents IconMenu As ToolStripDropDown 'A popup menu of possible icons to choose from, for the PopupTrack.
    ''' <summary>
    ''' These four rectangles are offsets from a mixer origin, never drawn as they are; RectAdd
    ''' shifts them by a zero-size rectangle at (175, row top). For example, VolumeSlider for a row
    ''' whose top is 75 becomes (197, 81, 120, 16).
    ''' </summary>
    Private SpeakerIcon As Rectangle
    Private VolumeSlider As Rectangle
    Private PanIcon As Rectangle
    Private PanSlider As Rectangle
    ''' <summary>
    ''' When True, editing clicks are ignored and their buttons are drawn faded, but the mixer
    ''' toggle, the solo (headphones) button and the timeline show/hide button still work.
    ''' </summary>
    Private _readOnly As Boolean

    ''' <summary>
    ''' Height of the "Tracks" header band; the outline of the track area starts one pixel above its
    ''' bottom edge.
    ''' </summary>
    Private Const HeadingHeight As Integer = 25

    ''' <summary>
    ''' Loads the button glyphs and track icons, lays out the mixer (relative to x 175 and the
    ''' row's top: speaker and volume above, pan below) and makes the title box and the icon menu,
    ''' whose items follow the order of the InstrumentIcon values.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Each glyph is loaded once here, and the painting code reuses these same Bitmap
        ' instances, which also serve as keys for the monochrome cache.
        icons.OpenPalette = My.Resources.OpenPalette : icons.ClosePalette = My.Resources.ClosePalette
        icons.Effects = My.Resources.Effects : icons.Wrench = My.Resources.Wrench
        icons.Record = My.Resources.Record : icons.RecordSelected = My.Resources.RecordSelected
        icons.Amplify = My.Resources.Amplify : icons.Dropdown = My.Resources.Dropdown
        icons.Pan = My.Resources.Pan16 : icons.Headphones = My.Resources.Headphones
        icons.Clarinet = My.Resources.Clarinet : icons.Drum = My.Resources.Drum
        icons.Flute = My.Resources.Flute : icons.Generic = My.Resources.Generic48
        icons.Keyboard = My.Resources.Keyboard48 : icons.Synthpad = My.Resources.Synth_Pads
        icons.Trumpet = My.Resources.Trumpet : icons.AcousticGuitar = My.Resources.AcousticGuitar
        icons.RockGuitar = My.Resources.RockGuitar : icons.Audio = My.Resources.Audio48
        icons.Cello = My.Resources.Cello
        ' The pan row sits 22 pixels below the volume row, so both 16-pixel rows end by pixel 44
        ' and fit inside a 50-pixel track row.
        SpeakerIcon = New Rectangle(2, 6, 16, 16)
        VolumeSlider = New Rectangle(22, 6, 120, 16)
        PanIcon = New Rectangle(2, 28, 16, 16)
        PanSlider = New Rectangle(22, 28, 120, 16)
        ' Kept as a child control for the life of the view; only its bounds, text and visibility
        ' change between edits.
        txtEdit = New TextBox With {.Visible = False}
        Controls.Add(txtEdit)
        ' A 48x48 scaling size shows the 48-pixel instrument images at full size in the menu.
        IconMenu = New ToolStripDropDownMenu With {.ImageScalingSize = New Size(48, 48)}
        ' Enum.GetValues returns the values sorted by number, so the index-to-icon cast in
        ' IconMenu_ItemClicked holds only while the InstrumentIcon values run 0, 1, 2 and so on
        ' without gaps.
        For Each ic As InstrumentIcon In [Enum].GetValues(GetType(InstrumentIcon))
            IconMenu.Items.Add(ic.ToString(), Bitmap48FromIcon(ic))
        Next
    End Sub

    ''' <summary>
    ''' Opens the icon menu just below PopupTrack's icon; the 49 is the icon's 1-pixel inset plus
    ''' its 48-pixel height, matching where a direct click on the icon opens it.
    ''' </summary>
    Private Sub ChangeIconToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeIconToolStripMenuItem.Click
        If PopupTrack IsNot Nothing AndAlso Not Me.ReadOnly Then IconMenu.Show(Me, New Point(1, PopupTrack.Selection.Rect.Y + 49))
    End Sub

    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag; the faded or enabled buttons change at the next paint.
            _readOnly = value
        End Set
    End Property

    Public Property TrackStart() As Integer
        Get
            Return _trackStart
        End Get
        Set(ByVal value As Integer)
            ' A new offset moves every row, so the view repaints, and that repaint also rewrites
            ' each drawn track's Selection.Rect used for hit-testing.
            _trackStart = value
            Me.Invalidate()
        End Set
    End Property

    Public Property Project() As Project
        Get
            Return _project
        End Get
        Set(ByVal value As Project)
            _project = value
            ' Makes sure a project with tracks has at least one selected track before it is first
            ' painted.
            SelectionCheck()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Shown on a right click in the empty area below the tracks, and only when the view is not
    ''' read-only.
    ''' </summary>
    Public Property ProjectMenu() As ContextMenuStrip

    Protected Property CurrentEditTrack() As Track
        Get
            ' Returns Nothing both when no rename is in progress and when the weakly held track no
            ' longer exists.
            If _currentEditTrack Is Nothing OrElse Not _currentEditTrack.IsAlive Then Return Nothing
            Return _currentEditTrack.Target
        End Get
        Set(ByVal value As Track)
            If value Is Nothing Then
                _currentEditTrack = Nothing
            Else
                _currentEditTrack = New WeakReference(value)
            End If
        End Set
    End Property

    Public Property ShowMixer() As Boolean
        Get
            Return _showingMix
        End Get
        Set(ByVal value As Boolean)
            ' Repaints and raises ShowMixerChanged only on a real change, so setting the same
            ' value twice does nothing.
            If _showingMix <> value Then
                _showingMix = value
                Me.Invalidate()
                RaiseEvent ShowMixerChanged(Me)
            End If
        End Set
    End Property

    Public Event ShowMixerChanged(ByVal sender As Object)

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)

        ' Records that the headings have focus so application-wide commands can act on them;
        ' OnLostFocus clears it again.
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.TrackHeadingView
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)

        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.None
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)

        ' The mixer toggle is tested before the project check, so it works even with no project
        ' loaded; the rectangle matches the button drawn in OnPaint.
        Dim rectMixer As New Rectangle(Me.Width - 22, 2, 20, 20) 'Mixer open/close button
        If rectMixer.Contains(e.Location) Then
            Me.ShowMixer = Not Me.ShowMixer
            Exit Sub
        End If

        If Project Is Nothing Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' While the project has a master timeline open, the first 50 pixels from TrackStart
            ' are the master row; any click inside it jumps to Redraw and never reaches the track
            ' loop.
            If Project.Selection.TimelineOpen <> TimelineType.None Then
                Dim rectTmln As New Rectangle(0, TrackStart, Me.Width, 50)
                If rectTmln.Contains(e.Location) Then
                    'We've clicked somewhere in the dynamic timeline header area.
                    Dim ptMst As New Point(16, TrackStart + 25 - 12)
                    ' The master checkbox sits at (16, TrackStart + 13), which is the same spot
                    ' DrawDynamicControls uses when drawing this row.
                    Dim rectMstOnOff As New Rectangle(ptMst.X, ptMst.Y, 24, 24)
                    If rectMstOnOff.Contains(e.Location) Then
                        If Project.Selection.TimelineOpen = TimelineType.Volume Then
                            ' Toggles whether the project uses the timeline; an empty timeline is
                            ' seeded with one event at time 0 (100 for volume, 50 for pan), so an
                            ' enabled timeline has at least one point.
                            Project.UseVolumeTimeline = Not Project.UseVolumeTimeline
                            If Project.VolumeTimeline.Count = 0 Then
                                Project.VolumeTimeline.Add(New TimelineEvent(0, 100, FadeType.Linear))
                            End If
                        ElseIf Project.Selection.TimelineOpen = TimelineType.Pan Then
                            Project.UsePanTimeline = Not Project.UsePanTimeline
                            If Project.PanTimeline.Count = 0 Then
                                Project.PanTimeline.Add(New TimelineEvent(0, 50, FadeType.Linear))
                            End If
                        End If
                        Me.FindForm.Refresh()
                    Else
                        ' The 128 pixels to the right of the checkbox hold the label and the
                        ' dropdown glyph; clicking there opens the master menu with the current
                        ' type checked.
                        Dim rectMstVol As New Rectangle(ptMst.X + 24, ptMst.Y, 128, 24)
                        If rectMstVol.Contains(e.Location) Then
                            PopupTrack = Nothing
                            If Project.Selection.TimelineOpen = TimelineType.Volume Then
                                MasterVolumeToolStripMenuItem.Checked = True
                                MasterPanToolStripMenuItem.Checked = False
                            ElseIf Project.Selection.TimelineOpen = TimelineType.Pan Then
                                MasterVolumeToolStripMenuItem.Checked = False
                                MasterPanToolStripMenuItem.Checked = True
                            End If
                            Me.MasterTimelineSelectMenu.Show(Me, New Point(ptMst.X, ptMst.Y + 24))

                        End If
                    End If
                    ' Skips both the track loop and the right-button branch and goes straight to
                    ' the repaint.
                    GoTo Redraw
                End If
            End If

            ' Each button rectangle is recomputed from the stored row rectangle using
            ' DrawTrackHeading's layout. For a row whose top is 75, the title is (52, 77, 121, 22)
            ' and the button strip's top is 75 + 22 + 3 = 100, with 20-pixel buttons at x 55, 75,
            ' 95 and 115.
            For Each tk As Track In Project.Tracks
                Dim tkBounds As Rectangle = tk.Selection.Rect
                Dim rectTitle As New Rectangle(2 + 50, tkBounds.Y + 2, 121, 22)
                Dim rectInstY As Integer = tkBounds.Y + rectTitle.Height + 3
                Dim rectInstH As Integer = 20
                Dim rectInstX As Integer = tkBounds.X + 2 + 50 + 3
                ' Top-left of the track's own timeline controls, which lie in a second 50-pixel
                ' band below the heading; for a row top of 75 this is (16, 138).
                Dim ptDynTL As New Point(tkBounds.X + 16, tkBounds.Y + 50 + 25 - 12)

                ' Within the row under the cursor, the areas are tested in a fixed else-chain
                ' (icon, title, then the buttons in the strip), so a click triggers at most one
                ' action.
                If tk.Selection.Rect.Contains(e.Location) Then
                    ' The icon area is 48 by 48 pixels (64 - 16) at a 1-pixel inset, the same spot
                    ' DrawTrackHeading draws the icon.
                    If Not Me.ReadOnly AndAlso (New Rectangle(tkBounds.X + 1, tkBounds.Y + 1, 64 - 16, 48)).Contains(e.Location) Then
                        'We've changed its icon.
                        PopupTrack = tk
                        Me.IconMenu.Show(Me, New Point(tkBounds.X + 1, tkBounds.Y + 1 + 48))
                    ElseIf Not Me.ReadOnly AndAlso rectTitle.Contains(e.Location) Then
                        'We've clicked on the title to edit it.
                        CurrentEditTrack = tk
                        ' Lays the text box exactly over the title rectangle; Exit For stops the
                        ' scan once editing has begun.
                        txtEdit.SetBounds(rectTitle.X, rectTitle.Y, rectTitle.Width, rectTitle.Height, BoundsSpecified.All)
                        txtEdit.Text = tk.Name
                        txtEdit.Visible = True
                        txtEdit.Focus()
                        Exit For
                    Else
                        'Rectangle for instrument/effects button
                        If Not Me.ReadOnly AndAlso (New Rectangle(rectInstX, rectInstY, rectInstH, rectInstH)).Contains(e.Location) Then
                            'We've clicked the instrument/effects option button.
                            UndoRedo.SaveUndo(Project, "Change Instrument/Effect")
                            Select Case tk.Type
                                Case TrackPartType.MIDI
                                    ' CreateControl builds the dialog's child controls, so
                                    ' insSelect can be filled before the dialog is shown.
                                    Dim iSel As New InstrumentSelectorForm
                                    iSel.CreateControl()
                                    ' The sound font list is rebuilt from the project on every
                                    ' open, so it always reflects the project's current fonts.
                                    iSel.insSelect.SoundFontList.Clear()

                                    For Each sf As String In Project.SoundFonts
                                        iSel.insSelect.SoundFontList.Add(sf)
                                    Next

                                    iSel.insSelect.SoundFont = CType(tk, MIDITrack).SoundFont
                                    iSel.insSelect.Bank = CType(tk, MIDITrack).InstrumentBank
                                    iSel.insSelect.Code = CType(tk, MIDITrack).InstrumentCode

                                    If iSel.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
                                        If Not iSel.SelectedInstrument Is Nothing Then
                                            ' The icon is replaced only when it still equals the
                                            ' old instrument's default icon, so an icon the user
                                            ' picked survives; this compare must run before
                                            ' InstrumentCode is overwritten below.
                                            If tk.Icon = Instruments.Instruments(CType(tk, MIDITrack).InstrumentCode).Icon Then
                                                'Change the icon to the new instrument's, since this track uses the instrument's default icon.
                                                tk.Icon = iSel.SelectedInstrument.Icon
                                            End If

                                            CType(tk, MIDITrack).InstrumentCode = iSel.SelectedInstrument.MIDICode
                                            CType(tk, MIDITrack).InstrumentBank = iSel.insSelect.Bank
                                            CType(tk, MIDITrack).SoundFont = iSel.insSelect.SoundFont
                                        End If
                                    End If
                                    ' A form shown with ShowDialog is not disposed when it closes,
                                    ' so it is disposed here.
                                    iSel.Dispose()
                                Case TrackPartType.Audio
                                    ' Playback is stopped before the effects dialog opens.
                                    My.Forms.MainForm.StopPlayback()
                                    My.Forms.AudioEffectsForm.Track = CType(tk, AudioTrack)
                                    My.Forms.AudioEffectsForm.ShowDialog(Me.FindForm)
                                Case TrackPartType.MIDIDrum
                                    My.Forms.DrumConfigForm.Track = CType(tk, MIDIDrumTrack)
                                    My.Forms.DrumConfigForm.ShowDialog(Me.FindForm)
                            End Select
                        Else
                            'Rectangle for headphones button
                            If (New Rectangle(rectInstX + rectInstH, rectInstY, rectInstH, rectInstH)).Contains(e.Location) Then
                                ' The solo toggle is not gated by ReadOnly.
                                tk.Headphones = Not tk.Headphones
                            Else
                                'Rectangle for record button
                                If Not Me.ReadOnly AndAlso (tk.Type = TrackPartType.MIDI OrElse tk.Type = TrackPartType.Audio) AndAlso (New Rectangle(rectInstX + rectInstH * 2, rectInstY, rectInstH, rectInstH)).Contains(e.Location) Then
                                    'We've clicked the record button.
                                    UndoRedo.SaveUndo(Project, "Record Part")
                                    ' The track being recorded becomes the only selected track.
                                    UnselectAll()
                                    tk.Selection.IsSelected = True

                                    ' On leaving, the event is raised before the flag is cleared,
                                    ' and on entering, the flag is set before the event; handlers
                                    ' of either event therefore see IsRecording as True.
                                    If tk.Selection.IsRecording Then
                                        'Program is in record mode.
                                        UIEvents.RaiseLeaveTrackRecordMode(tk)
                                        'Stop recording.
                                        tk.Selection.IsRecording = False
                                    Else
                                        'Program is not in record mode.
                                        tk.Selection.IsRecording = True
                                        UIEvents.RaiseEnterRecordMode(tk)
                                    End If
                                Else
                                    'Rectangle for show timeline button
                                    If (New Rectangle(rectInstX + rectInstH * 3, rectInstY, rectInstH, rectInstH)).Contains(e.Location) Then
                                        ' Opening picks the pan timeline when the track already
                                        ' uses one, otherwise the volume timeline; clicking again
                                        ' closes the timeline band.
                                        If tk.Selection.TimelineOpen = TimelineType.None Then
                                            'Timelines are currently closed.
                                            If tk.UsePanTimeline Then
                                                tk.Selection.TimelineOpen = TimelineType.Pan
                                            Else
                                                tk.Selection.TimelineOpen = TimelineType.Volume
                                            End If
                                        Else
                                            tk.Selection.TimelineOpen = TimelineType.None
                                        End If
                                        Me.FindForm.Refresh()
                                    Else
                                        'Rectangle for timeline type, and the open/close button.
                                        If tk.Selection.TimelineOpen <> TimelineType.None Then
                                            ' This is the label and dropdown area of the track's
                                            ' timeline band. Continue For moves past this track,
                                            ' and no other row contains the point, so the click
                                            ' ends with the repaint.
                                            If (New Rectangle(ptDynTL.X + 24, ptDynTL.Y, 128, 24)).Contains(e.Location) Then
                                                PopupTrack = tk

                                                If tk.Selection.TimelineOpen = TimelineType.Volume Then
                                                    VolumeToolStripMenuItem.Checked = True
                                                    PanToolStripMenuItem.Checked = False
                                                ElseIf tk.Selection.TimelineOpen = TimelineType.Pan Then
                                                    VolumeToolStripMenuItem.Checked = False
                                                    PanToolStripMenuItem.Checked = True
                                                End If

                                                Me.TimelineSelectMenu.Show(Me, New Point(ptDynTL.X, ptDynTL.Y + 24))
                                                Continue For
                                            End If
                                        End If
                                        'Mini toolbar button
                                        If Not Me.ReadOnly AndAlso tk.Selection.TimelineOpen <> TimelineType.None Then
                                            If (New Rectangle(ptDynTL.X, ptDynTL.Y, 24, 24)).Contains(e.Location) Then
                                                If tk.Selection.TimelineOpen = TimelineType.Volume Then
                                                    tk.UseVolumeTimeline = Not tk.UseVolumeTimeline
                                                    If tk.VolumeTimeline.Count = 0 Then
                                                        tk.VolumeTimeline.Add(New TimelineEvent(0, tk.Volume, FadeType.Linear))
                                                    End If
                                                ElseIf tk.Selection.TimelineOpen = TimelineType.Pan Then
                                                    tk.UsePanTimeline = Not tk.UsePanTimeline
                                                    If tk.PanTimeline.Count = 0 Then
                                                        tk.PanTimeline.Add(New TimelineEvent(0, tk.Pan, FadeType.Linear))
                                                    End If
                                                End If
                                                Me.FindForm.Refresh()
                                                Continue For
                                            End If
                                        End If
                                        If Not Me.ReadOnly Then
                                            ' Clicking the pan icon recentres pan to 50 and
                                            ' clicking the speaker icon sets volume to 75, each
                                            ' only while its timeline is off; slider drags are
                                            ' handled by MixerCheck, not here.
                                            If Me.ShowMixer Then
                                                'Volume
                                                Dim panVol As Point = tk.Selection.Rect.Location + New Size(175, 0)
                                                ' A zero-size rectangle makes RectAdd a pure shift
                                                ' that keeps the icon rectangles' size.
                                                Dim rectShift As New Rectangle(panVol, Size.Empty)

                                                'Pan
                                                Dim rectPanIcon As Rectangle = RectAdd(PanIcon, rectShift)
                                                If rectPanIcon.Contains(e.Location) AndAlso Not tk.UsePanTimeline Then
                                                    tk.Pan = 50
                                                Else
                                                    Dim rectVolIcon As Rectangle = RectAdd(SpeakerIcon, rectShift)
                                                    If rectVolIcon.Contains(e.Location) AndAlso Not tk.UseVolumeTimeline Then
                                                        tk.Volume = 75
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click on a track already opened TrackMenu in OnMouseDown, so this method
            ' returns; only a right click in the empty area goes on to ProjectMenu.
            For Each tk As Track In Project.Tracks
                Dim tkBounds As Rectangle = tk.Selection.Rect

                If tkBounds.Contains(e.Location) Then
                    Exit Sub
                End If
            Next
            If Not Me.ReadOnly AndAlso ProjectMenu IsNot Nothing Then ProjectMenu.Show(Me, e.Location)
        End If
' Reached both by falling through and by the GoTo from the master row.
Redraw:
        Me.Invalidate()
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A click gives the headings the focus, so the Edit menu acts on them.
        Focus()

        ' Mouse down handles selection, the track context menu and the start of a slider drag,
        ' while OnMouseClick handles the buttons.
        If Project Is Nothing = False Then
            For Each tk As Track In Project.Tracks
                If tk.Selection.Rect.Contains(e.Location) Then
                    ' Only a lone Control or lone Shift toggles the track; with Ctrl+Shift
                    ' together, ModifierKeys equals neither, so the click falls back to selecting
                    ' just this track.
                    If ModifierKeys = Keys.Control Or ModifierKeys = Keys.Shift Then
                        tk.Selection.IsSelected = Not tk.Selection.IsSelected
                    Else
                        UnselectAll()
                        tk.Selection.IsSelected = True
                    End If

                    ' The track menu is opened on mouse down, at the cursor, and PopupTrack
                    ' records the track for the menu's item handlers.
                    If e.Button = Windows.Forms.MouseButtons.Right AndAlso Not Me.ReadOnly Then
                        PopupTrack = tk
                        Me.TrackMenu.Show(Me, e.Location)
                    End If

                End If
            Next
            ' The track view selects the tracks of the selected parts, so parts on the tracks left
            ' unselected are unselected too.
            For Each tk As Track In Project.Tracks
                ' ToList copies the parts into a List so its ForEach can clear each part's
                ' selection.
                If Not tk.Selection.IsSelected Then tk.Parts.ToList().ForEach(Sub(p) p.Selection.IsSelected = False)
            Next

            ' A fresh press may save one new undo step for a slider change.
            _staticMixUndo = False
            ' A left press jumps the slider straight to the clicked position; MixerCheck itself
            ' does nothing unless the mixer is shown and the view is editable.
            If e.Button = Windows.Forms.MouseButtons.Left Then MixerCheck(e.Location)

            Me.Invalidate()
        End If
    End Sub


    Public Overrides Sub Refresh()
        ' Adds nothing to the base Refresh.
        MyBase.Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' While the left button is held, each move re-applies the slider value. The repaint on
        ' every move keeps hover highlights and tooltips current, because those are computed
        ' during painting from the mouse position.
        If e.Button = Windows.Forms.MouseButtons.Left And Me.ShowMixer Then MixerCheck(e.Location)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' Repainting once the mouse has left clears any hover highlight.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.Clear(GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.1))


        If Project Is Nothing = False Then
            ' A running offset from TrackStart that advances by each row's height, including rows
            ' that are not drawn.
            Dim y As Integer
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' Runs on every paint, so once tracks exist, at least one of them is selected before
            ' drawing.
            SelectionCheck()

            If Project.Selection.TimelineOpen <> TimelineType.None Then
                Dim toggled As Boolean = False
                Select Case Project.Selection.TimelineOpen
                    Case TimelineType.Volume
                        toggled = Project.UseVolumeTimeline
                    Case TimelineType.Pan
                        toggled = Project.UsePanTimeline
                End Select

                ' A row is drawn only if it overlaps the clip rectangle. For example, with
                ' TrackStart 25 the master row spans 25 to 75, and it is skipped when the clip
                ' rectangle starts at 80.
                If y + TrackStart + 50 > e.ClipRectangle.Top AndAlso y + TrackStart < e.ClipRectangle.Bottom Then 'draw heading at y (+TrackStart)
                    DrawDynamicControls(e.Graphics, TrackStart, "Master " & Project.Selection.TimelineOpen.ToString(), toggled)
                End If

                ' The master row takes 50 pixels, so the first track starts at TrackStart + 50.
                y += 50
            End If

            For Each tk As Track In Project.Tracks
                ' A row is 50 pixels tall, or 100 with its timeline band open; this must match the
                ' height DrawTrackHeading stores.
                Dim tkHeight As Integer = 50
                If tk.Selection.TimelineOpen <> TimelineType.None Then tkHeight += 50

                ' Rows outside the clip rectangle are not drawn and so do not update their
                ' Selection.Rect, which keeps the value from the last time that row was drawn.
                If y + TrackStart + tkHeight > e.ClipRectangle.Top AndAlso y + TrackStart < e.ClipRectangle.Bottom Then
                    ' draw heading at y (+TrackStart)
                    DrawTrackHeading(e.Graphics, tk, y)
                End If
                If tk.Selection.TimelineOpen <> TimelineType.None Then
                    y += 100
                Else
                    y += 50
                End If
            Next


            ' Outlines the track area from just under the header down to the bottom of the
            ' control.
            e.Graphics.DrawRectangle(New Pen(GraphiteStyle.LineColor, 1), New Rectangle(0, HeadingHeight - 1, Me.Width - 1, Me.Height))
        End If

        ' The header is drawn after the rows, so it stays on top of any row that reaches above it.
        DrawHeading(e.Graphics, "Tracks", New Rectangle(0, 0, Me.Width, HeadingHeight))

        If Me.ShowMixer Then
            ' The same rectangle OnMouseClick tests for the mixer toggle.
            DrawMiniToolbarButton(e.Graphics, icons.ClosePalette, New Rectangle(Me.Width - 22, 2, 20, 20), "Close Mixer", True, True)
        Else
            DrawMiniToolbarButton(e.Graphics, icons.OpenPalette, New Rectangle(Me.Width - 22, 2, 20, 20), "Open Mixer", True, True)
        End If

        ' Monochrome bitmaps made during this paint are disposed and the cache is emptied, so the
        ' cache only avoids regenerating the same icon within a single paint.
        For Each bb As Bitmap In Me.cachedGraphiteIcons.Values
            bb.Dispose()
        Next

        Me.cachedGraphiteIcons.Clear()
    End Sub

    Private Sub DrawHeading(ByVal gr As Graphics, ByVal text As String, ByVal r As Rectangle)
        ' The squared button is drawn without smoothing and one pixel larger on each side, so its
        ' border falls just outside r.
        gr.SmoothingMode = Drawing2D.SmoothingMode.None
        GraphiteStyle.DrawSquaredButton(gr, New Rectangle(r.X - 1, r.Y - 1, r.Width + 2, r.Height + 2), ButtonState.Normal)

        Dim fnt As New Font(Me.Font, FontStyle.Bold)
        ' Only the sides get a margin: LineLimit drops a line taller than the box.
        r.Inflate(-6, 0)

        Dim str As New StringFormat(StringFormatFlags.LineLimit Or StringFormatFlags.NoClip Or StringFormatFlags.NoWrap)
        str.LineAlignment = StringAlignment.Center

        gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        GraphiteStyle.DrawText(gr, text, fnt, r, str, True, True)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        drgevent.Effect = Windows.Forms.DragDropEffects.None
    End Sub

    ''' <summary>
    ''' Draws one 50-pixel timeline control row at y: a 152-pixel box holding a 24-pixel checkbox, a
    ''' label from x 43 that is 98 pixels wide, and a dropdown glyph at x 146. OnMouseClick's
    ''' rectangles (checkbox 16 to 40, label and dropdown 40 to 168) mirror this layout.
    ''' </summary>
    Protected Sub DrawDynamicControls(ByVal gr As Graphics, ByVal y As Integer, ByVal text As String, ByVal enabled As Boolean)
        Dim str As New StringFormat(StringFormatFlags.NoWrap)
        str.Trimming = StringTrimming.EllipsisCharacter
        str.LineAlignment = StringAlignment.Center

        ' Subtracting 12 from 25 centres the 24-pixel controls vertically in the 50-pixel row.
        Dim ptDynTL As New Point(16, y + 25 - 12)

        GraphiteStyle.DrawButton(gr, New Rectangle(ptDynTL.X, ptDynTL.Y, 152, 24), ButtonState.Normal)
        GraphiteStyle.DrawText(gr, text, Me.Font, New Rectangle(ptDynTL.X + 24 + 3, ptDynTL.Y, 98, 24), str, True, True)
        DrawMiniToolbarButton(gr, icons.Dropdown, New Rectangle(ptDynTL.X + 128 + 2, ptDynTL.Y + 2, 20, 20), "Dynamic Mixing", True, True)

        ' The checkbox is drawn disabled in read-only mode, matching the click handlers, which
        ' ignore it there.
        DrawCheckButton(gr, New Rectangle(ptDynTL.X, ptDynTL.Y, 24, 24), "Enable/Disable Dynamic Value", enabled, Not Me.ReadOnly)

        ' A separator line on the last pixel of the row.
        gr.DrawLine(New Pen(GraphiteStyle.LineColor, 1), 0, y + 50 - 1, Me.Width, y + 50 - 1)
    End Sub

    ''' <summary>
    ''' A structure of bitmap references filled once in the constructor and read by every paint.
    ''' </summary>
    Private icons As IconLookup

    Private Structure IconLookup
        Dim OpenPalette As Bitmap
        Dim ClosePalette As Bitmap
        Dim Effects As Bitmap
        Dim Wrench As Bitmap
        Dim Record As Bitmap
        Dim RecordSelected As Bitmap
        Dim ShowTimelines As Bitmap
        Dim HideTimelines As Bitmap
        Dim Amplify As Bitmap
        Dim Dropdown As Bitmap
        Dim Pan As Bitmap
        Dim Headphones As Bitmap
        Dim HeadphonesSelected As Bitmap
        Dim Clarinet As Bitmap
        Dim Drum As Bitmap
        Dim Flute As Bitmap
        Dim Generic As Bitmap
        Dim Keyboard As Bitmap
        Dim Synthpad As Bitmap
        Dim Trumpet As Bitmap
        Dim AcousticGuitar As Bitmap
        Dim RockGuitar As Bitmap
        Dim Audio As Bitmap
        Dim Cello As Bitmap
    End Structure

    ''' <summary>
    ''' Maps an original glyph to its monochrome version for the current paint only; OnPaint empties
    ''' it at the end of each paint.
    ''' </summary>
    Private cachedGraphiteIcons As New Dictionary(Of Bitmap, Bitmap)

    Protected Sub DrawTrackHeading(ByVal gr As Graphics, ByVal t As Track, ByVal y As Integer)

        ' Every gradient spans from the row's top to 50 pixels below it, so each row shows the
        ' full colour run wherever it sits.
        Dim gradOpen As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Graphite.GetColor(0.1), Graphite.GetColor(0))

        Dim gradInstrument As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Color.FromArgb(0, 189, 0), Color.FromArgb(0, 124, 0))
        Dim gradDrum As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Color.FromArgb(207, 0, 0), Color.DarkRed)
        Dim gradAudio As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Color.FromArgb(135, 186, 215), Color.SteelBlue)
        Dim gradVideo As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Color.FromArgb(155, 126, 214), Color.FromArgb(91, 41, 195))
        Dim gradPicture As New LinearGradientBrush(New Point(0, y + TrackStart), New Point(0, y + TrackStart + 50), Color.FromArgb(255, 216, 122), Color.FromArgb(202, 142, 0))

        Dim tkBounds As New Rectangle(0, y + TrackStart, Me.Width, 50)
        ' Filling one pixel short keeps the bottom edge line from being painted over.
        Dim tkFilledBounds As New Rectangle(tkBounds.X, tkBounds.Y, tkBounds.Width, tkBounds.Height - 1)

        ' A selected row is filled with its type's colour and an unselected row with the dark
        ' gradient; a selected row of any type not listed here gets no fill.
        If t.Selection.IsSelected Then
            If t.Type = TrackPartType.MIDI Then
                gr.FillRectangle(gradInstrument, tkFilledBounds)
            ElseIf t.Type = TrackPartType.Audio Then
                gr.FillRectangle(gradAudio, tkFilledBounds)
            ElseIf t.Type = TrackPartType.MIDIDrum Then
                gr.FillRectangle(gradDrum, tkFilledBounds)
            ElseIf t.Type = TrackPartType.Video Then
                gr.FillRectangle(gradVideo, tkFilledBounds)
            ElseIf t.Type = TrackPartType.Text Then
                gr.FillRectangle(gradPicture, tkFilledBounds)
            End If
        Else
            gr.FillRectangle(gradOpen, tkFilledBounds)
        End If

        ' All six brushes are disposed, whether or not they were used.
        gradOpen.Dispose()
        gradInstrument.Dispose()
        gradDrum.Dispose()
        gradAudio.Dispose()
        gradVideo.Dispose()
        gradPicture.Dispose()

        ' Bevel lines: a dark line at the bottom, a light line at the top, a shade line just above
        ' the bottom, and a light line on the right edge.
        DrawEdgeLine(gr, GraphiteStyle.LineColor, tkBounds.X, tkBounds.Bottom - 1, Me.Width - 2, tkBounds.Bottom - 1)
        DrawEdgeLine(gr, Graphite.GetColor(0.3), tkBounds.X, tkBounds.Y, Me.Width - 3, tkBounds.Y)
        DrawEdgeLine(gr, Graphite.GetColor(-0.05), tkBounds.X, tkBounds.Bottom - 2, Me.Width - 2, tkBounds.Bottom - 2)
        DrawEdgeLine(gr, Graphite.GetColor(0.2), Me.Width - 2, tkBounds.Y, Me.Width - 2, tkBounds.Bottom)

        ' An icon value with no case in Bitmap48FromIcon gives a blank 48-pixel bitmap.
        Dim b As Bitmap = Bitmap48FromIcon(t.Icon)

        ' The icon button is drawn enabled in read-only mode, although clicks on it are ignored
        ' there.
        DrawMiniToolbarButton(gr, b, New Rectangle(tkBounds.X + 1, tkBounds.Y + 1, 48, 48), "Change Icon", True, False)

        Dim lineSize As Integer = 22

        Dim str As New StringFormat(StringFormatFlags.NoWrap)
        str.Trimming = StringTrimming.EllipsisCharacter
        str.LineAlignment = StringAlignment.Center

        Dim titleBounds As New Rectangle(2 + 50, tkBounds.Y + 2, 121, lineSize) 'rectangle for the title
        ' The hover highlight is sized to the measured name, not the whole title box, and then
        ' grown by 1 pixel on each side.
        DrawHighlightControl(gr, Rectangle.Inflate(New Rectangle(titleBounds.Location, Size.Ceiling(gr.MeasureString(t.Name, Me.Font, titleBounds.Size, str))), 1, 1), "Click to edit")

        gr.DrawString(t.Name, Me.Font, New SolidBrush(GraphiteStyle.TextColor), titleBounds, str)

        'Start drawing instrument selectors, sound slider, etc
        Dim rectInstY As Integer = tkBounds.Y + lineSize + 3
        ' The same strip layout that OnMouseClick recomputes for hit-testing.
        Dim rectInstH As Integer = 20
        Dim rectInstX As Integer = tkBounds.X + 2 + 50 + 3

        ' The strip frame is 3 + 4 × 20 + 3 = 86 pixels wide and 26 high, running from y + 22 to
        ' the bottom of the 48-pixel icon area.
        GraphiteStyle.DrawSquaredButton(gr, New Rectangle(New Point(tkBounds.X + 2 + 50, tkBounds.Y + lineSize), New Size(3 + rectInstH * 4 + 3, 26)), ButtonState.Normal)

        'Only pre-defined record track types may be selected.    
        Select Case t.Type
            ' Audio tracks get the effects glyph, MIDI and drum tracks the wrench, and any other
            ' type a permanently disabled wrench.
            Case TrackPartType.Audio
                DrawMiniToolbarButton(gr, icons.Effects, New Rectangle(rectInstX, rectInstY, rectInstH, rectInstH), "Live Effects", Not Me.ReadOnly, True)
            Case TrackPartType.MIDIDrum, TrackPartType.MIDI
                DrawMiniToolbarButton(gr, icons.Wrench, New Rectangle(rectInstX, rectInstY, rectInstH, rectInstH), "Track Instrument Options", Not Me.ReadOnly, True)
            Case Else
                DrawMiniToolbarButton(gr, icons.Wrench, New Rectangle(rectInstX, rectInstY, rectInstH, rectInstH), "Track Options", False, True)
        End Select

        ' The solo button is always enabled, and it is drawn pushed while the track has Headphones
        ' set.
        DrawMiniToolbarButton(gr, icons.Headphones, New Rectangle(rectInstX + rectInstH, rectInstY, rectInstH, rectInstH), "Solo Track", True, True, t.Headphones)

        If (t.Type = TrackPartType.MIDI OrElse t.Type = TrackPartType.Audio) Then
            ' Enabled under the same condition OnMouseClick uses before starting to record.
            DrawMiniToolbarButton(gr, If(t.Selection.IsRecording, icons.RecordSelected, icons.Record), New Rectangle(rectInstX + rectInstH * 2, rectInstY, rectInstH, rectInstH), "Recording", Not Me.ReadOnly)
        Else
            DrawMiniToolbarButton(gr, If(t.Selection.IsRecording, icons.RecordSelected, icons.Record), New Rectangle(rectInstX + rectInstH * 2, rectInstY, rectInstH, rectInstH), "Recording", False)
        End If

        DrawMiniToolbarButton(gr, If(t.Selection.TimelineOpen = TimelineType.None, icons.ShowTimelines, icons.HideTimelines), New Rectangle(rectInstX + rectInstH * 3, rectInstY, rectInstH, rectInstH), "Dynamic Mixing", True, True, False)

        If t.Selection.TimelineOpen <> TimelineType.None Then
            Dim toggled As Boolean = False
            Select Case t.Selection.TimelineOpen
                Case TimelineType.Volume
                    toggled = t.UseVolumeTimeline
                Case TimelineType.Pan
                    toggled = t.UsePanTimeline
            End Select

            ' The track's own timeline band is drawn 50 pixels below its heading.
            DrawDynamicControls(gr, tkBounds.Y + 50, t.Selection.TimelineOpen.ToString(), toggled)
        End If

        If Me.ShowMixer Then
            ' The mixer origin for this row: x 175, at the row's painted top.
            Dim r As New Rectangle(175, y + TrackStart, 0, 0)
            Dim volshift As Rectangle = RectAdd(Me.SpeakerIcon, r)
            ' The icon button grows 2 pixels on each side, from 16 to 20 pixels, while hit-testing
            ' still uses the 16-pixel SpeakerIcon.
            volshift.Inflate(2, 2)
            Me.DrawMiniToolbarButton(gr, icons.Amplify, volshift, "Volume", True, True)
            ' The slider position is Volume / 100, and it is drawn disabled while the volume
            ' timeline drives the track.
            GraphiteStyle.DrawSlider(gr, RectAdd(VolumeSlider, r), t.Volume / 100, Not t.UseVolumeTimeline)

            Dim ppshift As Rectangle = RectAdd(Me.PanIcon, r)
            ppshift.Inflate(2, 2)
            Me.DrawMiniToolbarButton(gr, icons.Pan, ppshift, "Pan", True, True)
            GraphiteStyle.DrawSlider(gr, RectAdd(PanSlider, r), t.Pan / 100, Not t.UsePanTimeline)
        End If

        ' This stored rectangle is what every later hit-test reads; its height includes the
        ' timeline band when that band is open, matching OnPaint's row height.
        t.Selection.Rect = New Rectangle(tkBounds.X, tkBounds.Y, tkBounds.Width, If(t.Selection.TimelineOpen = TimelineType.None, 50, 100))
    End Sub

    ''' <summary>
    ''' Hover is judged from the mouse position at paint time, and the tooltip is set only when it
    ''' differs, so it is not reset on every repaint.
    ''' </summary>
    Protected Sub DrawMiniToolbarButton(ByVal gr As Graphics, ByVal icon As Bitmap, ByVal r As Rectangle, ByVal tooltip As String, Optional ByVal enabled As Boolean = True, Optional ByVal monochrome As Boolean = False, Optional ByVal checked As Boolean = False)
        'Check to see if mouse is on the button and adjust appropriately.
        Dim faded As Bitmap = Nothing
        If Not enabled Then
            ' A disabled icon is swapped for a half-alpha copy, which is disposed at the end of
            ' this method.
            faded = ZPixel.GraphicsUtils.MultiplyAlpha(icon, 0.5F)
            icon = faded
        End If
        If enabled AndAlso Me.RectangleToScreen(r).Contains(MousePosition) Then
            If Me.ttpTracks.GetToolTip(Me) <> tooltip Then Me.ttpTracks.SetToolTip(Me, tooltip)

            ' Drawn pushed while checked, or while the control holds mouse capture with the left
            ' button down, meaning mid-press.
            If checked OrElse (Me.Capture AndAlso MouseButtons = Windows.Forms.MouseButtons.Left) Then
                GraphiteStyle.DrawButton(gr, r, ButtonState.Pushed)
            Else
                GraphiteStyle.DrawButton(gr, r, ButtonState.Flat)
            End If
        Else
            ' The tooltip is cleared only if it is this button's own, so another hovered control's
            ' tooltip is not wiped.
            If Me.ttpTracks.GetToolTip(Me) = tooltip Then
                Me.ttpTracks.SetToolTip(Me, "")
            End If

            If checked Then GraphiteStyle.DrawButton(gr, r, ButtonState.Pushed)
        End If

        If icon Is Nothing = False Then
            If monochrome Then
                ' The monochrome version is made once per bitmap instance during a paint and
                ' reused by later buttons in the same paint.
                If Not cachedGraphiteIcons.ContainsKey(icon) Then
                    cachedGraphiteIcons.Add(icon, GraphiteStyle.GenerateImage(icon, True))
                End If

                ' Icons are drawn at their own size and centred: a 48-pixel icon in a 48-pixel box
                ' gets offset 0, and a 16-pixel glyph in a 20-pixel box gets offset 2.
                gr.DrawImage(cachedGraphiteIcons.Item(icon), r.X + r.Width \ 2 - icon.Width \ 2, r.Y + r.Height \ 2 - icon.Height \ 2, icon.Width, icon.Height)
            Else
                gr.DrawImage(icon, r.X + r.Width \ 2 - icon.Width \ 2, r.Y + r.Height \ 2 - icon.Height \ 2, icon.Width, icon.Height)
            End If
        End If

        If faded IsNot Nothing Then faded.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a rounded translucent highlight only while the mouse is over r, and sets or clears the
    ''' tooltip the same way the toolbar buttons do.
    ''' </summary>
    Protected Sub DrawHighlightControl(ByVal gr As Graphics, ByVal r As Rectangle, ByVal tooltip As String)
        If Me.RectangleToScreen(r).Contains(MousePosition) Then
            Dim rGP As GraphicsPath = ZPixel.GraphicsUtils.GetRoundedRect(r, 3)

            If Me.ttpTracks.GetToolTip(Me) <> tooltip Then Me.ttpTracks.SetToolTip(Me, tooltip)

            Dim pm As Drawing2D.PixelOffsetMode = gr.PixelOffsetMode
            ' Half-pixel offset is used for the fill, and the previous mode is restored afterwards
            ' so later drawing is unaffected.
            gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
            If Me.Capture AndAlso MouseButtons = Windows.Forms.MouseButtons.Left Then
                ' The highlight is stronger while pressed (alpha 127) than on plain hover (alpha
                ' 100).
                gr.FillPath(New SolidBrush(Color.FromArgb(127, GraphiteStyle.TextColor)), rGP)
            Else
                gr.FillPath(New SolidBrush(Color.FromArgb(100, GraphiteStyle.TextColor)), rGP)
            End If
            gr.PixelOffsetMode = pm
        ElseIf Me.ttpTracks.GetToolTip(Me) = tooltip Then
            Me.ttpTracks.SetToolTip(Me, "")
        End If
    End Sub

    Protected Sub DrawCheckButton(ByVal gr As Graphics, ByVal r As Rectangle, ByVal tooltip As String, ByVal checked As Boolean, ByVal enabled As Boolean)
        Dim state As VisualStyles.CheckBoxState
        If enabled AndAlso Me.RectangleToScreen(r).Contains(MousePosition) Then
            If Me.ttpTracks.GetToolTip(Me) <> tooltip Then Me.ttpTracks.SetToolTip(Me, tooltip)

            ' Reads the global button state, so pressing anywhere while hovering shows the pressed
            ' glyph.
            If Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
                If checked Then
                    state = VisualStyles.CheckBoxState.CheckedPressed
                Else
                    state = VisualStyles.CheckBoxState.UncheckedPressed
                End If
            Else
                If checked Then
                    state = VisualStyles.CheckBoxState.CheckedHot
                Else
                    state = VisualStyles.CheckBoxState.UncheckedHot
                End If
            End If
        Else
            If enabled Then
                If checked Then
                    state = VisualStyles.CheckBoxState.CheckedNormal
                Else
                    state = VisualStyles.CheckBoxState.UncheckedNormal
                End If
            Else
                If checked Then
                    state = VisualStyles.CheckBoxState.CheckedDisabled
                Else
                    state = VisualStyles.CheckBoxState.UncheckedDisabled
                End If
            End If

            If Me.ttpTracks.GetToolTip(Me) = tooltip Then
                Me.ttpTracks.SetToolTip(Me, "")
            End If
        End If

        Dim glyphsize As Size = CheckBoxRenderer.GetGlyphSize(gr, state)
        ' The / operator yields Doubles that are rounded back to integers. For a 13-pixel glyph in
        ' a 24-pixel box at x 16, the x is 16 + 12 - 6.5 = 21.5, which rounds to 22.
        CheckBoxRenderer.DrawCheckBox(gr, New Point(r.X + r.Width / 2 - glyphsize.Width / 2, r.Y + r.Height / 2 - glyphsize.Height / 2), state)
    End Sub

    ''' <summary>
    ''' Maps an icon value to its loaded 48-pixel image; any value without a case gets a new blank
    ''' 48x48 bitmap on each call.
    ''' </summary>
    Protected Function Bitmap48FromIcon(ByVal icon As InstrumentIcon) As Bitmap
        Select Case icon
            Case InstrumentIcon.Clarinet
                Return Me.icons.Clarinet
            Case InstrumentIcon.Drum
                Return Me.icons.Drum
            Case InstrumentIcon.Flute
                Return Me.icons.Flute
            Case InstrumentIcon.Generic
                Return Me.icons.Generic
            Case InstrumentIcon.Keyboard
                Return Me.icons.Keyboard
            Case InstrumentIcon.SynthPad
                Return Me.icons.Synthpad
            Case InstrumentIcon.Trumpet
                Return Me.icons.Trumpet
            Case InstrumentIcon.AcousticGuitar
                Return icons.AcousticGuitar
            Case InstrumentIcon.RockGuitar
                Return icons.RockGuitar
            Case InstrumentIcon.Audio
                Return icons.Audio
            Case InstrumentIcon.Cello
                Return icons.Cello
            Case Else
                Return New Bitmap(48, 48)
        End Select
    End Function

    ''' <summary>
    ''' All four fields are summed, so a zero-size second rectangle makes this a pure translation.
    ''' </summary>
    Public Function RectAdd(ByVal rect1 As Rectangle, ByVal rect2 As Rectangle) As Rectangle
        Return New Rectangle(rect1.X + rect2.X, rect1.Y + rect2.Y, rect1.Width + rect2.Width, rect1.Height + rect2.Height)
    End Function

    Private Sub DrawEdgeLine(ByVal gr As Graphics, ByVal c As Color, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' The pen is disposed right after the single line is drawn.
        Using p As New Pen(c, 1)
            gr.DrawLine(p, x1, y1, x2, y2)
        End Using
    End Sub

    ''' <summary>
    ''' Marks every track selected without repainting; the caller decides when to redraw.
    ''' </summary>
    Public Sub SelectAll()
        If Project Is Nothing = False Then
            For Each t As Track In Project.Tracks
                t.Selection.IsSelected = True
            Next
        End If
    End Sub

    Protected Sub UnselectAll()
        If Project Is Nothing = False Then
            For Each t As Track In Project.Tracks
                t.Selection.IsSelected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' If no track is selected, selects the first one; an empty track list is left as it is.
    ''' </summary>
    Protected Sub SelectionCheck()
        If Project Is Nothing = False Then
            For Each t As Track In Project.Tracks
                If t.Selection.IsSelected Then Exit Sub
            Next

            If Project.Tracks.Count > 0 Then Project.Tracks(0).Selection.IsSelected = True
        End If
    End Sub

    ''' <summary>
    ''' Applies a press or drag on a slider and returns True only when a static volume or pan value
    ''' changed. Volume is (x − slider left) / 120 × 100; for a slider starting at 197, a click at
    ''' 257 gives 50. Because the point lies inside the 120-pixel slider, the result runs from 0 up
    ''' to 119/120 × 100 ≈ 99.2.
    ''' </summary>
    Protected Function MixerCheck(ByVal p As Point) As Boolean
        Dim changeOccured As Boolean
        If _showingMix AndAlso Not Me.ReadOnly Then
            If Project Is Nothing = False Then
                For Each t As Track In Project.Tracks
                    If t.Selection.Rect.Contains(p) Then
                        ' The shift uses x 175 directly rather than the row's X, which
                        ' DrawTrackHeading always sets to 0.
                        Dim rectShift As New Rectangle(175, t.Selection.Rect.Y, 0, 0)
                        'Volume
                        If RectAdd(VolumeSlider, rectShift).Contains(p) Then
                            If Not t.UseVolumeTimeline Then
                                If Not _staticMixUndo Then
                                    UndoRedo.SaveUndo(Project, "Change Track Volume")
                                    _staticMixUndo = True
                                End If
                                t.Volume = (p.X - RectAdd(VolumeSlider, rectShift).X) / CDbl(VolumeSlider.Width) * 100
                                changeOccured = True
                                Return changeOccured
                            Else
                                'This track is currently showing the volume timeline.
                                t.Selection.TimelineOpen = TimelineType.Volume
                                Me.FindForm.Refresh()
                                changeOccured = False
                                Return changeOccured
                            End If
                        ElseIf RectAdd(PanSlider, rectShift).Contains(p) Then
                            If Not t.UsePanTimeline Then
                                If Not _staticMixUndo Then
                                    UndoRedo.SaveUndo(Project, "Change Track Pan")
                                    _staticMixUndo = True
                                End If
                                ' Pan is scaled by the 120-pixel width that both sliders share,
                                ' giving the same 0 to under 100 range as volume.
                                t.Pan = (p.X - RectAdd(PanSlider, rectShift).X) / CDbl(VolumeSlider.Width) * 100
                                changeOccured = True
                                Return changeOccured
                            Else
                                t.Selection.TimelineOpen = TimelineType.Pan
                                Me.FindForm.Refresh()
                                changeOccured = False
                                Return changeOccured
                            End If
                        End If
                    End If
                Next

                ' No slider on any track contained the point.
                Return False
            End If
        End If
        Return changeOccured
    End Function

    Private Sub VolumeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VolumeToolStripMenuItem.Click
        ' Switches the band of the track the timeline menu was opened for, and moves the check
        ' mark to match.
        PopupTrack.Selection.TimelineOpen = TimelineType.Volume
        VolumeToolStripMenuItem.Checked = True
        PanToolStripMenuItem.Checked = False
        Me.FindForm.Refresh()
    End Sub

    Private Sub PanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanToolStripMenuItem.Click
        PopupTrack.Selection.TimelineOpen = TimelineType.Pan
        VolumeToolStripMenuItem.Checked = False
        PanToolStripMenuItem.Checked = True
        Me.FindForm.Refresh()
    End Sub

    Private currentSnap As Double

    Private Sub NoteSnapToolStripMenuItem_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles NoteSnapToolStripMenuItem.DropDownItemClicked
        ' The clicked item's Tag is parsed with the invariant culture, so a value like "0.25"
        ' reads the same under any system locale.
        currentSnap = Double.Parse(CType(e.ClickedItem.Tag, String), Globalization.CultureInfo.InvariantCulture)

        ' Clears every item and then checks the clicked one, so exactly one snap item is shown
        ' checked.
        For Each ti As ToolStripMenuItem In NoteSnapToolStripMenuItem.DropDownItems
            ti.Checked = False
        Next
        CType(e.ClickedItem, ToolStripMenuItem).Checked = True
    End Sub

    Private Sub DevicesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DevicesToolStripMenuItem1.Click, DevicesToolStripMenuItem2.Click
        ' Opens the options dialog on its second tab (index 1).
        My.Forms.OptionsForm.TabControl1.SelectedIndex = 1
        My.Forms.OptionsForm.ShowDialog(Me.FindForm)
    End Sub

    Private Sub IconMenu_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles IconMenu.Closing
        ' Closing always releases the track; the existing comment below relies on ItemClicked
        ' having run with the track still set.
        PopupTrack = Nothing
    End Sub

    Private Sub IconMenu_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles IconMenu.ItemClicked
        If PopupTrack Is Nothing = False Then
            UndoRedo.SaveUndo(Project, "Change Track Icon")
            ' The clicked item's position in the menu is the icon's enum value, given the build
            ' order in the constructor.
            PopupTrack.Icon = CType(Me.IconMenu.Items.IndexOf(e.ClickedItem), InstrumentIcon)
            'Set popup track to Nothing on IconMenu.Closing.
            Me.Invalidate()
        End If
    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        If Project Is Nothing = False AndAlso Not Me.ReadOnly AndAlso PopupTrack Is Nothing = False Then
            Dim str As String = InputBox("Type in a new name for the track:", "Track Name", PopupTrack.Name)

            ' InputBox returns an empty string on Cancel, so an empty result is treated as cancel
            ' and the name is kept; PopupTrack stays set in that case.
            If str <> "" Then
                UndoRedo.SaveUndo(Project, "Change Track Name")
                PopupTrack.Name = str
                PopupTrack = Nothing
                Me.Invalidate()
            End If
        End If
    End Sub

    Private Sub TrackMenu_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles TrackMenu.Closed
        ' Any close other than an item click clears the track; after an item click it is kept so
        ' that item's handler can still read it.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then PopupTrack = Nothing
    End Sub

    Private Sub DeleteTrackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTrackToolStripMenuItem.Click
        If Project Is Nothing = False AndAlso Not Me.ReadOnly Then
            ' Deletes every selected track, not only PopupTrack; they are gathered into a list
            ' first because removing from Project.Tracks while iterating it would break the loop.
            UndoRedo.SaveUndo(Project, "Delete Track(s)")
            Dim remList As New List(Of Track)

            For Each tk As Track In Project.Tracks
                If tk.Selection.IsSelected Then remList.Add(tk)
            Next

            For Each tk As Track In remList
                Project.Tracks.Remove(tk)
            Next

            Me.Invalidate()
        End If
        ' Cleared whether or not anything was deleted.
        PopupTrack = Nothing
    End Sub

    Private Sub MasterVolumeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterVolumeToolStripMenuItem.Click
        If Project Is Nothing = False Then
            ' Sets which timeline the master row shows.
            Project.Selection.TimelineOpen = TimelineType.Volume
            Me.FindForm.Refresh()
        End If
    End Sub

    Private Sub MasterPanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MasterPanToolStripMenuItem.Click
        If Project Is Nothing = False Then
            Project.Selection.TimelineOpen = TimelineType.Pan
            Me.FindForm.Refresh()
        End If
    End Sub

    Private Sub txtEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEdit.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter writes the text to the track still held, if any, and then ends the edit.
                If CurrentEditTrack Is Nothing = False Then CurrentEditTrack.Name = txtEdit.Text
                txtEdit.Visible = False
                CurrentEditTrack = Nothing

                ' Handled stops the text box from processing Enter or Escape itself.
                e.Handled = True
            Case Keys.Escape
                txtEdit.Visible = False
                CurrentEditTrack = Nothing

                e.Handled = True
        End Select
    End Sub

    Private Sub txtEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEdit.LostFocus
        ' Losing focus ends the edit without saving the typed name.
        txtEdit.Visible = False
        CurrentEditTrack = Nothing
    End Sub

    Private Sub CutTrackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutTrackToolStripMenuItem.Click
        ' Acts only when the menu's track is selected; it puts the track on the clipboard under
        ' the "Z-MaestroTrack" format and then removes it from the project.
        If Not Project Is Nothing AndAlso Not PopupTrack Is Nothing AndAlso PopupTrack.Selection.IsSelected Then
            Clipboard.Clear()
            Clipboard.SetData("Z-MaestroTrack", PopupTrack)
            Project.Tracks.Remove(PopupTrack)
            Me.FindForm.Refresh()
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' Same clipboard step as Cut, but the track stays in the project.
        If Not Project Is Nothing AndAlso Not PopupTrack Is Nothing AndAlso PopupTrack.Selection.IsSelected Then
            Clipboard.Clear()
            Clipboard.SetData("Z-MaestroTrack", PopupTrack)
        End If
    End Sub
End Class
