Partial Class MainForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MainToolStripContainer = New System.Windows.Forms.ToolStripContainer
        Me.TopSplitContainer = New System.Windows.Forms.SplitContainer
        Me.zomBar = New ZMaestroApp.ZoomTrackBar
        Me.trkHeading = New ZMaestroApp.TrackHeadingView
        Me.trkView = New ZMaestroApp.TrackView
        Me.timSlider = New ZMaestroApp.TimeSlider
        Me.playControls = New ZMaestroApp.PlayControlStrip
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.recordView = New ZMaestroApp.RecordingContainer
        Me.RollEditorContainer1 = New ZMaestroApp.RollEditorContainer
        Me.rollEditor = New ZMaestroApp.RollEditor
        Me.drumEditor = New ZMaestroApp.DrumEditor
        Me.audEditor = New ZMaestroApp.AudioEditorContainer
        Me.pBrowser = New ZMaestroApp.PartBrowser
        Me.tlsTrack = New System.Windows.Forms.ToolStrip
        Me.NewTrackToolStripButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.NewSoftwareInstrumentTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewDrumTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewAudioTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewVideoTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewTextTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteTrackToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.MoveUpTrackToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.MoveDownTrackToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.tlsAudio = New System.Windows.Forms.ToolStrip
        Me.tlsPart = New System.Windows.Forms.ToolStrip
        Me.MergePartsToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SplitPartsToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.PlayPartToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.tlsMain = New System.Windows.Forms.ToolStrip
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PasteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportFromMIDIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportFromAudioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportFromAudioCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RecentDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RevertToLastSavedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToMIDIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToAudioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ProjectPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProjectInstrumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InstrumentTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DrumTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AudioTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VideoTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TextTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.MoveTracksUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MoveTracksDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowMasterTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MergePartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitPartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.PlayPartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.AudioEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeftScaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RightScaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.SpectrogramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpectrogramColorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.PianoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DrumSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SampleProjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.BuyNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.prgSyncAudio = New System.Windows.Forms.ToolStripProgressBar
        Me.lblSyncAudio = New System.Windows.Forms.ToolStripLabel
        Me.BuyNowToolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.BuyNowToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.UpdateToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ofdOpen = New System.Windows.Forms.OpenFileDialog
        Me.sfdSave = New System.Windows.Forms.SaveFileDialog
        Me.MainToolTipProvider = New System.Windows.Forms.ToolTip(Me.components)
        Me.sfdMIDIExport = New System.Windows.Forms.SaveFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.ViewPanel = New ZMaestroApp.SupressScrollPanel
        Me.sfdAudioExport = New System.Windows.Forms.SaveFileDialog
        Me.ofdMIDIImport = New System.Windows.Forms.OpenFileDialog
        Me.ofdAudioImport = New System.Windows.Forms.OpenFileDialog
        Me.ProjectMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewTrackToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.InstTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DrumTrackToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.AudioTrackToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.VideoTrackToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.TextTrackToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator
        Me.ProjPropsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TimeSelectToolStripButton = New GalneRia.GraphiteStyle.GraphiteToolStripButton
        Me.FreqSelectToolStripButton = New GalneRia.GraphiteStyle.GraphiteToolStripButton
        Me.RectSelectToolStripButton = New GalneRia.GraphiteStyle.GraphiteToolStripButton
        Me.LassoSelectToolStripButton = New GalneRia.GraphiteStyle.GraphiteToolStripButton
        Me.MainToolStripContainer.ContentPanel.SuspendLayout()
        Me.MainToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.MainToolStripContainer.SuspendLayout()
        Me.TopSplitContainer.Panel1.SuspendLayout()
        Me.TopSplitContainer.Panel2.SuspendLayout()
        Me.TopSplitContainer.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.RollEditorContainer1.RollEditorPanel.SuspendLayout()
        Me.tlsTrack.SuspendLayout()
        Me.tlsAudio.SuspendLayout()
        Me.tlsPart.SuspendLayout()
        Me.tlsMain.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.ProjectMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStripContainer
        '
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer.BottomToolStripPanel, CType(resources.GetObject("MainToolStripContainer.BottomToolStripPanel.ShowHelp"), Boolean))
        '
        'MainToolStripContainer.ContentPanel
        '
        Me.MainToolStripContainer.ContentPanel.Controls.Add(Me.TopSplitContainer)
        Me.MainToolStripContainer.ContentPanel.Controls.Add(Me.playControls)
        Me.MainToolStripContainer.ContentPanel.Controls.Add(Me.BottomPanel)
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer.ContentPanel, CType(resources.GetObject("MainToolStripContainer.ContentPanel.ShowHelp"), Boolean))
        resources.ApplyResources(Me.MainToolStripContainer.ContentPanel, "MainToolStripContainer.ContentPanel")
        resources.ApplyResources(Me.MainToolStripContainer, "MainToolStripContainer")
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer.LeftToolStripPanel, CType(resources.GetObject("MainToolStripContainer.LeftToolStripPanel.ShowHelp"), Boolean))
        Me.MainToolStripContainer.Name = "MainToolStripContainer"
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer.RightToolStripPanel, CType(resources.GetObject("MainToolStripContainer.RightToolStripPanel.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer, CType(resources.GetObject("MainToolStripContainer.ShowHelp"), Boolean))
        '
        'MainToolStripContainer.TopToolStripPanel
        '
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.tlsTrack)
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.tlsAudio)
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.tlsPart)
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.tlsMain)
        Me.MainToolStripContainer.TopToolStripPanel.Controls.Add(Me.mnuMain)
        Me.HelpProvider1.SetShowHelp(Me.MainToolStripContainer.TopToolStripPanel, CType(resources.GetObject("MainToolStripContainer.TopToolStripPanel.ShowHelp"), Boolean))
        '
        'TopSplitContainer
        '
        resources.ApplyResources(Me.TopSplitContainer, "TopSplitContainer")
        Me.TopSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.TopSplitContainer.Name = "TopSplitContainer"
        '
        'TopSplitContainer.Panel1
        '
        Me.TopSplitContainer.Panel1.Controls.Add(Me.zomBar)
        Me.TopSplitContainer.Panel1.Controls.Add(Me.trkHeading)
        Me.HelpProvider1.SetShowHelp(Me.TopSplitContainer.Panel1, CType(resources.GetObject("TopSplitContainer.Panel1.ShowHelp"), Boolean))
        '
        'TopSplitContainer.Panel2
        '
        Me.TopSplitContainer.Panel2.Controls.Add(Me.trkView)
        Me.TopSplitContainer.Panel2.Controls.Add(Me.timSlider)
        Me.HelpProvider1.SetShowHelp(Me.TopSplitContainer.Panel2, CType(resources.GetObject("TopSplitContainer.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.TopSplitContainer, CType(resources.GetObject("TopSplitContainer.ShowHelp"), Boolean))
        '
        'zomBar
        '
        Me.zomBar.AllowDrop = True
        resources.ApplyResources(Me.zomBar, "zomBar")
        Me.zomBar.DrawLines = True
        Me.zomBar.Maximum = 300
        Me.zomBar.Minimum = 4
        Me.zomBar.Name = "zomBar"
        Me.HelpProvider1.SetShowHelp(Me.zomBar, CType(resources.GetObject("zomBar.ShowHelp"), Boolean))
        Me.zomBar.Value = 70
        '
        'trkHeading
        '
        Me.trkHeading.AllowDrop = True
        resources.ApplyResources(Me.trkHeading, "trkHeading")
        Me.HelpProvider1.SetHelpKeyword(Me.trkHeading, resources.GetString("trkHeading.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.trkHeading, CType(resources.GetObject("trkHeading.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.trkHeading.Name = "trkHeading"
        Me.trkHeading.Project = Nothing
        Me.trkHeading.ProjectMenu = Nothing
        Me.trkHeading.ReadOnly = False
        Me.HelpProvider1.SetShowHelp(Me.trkHeading, CType(resources.GetObject("trkHeading.ShowHelp"), Boolean))
        Me.trkHeading.ShowMixer = False
        Me.trkHeading.TrackStart = 0
        '
        'trkView
        '
        Me.trkView.AllowDrop = True
        Me.trkView.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.trkView.AutoScrollPosition = New System.Drawing.Point(0, 0)
        Me.trkView.BackColor = System.Drawing.Color.Gainsboro
        Me.trkView.CurrentPosition = 0
        Me.trkView.CustomHScroll = Nothing
        Me.trkView.CustomVScroll = Nothing
        resources.ApplyResources(Me.trkView, "trkView")
        Me.trkView.DragPart = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me.trkView, resources.GetString("trkView.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.trkView, CType(resources.GetObject("trkView.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.trkView.MeasureSize = 70
        Me.trkView.Name = "trkView"
        Me.trkView.Project = Nothing
        Me.trkView.ProjectMenu = Nothing
        Me.trkView.ReadOnly = False
        Me.HelpProvider1.SetShowHelp(Me.trkView, CType(resources.GetObject("trkView.ShowHelp"), Boolean))
        Me.trkView.SpecialMode = ZMaestroApp.TrackView.SpecialModeEnum.None
        Me.trkView.TrackStart = 25
        '
        'timSlider
        '
        Me.timSlider.AllowDrop = True
        Me.timSlider.CurrentPosition = 0
        resources.ApplyResources(Me.timSlider, "timSlider")
        Me.timSlider.LeftBlank = 0
        Me.timSlider.Name = "timSlider"
        Me.timSlider.PartColor = System.Drawing.Color.Empty
        Me.timSlider.PartLength = 0
        Me.timSlider.PartName = Nothing
        Me.timSlider.Project = Nothing
        Me.timSlider.RightBlank = 0
        Me.timSlider.ScrolledOffset = 0
        Me.HelpProvider1.SetShowHelp(Me.timSlider, CType(resources.GetObject("timSlider.ShowHelp"), Boolean))
        Me.timSlider.ShowPart = False
        Me.timSlider.StartValue = 1
        Me.timSlider.Suffix = Nothing
        Me.timSlider.UnitSize = 70
        Me.timSlider.UseGlobalMeasureSize = True
        '
        'playControls
        '
        Me.playControls.AllowDrop = True
        Me.playControls.BackColor = System.Drawing.Color.Silver
        Me.playControls.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.playControls, "playControls")
        Me.playControls.Name = "playControls"
        Me.playControls.Project = Nothing
        Me.playControls.RecordMode = False
        Me.HelpProvider1.SetShowHelp(Me.playControls, CType(resources.GetObject("playControls.ShowHelp"), Boolean))
        Me.playControls.SplitPosition = 300
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.recordView)
        Me.BottomPanel.Controls.Add(Me.RollEditorContainer1)
        Me.BottomPanel.Controls.Add(Me.audEditor)
        Me.BottomPanel.Controls.Add(Me.pBrowser)
        resources.ApplyResources(Me.BottomPanel, "BottomPanel")
        Me.BottomPanel.Name = "BottomPanel"
        Me.HelpProvider1.SetShowHelp(Me.BottomPanel, CType(resources.GetObject("BottomPanel.ShowHelp"), Boolean))
        '
        'recordView
        '
        resources.ApplyResources(Me.recordView, "recordView")
        Me.recordView.Name = "recordView"
        Me.recordView.Project = Nothing
        Me.HelpProvider1.SetShowHelp(Me.recordView, CType(resources.GetObject("recordView.ShowHelp"), Boolean))
        '
        'RollEditorContainer1
        '
        resources.ApplyResources(Me.RollEditorContainer1, "RollEditorContainer1")
        Me.RollEditorContainer1.Name = "RollEditorContainer1"
        Me.RollEditorContainer1.RollEditor = Me.rollEditor
        '
        'RollEditorContainer1.RollEditorPanel
        '
        Me.RollEditorContainer1.RollEditorPanel.Controls.Add(Me.rollEditor)
        Me.RollEditorContainer1.RollEditorPanel.Controls.Add(Me.drumEditor)
        resources.ApplyResources(Me.RollEditorContainer1.RollEditorPanel, "RollEditorContainer1.RollEditorPanel")
        Me.RollEditorContainer1.RollEditorPanel.Name = "RollEditorPanel"
        Me.HelpProvider1.SetShowHelp(Me.RollEditorContainer1.RollEditorPanel, CType(resources.GetObject("RollEditorContainer1.RollEditorPanel.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.RollEditorContainer1, CType(resources.GetObject("RollEditorContainer1.ShowHelp"), Boolean))
        '
        'rollEditor
        '
        Me.rollEditor.AutoScrollMinSize = New System.Drawing.Size(40, 1280)
        Me.rollEditor.AutoScrollPosition = New System.Drawing.Point(0, 0)
        Me.rollEditor.CurrentPosition = 0
        Me.rollEditor.CustomHScroll = Nothing
        Me.rollEditor.CustomVScroll = Nothing
        resources.ApplyResources(Me.rollEditor, "rollEditor")
        Me.rollEditor.IsMonitoring = False
        Me.rollEditor.KeyWidth = 40
        Me.rollEditor.MeasureSize = 200
        Me.rollEditor.MonitorNote = -1
        Me.rollEditor.Name = "rollEditor"
        Me.rollEditor.Part = Nothing
        Me.rollEditor.ReadOnly = False
        Me.HelpProvider1.SetShowHelp(Me.rollEditor, CType(resources.GetObject("rollEditor.ShowHelp"), Boolean))
        '
        'drumEditor
        '
        Me.drumEditor.AutoScrollMinSize = New System.Drawing.Size(100, 564)
        Me.drumEditor.AutoScrollPosition = New System.Drawing.Point(0, 0)
        Me.drumEditor.CurrentPosition = 0
        Me.drumEditor.CustomHScroll = Nothing
        Me.drumEditor.CustomVScroll = Nothing
        resources.ApplyResources(Me.drumEditor, "drumEditor")
        Me.drumEditor.IsMonitoring = False
        Me.drumEditor.KeyWidth = 100
        Me.drumEditor.MeasureSize = 60
        Me.drumEditor.MonitorNote = -1
        Me.drumEditor.Name = "drumEditor"
        Me.drumEditor.Part = Nothing
        Me.drumEditor.ReadOnly = False
        Me.HelpProvider1.SetShowHelp(Me.drumEditor, CType(resources.GetObject("drumEditor.ShowHelp"), Boolean))
        '
        'audEditor
        '
        resources.ApplyResources(Me.audEditor, "audEditor")
        Me.audEditor.Name = "audEditor"
        Me.HelpProvider1.SetShowHelp(Me.audEditor, CType(resources.GetObject("audEditor.ShowHelp"), Boolean))
        '
        'pBrowser
        '
        resources.ApplyResources(Me.pBrowser, "pBrowser")
        Me.HelpProvider1.SetHelpKeyword(Me.pBrowser, resources.GetString("pBrowser.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.pBrowser, CType(resources.GetObject("pBrowser.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.pBrowser.Name = "pBrowser"
        Me.HelpProvider1.SetShowHelp(Me.pBrowser, CType(resources.GetObject("pBrowser.ShowHelp"), Boolean))
        '
        'tlsTrack
        '
        Me.tlsTrack.AllowDrop = True
        resources.ApplyResources(Me.tlsTrack, "tlsTrack")
        Me.tlsTrack.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTrackToolStripButton, Me.DeleteTrackToolStripButton, Me.ToolStripSeparator11, Me.MoveUpTrackToolStripButton, Me.MoveDownTrackToolStripButton})
        Me.tlsTrack.Name = "tlsTrack"
        Me.HelpProvider1.SetShowHelp(Me.tlsTrack, CType(resources.GetObject("tlsTrack.ShowHelp"), Boolean))
        '
        'NewTrackToolStripButton
        '
        Me.NewTrackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewTrackToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSoftwareInstrumentTrackToolStripMenuItem, Me.NewDrumTrackToolStripMenuItem, Me.NewAudioTrackToolStripMenuItem, Me.NewVideoTrackToolStripMenuItem, Me.NewTextTrackToolStripMenuItem})
        Me.NewTrackToolStripButton.Image = My.Resources.Resources.add_16
        resources.ApplyResources(Me.NewTrackToolStripButton, "NewTrackToolStripButton")
        Me.NewTrackToolStripButton.Name = "NewTrackToolStripButton"
        '
        'NewSoftwareInstrumentTrackToolStripMenuItem
        '
        Me.NewSoftwareInstrumentTrackToolStripMenuItem.Image = My.Resources.Resources.MIDIPart16
        Me.NewSoftwareInstrumentTrackToolStripMenuItem.Name = "NewSoftwareInstrumentTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewSoftwareInstrumentTrackToolStripMenuItem, "NewSoftwareInstrumentTrackToolStripMenuItem")
        '
        'NewDrumTrackToolStripMenuItem
        '
        Me.NewDrumTrackToolStripMenuItem.Image = My.Resources.Resources.DrumPart16
        Me.NewDrumTrackToolStripMenuItem.Name = "NewDrumTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewDrumTrackToolStripMenuItem, "NewDrumTrackToolStripMenuItem")
        '
        'NewAudioTrackToolStripMenuItem
        '
        Me.NewAudioTrackToolStripMenuItem.Image = My.Resources.Resources.AudioPart16
        Me.NewAudioTrackToolStripMenuItem.Name = "NewAudioTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewAudioTrackToolStripMenuItem, "NewAudioTrackToolStripMenuItem")
        '
        'NewVideoTrackToolStripMenuItem
        '
        Me.NewVideoTrackToolStripMenuItem.Name = "NewVideoTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewVideoTrackToolStripMenuItem, "NewVideoTrackToolStripMenuItem")
        '
        'NewTextTrackToolStripMenuItem
        '
        Me.NewTextTrackToolStripMenuItem.Name = "NewTextTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewTextTrackToolStripMenuItem, "NewTextTrackToolStripMenuItem")
        '
        'DeleteTrackToolStripButton
        '
        Me.DeleteTrackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteTrackToolStripButton.Image = My.Resources.Resources.delete_16
        resources.ApplyResources(Me.DeleteTrackToolStripButton, "DeleteTrackToolStripButton")
        Me.DeleteTrackToolStripButton.Name = "DeleteTrackToolStripButton"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'MoveUpTrackToolStripButton
        '
        Me.MoveUpTrackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MoveUpTrackToolStripButton.Image = My.Resources.Resources.arrow_up_16
        resources.ApplyResources(Me.MoveUpTrackToolStripButton, "MoveUpTrackToolStripButton")
        Me.MoveUpTrackToolStripButton.Name = "MoveUpTrackToolStripButton"
        '
        'MoveDownTrackToolStripButton
        '
        Me.MoveDownTrackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MoveDownTrackToolStripButton.Image = My.Resources.Resources.arrow_down_16
        resources.ApplyResources(Me.MoveDownTrackToolStripButton, "MoveDownTrackToolStripButton")
        Me.MoveDownTrackToolStripButton.Name = "MoveDownTrackToolStripButton"
        '
        'tlsAudio
        '
        Me.tlsAudio.AllowDrop = True
        resources.ApplyResources(Me.tlsAudio, "tlsAudio")
        Me.tlsAudio.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TimeSelectToolStripButton, Me.FreqSelectToolStripButton, Me.RectSelectToolStripButton, Me.LassoSelectToolStripButton})
        Me.tlsAudio.Name = "tlsAudio"
        Me.HelpProvider1.SetShowHelp(Me.tlsAudio, CType(resources.GetObject("tlsAudio.ShowHelp"), Boolean))
        '
        'tlsPart
        '
        Me.tlsPart.AllowDrop = True
        resources.ApplyResources(Me.tlsPart, "tlsPart")
        Me.tlsPart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MergePartsToolStripButton, Me.SplitPartsToolStripButton, Me.ToolStripSeparator13, Me.PlayPartToolStripButton})
        Me.tlsPart.Name = "tlsPart"
        Me.HelpProvider1.SetShowHelp(Me.tlsPart, CType(resources.GetObject("tlsPart.ShowHelp"), Boolean))
        '
        'MergePartsToolStripButton
        '
        Me.MergePartsToolStripButton.CheckOnClick = True
        Me.MergePartsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MergePartsToolStripButton.Image = My.Resources.Resources.MergeParts
        resources.ApplyResources(Me.MergePartsToolStripButton, "MergePartsToolStripButton")
        Me.MergePartsToolStripButton.Name = "MergePartsToolStripButton"
        '
        'SplitPartsToolStripButton
        '
        Me.SplitPartsToolStripButton.CheckOnClick = True
        Me.SplitPartsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SplitPartsToolStripButton.Image = My.Resources.Resources.SplitPart
        resources.ApplyResources(Me.SplitPartsToolStripButton, "SplitPartsToolStripButton")
        Me.SplitPartsToolStripButton.Name = "SplitPartsToolStripButton"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
        '
        'PlayPartToolStripButton
        '
        Me.PlayPartToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PlayPartToolStripButton, "PlayPartToolStripButton")
        Me.PlayPartToolStripButton.Image = My.Resources.Resources.PlayPart
        Me.PlayPartToolStripButton.Name = "PlayPartToolStripButton"
        '
        'tlsMain
        '
        Me.tlsMain.AllowDrop = True
        resources.ApplyResources(Me.tlsMain, "tlsMain")
        Me.tlsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.PrintToolStripButton, Me.toolStripSeparator7, Me.CutToolStripButton, Me.CopyToolStripButton, Me.PasteToolStripButton, Me.toolStripSeparator8, Me.HelpToolStripButton})
        Me.tlsMain.Name = "tlsMain"
        Me.HelpProvider1.SetShowHelp(Me.tlsMain, CType(resources.GetObject("tlsMain.ShowHelp"), Boolean))
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Image = My.Resources.Resources.documents_16
        resources.ApplyResources(Me.NewToolStripButton, "NewToolStripButton")
        Me.NewToolStripButton.Name = "NewToolStripButton"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = My.Resources.Resources.folder_open_16
        resources.ApplyResources(Me.OpenToolStripButton, "OpenToolStripButton")
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = My.Resources.Resources.save_16
        resources.ApplyResources(Me.SaveToolStripButton, "SaveToolStripButton")
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.Image = My.Resources.Resources.print_16
        resources.ApplyResources(Me.PrintToolStripButton, "PrintToolStripButton")
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        resources.ApplyResources(Me.toolStripSeparator7, "toolStripSeparator7")
        '
        'CutToolStripButton
        '
        Me.CutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CutToolStripButton, "CutToolStripButton")
        Me.CutToolStripButton.Image = My.Resources.Resources.cut_16
        Me.CutToolStripButton.Name = "CutToolStripButton"
        '
        'CopyToolStripButton
        '
        Me.CopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CopyToolStripButton, "CopyToolStripButton")
        Me.CopyToolStripButton.Image = My.Resources.Resources.copy_16
        Me.CopyToolStripButton.Name = "CopyToolStripButton"
        '
        'PasteToolStripButton
        '
        Me.PasteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.PasteToolStripButton, "PasteToolStripButton")
        Me.PasteToolStripButton.Image = My.Resources.Resources.paste_16
        Me.PasteToolStripButton.Name = "PasteToolStripButton"
        '
        'toolStripSeparator8
        '
        Me.toolStripSeparator8.Name = "toolStripSeparator8"
        resources.ApplyResources(Me.toolStripSeparator8, "toolStripSeparator8")
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = My.Resources.Resources.Help
        resources.ApplyResources(Me.HelpToolStripButton, "HelpToolStripButton")
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        '
        'mnuMain
        '
        Me.mnuMain.AllowDrop = True
        resources.ApplyResources(Me.mnuMain, "mnuMain")
        Me.mnuMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.TrackToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem, Me.prgSyncAudio, Me.lblSyncAudio, Me.BuyNowToolStripSeparator, Me.BuyNowToolStripButton, Me.UpdateToolStripButton})
        Me.mnuMain.Name = "mnuMain"
        Me.HelpProvider1.SetShowHelp(Me.mnuMain, CType(resources.GetObject("mnuMain.ShowHelp"), Boolean))
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.ImportToolStripMenuItem, Me.RecentDocumentsToolStripMenuItem, Me.RevertToLastSavedToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ExportToToolStripMenuItem, Me.toolStripSeparator1, Me.ProjectPropertiesToolStripMenuItem, Me.ProjectInstrumentsToolStripMenuItem, Me.ToolStripSeparator9, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.toolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = My.Resources.Resources.documents_16
        resources.ApplyResources(Me.NewToolStripMenuItem, "NewToolStripMenuItem")
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = My.Resources.Resources.folder_open_16
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportFromMIDIToolStripMenuItem, Me.ImportFromAudioToolStripMenuItem, Me.ImportFromAudioCDToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        resources.ApplyResources(Me.ImportToolStripMenuItem, "ImportToolStripMenuItem")
        '
        'ImportFromMIDIToolStripMenuItem
        '
        Me.ImportFromMIDIToolStripMenuItem.Name = "ImportFromMIDIToolStripMenuItem"
        resources.ApplyResources(Me.ImportFromMIDIToolStripMenuItem, "ImportFromMIDIToolStripMenuItem")
        '
        'ImportFromAudioToolStripMenuItem
        '
        Me.ImportFromAudioToolStripMenuItem.Name = "ImportFromAudioToolStripMenuItem"
        resources.ApplyResources(Me.ImportFromAudioToolStripMenuItem, "ImportFromAudioToolStripMenuItem")
        '
        'ImportFromAudioCDToolStripMenuItem
        '
        Me.ImportFromAudioCDToolStripMenuItem.Name = "ImportFromAudioCDToolStripMenuItem"
        resources.ApplyResources(Me.ImportFromAudioCDToolStripMenuItem, "ImportFromAudioCDToolStripMenuItem")
        '
        'RecentDocumentsToolStripMenuItem
        '
        Me.RecentDocumentsToolStripMenuItem.Name = "RecentDocumentsToolStripMenuItem"
        resources.ApplyResources(Me.RecentDocumentsToolStripMenuItem, "RecentDocumentsToolStripMenuItem")
        '
        'RevertToLastSavedToolStripMenuItem
        '
        resources.ApplyResources(Me.RevertToLastSavedToolStripMenuItem, "RevertToLastSavedToolStripMenuItem")
        Me.RevertToLastSavedToolStripMenuItem.Name = "RevertToLastSavedToolStripMenuItem"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        resources.ApplyResources(Me.toolStripSeparator, "toolStripSeparator")
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = My.Resources.Resources.save_16
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        '
        'ExportToToolStripMenuItem
        '
        Me.ExportToToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToMIDIToolStripMenuItem, Me.ExportToAudioToolStripMenuItem})
        Me.ExportToToolStripMenuItem.Name = "ExportToToolStripMenuItem"
        resources.ApplyResources(Me.ExportToToolStripMenuItem, "ExportToToolStripMenuItem")
        '
        'ExportToMIDIToolStripMenuItem
        '
        Me.ExportToMIDIToolStripMenuItem.Name = "ExportToMIDIToolStripMenuItem"
        resources.ApplyResources(Me.ExportToMIDIToolStripMenuItem, "ExportToMIDIToolStripMenuItem")
        '
        'ExportToAudioToolStripMenuItem
        '
        Me.ExportToAudioToolStripMenuItem.Name = "ExportToAudioToolStripMenuItem"
        resources.ApplyResources(Me.ExportToAudioToolStripMenuItem, "ExportToAudioToolStripMenuItem")
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        resources.ApplyResources(Me.toolStripSeparator1, "toolStripSeparator1")
        '
        'ProjectPropertiesToolStripMenuItem
        '
        Me.ProjectPropertiesToolStripMenuItem.Name = "ProjectPropertiesToolStripMenuItem"
        resources.ApplyResources(Me.ProjectPropertiesToolStripMenuItem, "ProjectPropertiesToolStripMenuItem")
        '
        'ProjectInstrumentsToolStripMenuItem
        '
        Me.ProjectInstrumentsToolStripMenuItem.Name = "ProjectInstrumentsToolStripMenuItem"
        resources.ApplyResources(Me.ProjectInstrumentsToolStripMenuItem, "ProjectInstrumentsToolStripMenuItem")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.print_16
        resources.ApplyResources(Me.PrintToolStripMenuItem, "PrintToolStripMenuItem")
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        '
        'PrintPreviewToolStripMenuItem
        '
        resources.ApplyResources(Me.PrintPreviewToolStripMenuItem, "PrintPreviewToolStripMenuItem")
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.toolStripSeparator3, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.toolStripSeparator4, Me.SelectAllToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        resources.ApplyResources(Me.EditToolStripMenuItem, "EditToolStripMenuItem")
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Image = My.Resources.Resources.undo_16
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        resources.ApplyResources(Me.UndoToolStripMenuItem, "UndoToolStripMenuItem")
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Image = My.Resources.Resources.redo_16
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        resources.ApplyResources(Me.RedoToolStripMenuItem, "RedoToolStripMenuItem")
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'CutToolStripMenuItem
        '
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.cut_16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        '
        'CopyToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.copy_16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.paste_16
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        resources.ApplyResources(Me.toolStripSeparator4, "toolStripSeparator4")
        '
        'SelectAllToolStripMenuItem
        '
        resources.ApplyResources(Me.SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        '
        'TrackToolStripMenuItem
        '
        Me.TrackToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTrackToolStripMenuItem, Me.DeleteTrackToolStripMenuItem, Me.ToolStripSeparator6, Me.MoveTracksUpToolStripMenuItem, Me.MoveTracksDownToolStripMenuItem, Me.ToolStripSeparator19, Me.ShowMasterTrackToolStripMenuItem})
        Me.TrackToolStripMenuItem.Name = "TrackToolStripMenuItem"
        resources.ApplyResources(Me.TrackToolStripMenuItem, "TrackToolStripMenuItem")
        '
        'NewTrackToolStripMenuItem
        '
        Me.NewTrackToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstrumentTrackToolStripMenuItem, Me.DrumTrackToolStripMenuItem, Me.AudioTrackToolStripMenuItem, Me.VideoTrackToolStripMenuItem, Me.TextTrackToolStripMenuItem})
        Me.NewTrackToolStripMenuItem.Image = My.Resources.Resources.add_16
        Me.NewTrackToolStripMenuItem.Name = "NewTrackToolStripMenuItem"
        resources.ApplyResources(Me.NewTrackToolStripMenuItem, "NewTrackToolStripMenuItem")
        '
        'InstrumentTrackToolStripMenuItem
        '
        Me.InstrumentTrackToolStripMenuItem.Image = My.Resources.Resources.MIDIPart16
        Me.InstrumentTrackToolStripMenuItem.Name = "InstrumentTrackToolStripMenuItem"
        resources.ApplyResources(Me.InstrumentTrackToolStripMenuItem, "InstrumentTrackToolStripMenuItem")
        '
        'DrumTrackToolStripMenuItem
        '
        Me.DrumTrackToolStripMenuItem.Image = My.Resources.Resources.DrumPart16
        Me.DrumTrackToolStripMenuItem.Name = "DrumTrackToolStripMenuItem"
        resources.ApplyResources(Me.DrumTrackToolStripMenuItem, "DrumTrackToolStripMenuItem")
        '
        'AudioTrackToolStripMenuItem
        '
        Me.AudioTrackToolStripMenuItem.Image = My.Resources.Resources.AudioPart16
        Me.AudioTrackToolStripMenuItem.Name = "AudioTrackToolStripMenuItem"
        resources.ApplyResources(Me.AudioTrackToolStripMenuItem, "AudioTrackToolStripMenuItem")
        '
        'VideoTrackToolStripMenuItem
        '
        Me.VideoTrackToolStripMenuItem.Name = "VideoTrackToolStripMenuItem"
        resources.ApplyResources(Me.VideoTrackToolStripMenuItem, "VideoTrackToolStripMenuItem")
        '
        'TextTrackToolStripMenuItem
        '
        Me.TextTrackToolStripMenuItem.Name = "TextTrackToolStripMenuItem"
        resources.ApplyResources(Me.TextTrackToolStripMenuItem, "TextTrackToolStripMenuItem")
        '
        'DeleteTrackToolStripMenuItem
        '
        Me.DeleteTrackToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.DeleteTrackToolStripMenuItem.Name = "DeleteTrackToolStripMenuItem"
        resources.ApplyResources(Me.DeleteTrackToolStripMenuItem, "DeleteTrackToolStripMenuItem")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'MoveTracksUpToolStripMenuItem
        '
        Me.MoveTracksUpToolStripMenuItem.Image = My.Resources.Resources.arrow_up_16
        Me.MoveTracksUpToolStripMenuItem.Name = "MoveTracksUpToolStripMenuItem"
        resources.ApplyResources(Me.MoveTracksUpToolStripMenuItem, "MoveTracksUpToolStripMenuItem")
        '
        'MoveTracksDownToolStripMenuItem
        '
        Me.MoveTracksDownToolStripMenuItem.Image = My.Resources.Resources.arrow_down_16
        Me.MoveTracksDownToolStripMenuItem.Name = "MoveTracksDownToolStripMenuItem"
        resources.ApplyResources(Me.MoveTracksDownToolStripMenuItem, "MoveTracksDownToolStripMenuItem")
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
        '
        'ShowMasterTrackToolStripMenuItem
        '
        Me.ShowMasterTrackToolStripMenuItem.Name = "ShowMasterTrackToolStripMenuItem"
        resources.ApplyResources(Me.ShowMasterTrackToolStripMenuItem, "ShowMasterTrackToolStripMenuItem")
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MergePartsToolStripMenuItem, Me.SplitPartsToolStripMenuItem, Me.ToolStripSeparator14, Me.PlayPartsToolStripMenuItem, Me.ToolStripSeparator10, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        resources.ApplyResources(Me.ToolsToolStripMenuItem, "ToolsToolStripMenuItem")
        '
        'MergePartsToolStripMenuItem
        '
        Me.MergePartsToolStripMenuItem.CheckOnClick = True
        Me.MergePartsToolStripMenuItem.Image = My.Resources.Resources.MergeParts
        Me.MergePartsToolStripMenuItem.Name = "MergePartsToolStripMenuItem"
        resources.ApplyResources(Me.MergePartsToolStripMenuItem, "MergePartsToolStripMenuItem")
        '
        'SplitPartsToolStripMenuItem
        '
        Me.SplitPartsToolStripMenuItem.CheckOnClick = True
        Me.SplitPartsToolStripMenuItem.Image = My.Resources.Resources.SplitPart
        Me.SplitPartsToolStripMenuItem.Name = "SplitPartsToolStripMenuItem"
        resources.ApplyResources(Me.SplitPartsToolStripMenuItem, "SplitPartsToolStripMenuItem")
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        resources.ApplyResources(Me.ToolStripSeparator14, "ToolStripSeparator14")
        '
        'PlayPartsToolStripMenuItem
        '
        resources.ApplyResources(Me.PlayPartsToolStripMenuItem, "PlayPartsToolStripMenuItem")
        Me.PlayPartsToolStripMenuItem.Image = My.Resources.Resources.PlayPart
        Me.PlayPartsToolStripMenuItem.Name = "PlayPartsToolStripMenuItem"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Image = My.Resources.Resources.applications_16
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LibraryToolStripMenuItem, Me.EditorToolStripMenuItem, Me.ToolStripSeparator17, Me.AudioEditorToolStripMenuItem, Me.ToolStripSeparator15, Me.PianoToolStripMenuItem, Me.DrumSetToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        resources.ApplyResources(Me.ViewToolStripMenuItem, "ViewToolStripMenuItem")
        '
        'LibraryToolStripMenuItem
        '
        Me.LibraryToolStripMenuItem.Name = "LibraryToolStripMenuItem"
        resources.ApplyResources(Me.LibraryToolStripMenuItem, "LibraryToolStripMenuItem")
        '
        'EditorToolStripMenuItem
        '
        Me.EditorToolStripMenuItem.Checked = True
        Me.EditorToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EditorToolStripMenuItem.Name = "EditorToolStripMenuItem"
        resources.ApplyResources(Me.EditorToolStripMenuItem, "EditorToolStripMenuItem")
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        resources.ApplyResources(Me.ToolStripSeparator17, "ToolStripSeparator17")
        '
        'AudioEditorToolStripMenuItem
        '
        Me.AudioEditorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeftScaleToolStripMenuItem, Me.RightScaleToolStripMenuItem, Me.ToolStripSeparator16, Me.SpectrogramToolStripMenuItem, Me.SpectrogramColorsToolStripMenuItem})
        Me.AudioEditorToolStripMenuItem.Name = "AudioEditorToolStripMenuItem"
        resources.ApplyResources(Me.AudioEditorToolStripMenuItem, "AudioEditorToolStripMenuItem")
        '
        'LeftScaleToolStripMenuItem
        '
        Me.LeftScaleToolStripMenuItem.CheckOnClick = True
        Me.LeftScaleToolStripMenuItem.Name = "LeftScaleToolStripMenuItem"
        resources.ApplyResources(Me.LeftScaleToolStripMenuItem, "LeftScaleToolStripMenuItem")
        '
        'RightScaleToolStripMenuItem
        '
        Me.RightScaleToolStripMenuItem.Checked = True
        Me.RightScaleToolStripMenuItem.CheckOnClick = True
        Me.RightScaleToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RightScaleToolStripMenuItem.Name = "RightScaleToolStripMenuItem"
        resources.ApplyResources(Me.RightScaleToolStripMenuItem, "RightScaleToolStripMenuItem")
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        resources.ApplyResources(Me.ToolStripSeparator16, "ToolStripSeparator16")
        '
        'SpectrogramToolStripMenuItem
        '
        Me.SpectrogramToolStripMenuItem.Checked = True
        Me.SpectrogramToolStripMenuItem.CheckOnClick = True
        Me.SpectrogramToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SpectrogramToolStripMenuItem.Name = "SpectrogramToolStripMenuItem"
        resources.ApplyResources(Me.SpectrogramToolStripMenuItem, "SpectrogramToolStripMenuItem")
        '
        'SpectrogramColorsToolStripMenuItem
        '
        Me.SpectrogramColorsToolStripMenuItem.Name = "SpectrogramColorsToolStripMenuItem"
        resources.ApplyResources(Me.SpectrogramColorsToolStripMenuItem, "SpectrogramColorsToolStripMenuItem")
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        resources.ApplyResources(Me.ToolStripSeparator15, "ToolStripSeparator15")
        '
        'PianoToolStripMenuItem
        '
        Me.PianoToolStripMenuItem.CheckOnClick = True
        Me.PianoToolStripMenuItem.Name = "PianoToolStripMenuItem"
        resources.ApplyResources(Me.PianoToolStripMenuItem, "PianoToolStripMenuItem")
        '
        'DrumSetToolStripMenuItem
        '
        Me.DrumSetToolStripMenuItem.CheckOnClick = True
        Me.DrumSetToolStripMenuItem.Name = "DrumSetToolStripMenuItem"
        resources.ApplyResources(Me.DrumSetToolStripMenuItem, "DrumSetToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.SearchToolStripMenuItem, Me.SampleProjectsToolStripMenuItem, Me.toolStripSeparator5, Me.BuyNowToolStripMenuItem, Me.ToolStripSeparator12, Me.CheckForUpdatesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Image = My.Resources.Resources.Help
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        resources.ApplyResources(Me.ContentsToolStripMenuItem, "ContentsToolStripMenuItem")
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        resources.ApplyResources(Me.SearchToolStripMenuItem, "SearchToolStripMenuItem")
        '
        'SampleProjectsToolStripMenuItem
        '
        Me.SampleProjectsToolStripMenuItem.Name = "SampleProjectsToolStripMenuItem"
        resources.ApplyResources(Me.SampleProjectsToolStripMenuItem, "SampleProjectsToolStripMenuItem")
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        resources.ApplyResources(Me.toolStripSeparator5, "toolStripSeparator5")
        '
        'BuyNowToolStripMenuItem
        '
        Me.BuyNowToolStripMenuItem.Name = "BuyNowToolStripMenuItem"
        resources.ApplyResources(Me.BuyNowToolStripMenuItem, "BuyNowToolStripMenuItem")
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        resources.ApplyResources(Me.CheckForUpdatesToolStripMenuItem, "CheckForUpdatesToolStripMenuItem")
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        '
        'prgSyncAudio
        '
        Me.prgSyncAudio.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.prgSyncAudio.Name = "prgSyncAudio"
        resources.ApplyResources(Me.prgSyncAudio, "prgSyncAudio")
        '
        'lblSyncAudio
        '
        Me.lblSyncAudio.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblSyncAudio.Name = "lblSyncAudio"
        resources.ApplyResources(Me.lblSyncAudio, "lblSyncAudio")
        '
        'BuyNowToolStripSeparator
        '
        Me.BuyNowToolStripSeparator.Name = "BuyNowToolStripSeparator"
        resources.ApplyResources(Me.BuyNowToolStripSeparator, "BuyNowToolStripSeparator")
        '
        'BuyNowToolStripButton
        '
        Me.BuyNowToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.BuyNowToolStripButton.Image = My.Resources.Resources.arrow_forward_16
        resources.ApplyResources(Me.BuyNowToolStripButton, "BuyNowToolStripButton")
        Me.BuyNowToolStripButton.Name = "BuyNowToolStripButton"
        '
        'UpdateToolStripButton
        '
        Me.UpdateToolStripButton.Image = My.Resources.Resources.arrow_forward_16
        resources.ApplyResources(Me.UpdateToolStripButton, "UpdateToolStripButton")
        Me.UpdateToolStripButton.Name = "UpdateToolStripButton"
        '
        'ofdOpen
        '
        Me.ofdOpen.DefaultExt = "zmm"
        resources.ApplyResources(Me.ofdOpen, "ofdOpen")
        Me.ofdOpen.RestoreDirectory = True
        '
        'sfdSave
        '
        Me.sfdSave.DefaultExt = "zmm"
        resources.ApplyResources(Me.sfdSave, "sfdSave")
        Me.sfdSave.RestoreDirectory = True
        '
        'MainToolTipProvider
        '
        Me.MainToolTipProvider.IsBalloon = True
        '
        'sfdMIDIExport
        '
        resources.ApplyResources(Me.sfdMIDIExport, "sfdMIDIExport")
        Me.sfdMIDIExport.RestoreDirectory = True
        '
        'HelpProvider1
        '
        resources.ApplyResources(Me.HelpProvider1, "HelpProvider1")
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.HelpProvider1.SetShowHelp(Me.Button1, CType(resources.GetObject("Button1.ShowHelp"), Boolean))
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.HelpProvider1.SetShowHelp(Me.Button2, CType(resources.GetObject("Button2.ShowHelp"), Boolean))
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.HelpProvider1.SetShowHelp(Me.Button3, CType(resources.GetObject("Button3.ShowHelp"), Boolean))
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.HelpProvider1.SetShowHelp(Me.Button4, CType(resources.GetObject("Button4.ShowHelp"), Boolean))
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ViewPanel
        '
        resources.ApplyResources(Me.ViewPanel, "ViewPanel")
        Me.ViewPanel.Name = "ViewPanel"
        Me.HelpProvider1.SetShowHelp(Me.ViewPanel, CType(resources.GetObject("ViewPanel.ShowHelp"), Boolean))
        '
        'sfdAudioExport
        '
        resources.ApplyResources(Me.sfdAudioExport, "sfdAudioExport")
        Me.sfdAudioExport.RestoreDirectory = True
        '
        'ofdMIDIImport
        '
        resources.ApplyResources(Me.ofdMIDIImport, "ofdMIDIImport")
        Me.ofdMIDIImport.RestoreDirectory = True
        '
        'ofdAudioImport
        '
        resources.ApplyResources(Me.ofdAudioImport, "ofdAudioImport")
        Me.ofdAudioImport.RestoreDirectory = True
        '
        'ProjectMenu
        '
        Me.ProjectMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTrackToolStripMenuItem2, Me.PasteTrackToolStripMenuItem, Me.ToolStripSeparator20, Me.ProjPropsToolStripMenuItem})
        Me.ProjectMenu.Name = "ProjectMenu"
        resources.ApplyResources(Me.ProjectMenu, "ProjectMenu")
        '
        'NewTrackToolStripMenuItem2
        '
        Me.NewTrackToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstTrackToolStripMenuItem, Me.DrumTrackToolStripMenuItem2, Me.AudioTrackToolStripMenuItem2, Me.VideoTrackToolStripMenuItem2, Me.TextTrackToolStripMenuItem2})
        Me.NewTrackToolStripMenuItem2.Image = My.Resources.Resources.add_16
        Me.NewTrackToolStripMenuItem2.Name = "NewTrackToolStripMenuItem2"
        resources.ApplyResources(Me.NewTrackToolStripMenuItem2, "NewTrackToolStripMenuItem2")
        '
        'InstTrackToolStripMenuItem
        '
        Me.InstTrackToolStripMenuItem.Image = My.Resources.Resources.MIDIPart16
        Me.InstTrackToolStripMenuItem.Name = "InstTrackToolStripMenuItem"
        resources.ApplyResources(Me.InstTrackToolStripMenuItem, "InstTrackToolStripMenuItem")
        '
        'DrumTrackToolStripMenuItem2
        '
        Me.DrumTrackToolStripMenuItem2.Image = My.Resources.Resources.DrumPart16
        Me.DrumTrackToolStripMenuItem2.Name = "DrumTrackToolStripMenuItem2"
        resources.ApplyResources(Me.DrumTrackToolStripMenuItem2, "DrumTrackToolStripMenuItem2")
        '
        'AudioTrackToolStripMenuItem2
        '
        Me.AudioTrackToolStripMenuItem2.Image = My.Resources.Resources.AudioPart16
        Me.AudioTrackToolStripMenuItem2.Name = "AudioTrackToolStripMenuItem2"
        resources.ApplyResources(Me.AudioTrackToolStripMenuItem2, "AudioTrackToolStripMenuItem2")
        '
        'VideoTrackToolStripMenuItem2
        '
        Me.VideoTrackToolStripMenuItem2.Name = "VideoTrackToolStripMenuItem2"
        resources.ApplyResources(Me.VideoTrackToolStripMenuItem2, "VideoTrackToolStripMenuItem2")
        '
        'TextTrackToolStripMenuItem2
        '
        Me.TextTrackToolStripMenuItem2.Name = "TextTrackToolStripMenuItem2"
        resources.ApplyResources(Me.TextTrackToolStripMenuItem2, "TextTrackToolStripMenuItem2")
        '
        'PasteTrackToolStripMenuItem
        '
        Me.PasteTrackToolStripMenuItem.Image = My.Resources.Resources.paste_16
        Me.PasteTrackToolStripMenuItem.Name = "PasteTrackToolStripMenuItem"
        resources.ApplyResources(Me.PasteTrackToolStripMenuItem, "PasteTrackToolStripMenuItem")
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        resources.ApplyResources(Me.ToolStripSeparator20, "ToolStripSeparator20")
        '
        'ProjPropsToolStripMenuItem
        '
        Me.ProjPropsToolStripMenuItem.Name = "ProjPropsToolStripMenuItem"
        resources.ApplyResources(Me.ProjPropsToolStripMenuItem, "ProjPropsToolStripMenuItem")
        '
        'TimeSelectToolStripButton
        '
        Me.TimeSelectToolStripButton.Checked = True
        Me.TimeSelectToolStripButton.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TimeSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TimeSelectToolStripButton.Image = My.Resources.Resources.TimeSelect
        resources.ApplyResources(Me.TimeSelectToolStripButton, "TimeSelectToolStripButton")
        Me.TimeSelectToolStripButton.Name = "TimeSelectToolStripButton"
        '
        'FreqSelectToolStripButton
        '
        Me.FreqSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FreqSelectToolStripButton.Image = My.Resources.Resources.FreqSelect
        resources.ApplyResources(Me.FreqSelectToolStripButton, "FreqSelectToolStripButton")
        Me.FreqSelectToolStripButton.Name = "FreqSelectToolStripButton"
        '
        'RectSelectToolStripButton
        '
        Me.RectSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RectSelectToolStripButton.Image = My.Resources.Resources.RectSelect
        resources.ApplyResources(Me.RectSelectToolStripButton, "RectSelectToolStripButton")
        Me.RectSelectToolStripButton.Name = "RectSelectToolStripButton"
        '
        'LassoSelectToolStripButton
        '
        Me.LassoSelectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LassoSelectToolStripButton.Image = My.Resources.Resources.LassoSelect
        resources.ApplyResources(Me.LassoSelectToolStripButton, "LassoSelectToolStripButton")
        Me.LassoSelectToolStripButton.Name = "LassoSelectToolStripButton"
        '
        'MainForm
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainToolStripContainer)
        Me.DoubleBuffered = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "MainForm"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.MainToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.MainToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.MainToolStripContainer.ResumeLayout(False)
        Me.MainToolStripContainer.PerformLayout()
        Me.TopSplitContainer.Panel1.ResumeLayout(False)
        Me.TopSplitContainer.Panel2.ResumeLayout(False)
        Me.TopSplitContainer.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.RollEditorContainer1.RollEditorPanel.ResumeLayout(False)
        Me.tlsTrack.ResumeLayout(False)
        Me.tlsTrack.PerformLayout()
        Me.tlsAudio.ResumeLayout(False)
        Me.tlsAudio.PerformLayout()
        Me.tlsPart.ResumeLayout(False)
        Me.tlsPart.PerformLayout()
        Me.tlsMain.ResumeLayout(False)
        Me.tlsMain.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ProjectMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
