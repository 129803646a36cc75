<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AudioEditorContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SideSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.ToolsPanel = New System.Windows.Forms.Panel()
        Me.pnlApplyFade = New System.Windows.Forms.Panel()
        Me.FadeToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.radFadeOut = New System.Windows.Forms.RadioButton()
        Me.radFadeIn = New System.Windows.Forms.RadioButton()
        Me.pnlInsAud = New System.Windows.Forms.Panel()
        Me.numInsAud = New System.Windows.Forms.NumericUpDown()
        Me.effectPanel = New System.Windows.Forms.Panel()
        Me.lstEffects = New System.Windows.Forms.ListBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlTasks = New System.Windows.Forms.Panel()
        Me.PropsPanel = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.audEdit = New ZMaestroApp.AudioEditor()
        Me.sclLeft = New ZMaestroApp.DecibelScale()
        Me.sclRight = New ZMaestroApp.DecibelScale()
        Me.timPart = New ZMaestroApp.TimeSlider()
        Me.Label5 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.Label6 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.btnFadeApply = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.lnkFadeBack = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.Label4 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.Label3 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.Label2 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.btnInsAud = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.lnkInsAudBack = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.effectProps = New ZMaestroApp.AudioEffectPropSheet()
        Me.lnkEffectsBack = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.btnEffectApply = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.lnkChanFlip = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.lnkFade = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.lnkEffect = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.lnkExportFile = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.lnkInsertBegin = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.lnkInsertEnd = New GalneRia.GraphiteStyle.GraphiteLinkLabel()
        Me.TasksHeadingControl = New ZMaestroApp.HeadingControl()
        Me.Label1 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblChannels = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.Label8 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblSampleRate = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.Label7 = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblBits = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.PropsHeadingControl = New ZMaestroApp.HeadingControl()
        Me.zoomBar = New ZMaestroApp.ZoomTrackBar()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.SideSplitContainer.Panel1.SuspendLayout()
        Me.SideSplitContainer.Panel2.SuspendLayout()
        Me.SideSplitContainer.SuspendLayout()
        Me.ToolsPanel.SuspendLayout()
        Me.pnlApplyFade.SuspendLayout()
        Me.FadeToolStrip.SuspendLayout()
        Me.pnlInsAud.SuspendLayout()
        CType(Me.numInsAud, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.effectPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlTasks.SuspendLayout()
        Me.PropsPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.MainSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.MainSplitContainer.Name = "MainSplitContainer"
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.AutoScroll = True
        Me.MainSplitContainer.Panel1.Controls.Add(Me.audEdit)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.sclLeft)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.sclRight)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.timPart)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.Controls.Add(Me.SideSplitContainer)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.zoomBar)
        Me.MainSplitContainer.Size = New System.Drawing.Size(747, 410)
        Me.MainSplitContainer.SplitterDistance = 516
        Me.MainSplitContainer.SplitterWidth = 3
        Me.MainSplitContainer.TabIndex = 1
        '
        'SideSplitContainer
        '
        Me.SideSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SideSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SideSplitContainer.IsSplitterFixed = True
        Me.SideSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SideSplitContainer.Name = "SideSplitContainer"
        Me.SideSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SideSplitContainer.Panel1
        '
        Me.SideSplitContainer.Panel1.Controls.Add(Me.ToolsPanel)
        Me.SideSplitContainer.Panel1.Controls.Add(Me.TasksHeadingControl)
        '
        'SideSplitContainer.Panel2
        '
        Me.SideSplitContainer.Panel2.Controls.Add(Me.PropsPanel)
        Me.SideSplitContainer.Panel2.Controls.Add(Me.PropsHeadingControl)
        Me.SideSplitContainer.Size = New System.Drawing.Size(228, 390)
        Me.SideSplitContainer.SplitterDistance = 290
        Me.SideSplitContainer.TabIndex = 5
        '
        'ToolsPanel
        '
        Me.ToolsPanel.Controls.Add(Me.pnlApplyFade)
        Me.ToolsPanel.Controls.Add(Me.pnlInsAud)
        Me.ToolsPanel.Controls.Add(Me.effectPanel)
        Me.ToolsPanel.Controls.Add(Me.pnlTasks)
        Me.ToolsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolsPanel.Location = New System.Drawing.Point(0, 25)
        Me.ToolsPanel.Name = "ToolsPanel"
        Me.ToolsPanel.Size = New System.Drawing.Size(228, 265)
        Me.ToolsPanel.TabIndex = 13
        '
        'pnlApplyFade
        '
        Me.pnlApplyFade.Controls.Add(Me.Label5)
        Me.pnlApplyFade.Controls.Add(Me.FadeToolStrip)
        Me.pnlApplyFade.Controls.Add(Me.radFadeOut)
        Me.pnlApplyFade.Controls.Add(Me.radFadeIn)
        Me.pnlApplyFade.Controls.Add(Me.Label6)
        Me.pnlApplyFade.Controls.Add(Me.btnFadeApply)
        Me.pnlApplyFade.Controls.Add(Me.lnkFadeBack)
        Me.pnlApplyFade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlApplyFade.Location = New System.Drawing.Point(0, 0)
        Me.pnlApplyFade.Name = "pnlApplyFade"
        Me.pnlApplyFade.Size = New System.Drawing.Size(228, 265)
        Me.pnlApplyFade.TabIndex = 7
        Me.pnlApplyFade.Visible = False
        '
        'FadeToolStrip
        '
        Me.FadeToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.FadeToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FadeToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4})
        Me.FadeToolStrip.Location = New System.Drawing.Point(41, 75)
        Me.FadeToolStrip.Name = "FadeToolStrip"
        Me.FadeToolStrip.Size = New System.Drawing.Size(95, 25)
        Me.FadeToolStrip.TabIndex = 11
        Me.FadeToolStrip.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.LinearFade
        Me.ToolStripButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Linear"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Checked = True
        Me.ToolStripButton2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.CosineFade
        Me.ToolStripButton2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Cosine"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.ExpFade
        Me.ToolStripButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Exponential"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.LogFade
        Me.ToolStripButton4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Logarithmic"
        '
        'radFadeOut
        '
        Me.radFadeOut.AutoSize = True
        Me.radFadeOut.Location = New System.Drawing.Point(7, 55)
        Me.radFadeOut.Name = "radFadeOut"
        Me.radFadeOut.Size = New System.Drawing.Size(69, 17)
        Me.radFadeOut.TabIndex = 10
        Me.radFadeOut.Text = "Fade Out"
        Me.radFadeOut.UseVisualStyleBackColor = True
        '
        'radFadeIn
        '
        Me.radFadeIn.AutoSize = True
        Me.radFadeIn.Checked = True
        Me.radFadeIn.Location = New System.Drawing.Point(7, 32)
        Me.radFadeIn.Name = "radFadeIn"
        Me.radFadeIn.Size = New System.Drawing.Size(61, 17)
        Me.radFadeIn.TabIndex = 9
        Me.radFadeIn.TabStop = True
        Me.radFadeIn.Text = "Fade In"
        Me.radFadeIn.UseVisualStyleBackColor = True
        '
        'pnlInsAud
        '
        Me.pnlInsAud.Controls.Add(Me.Label4)
        Me.pnlInsAud.Controls.Add(Me.Label3)
        Me.pnlInsAud.Controls.Add(Me.numInsAud)
        Me.pnlInsAud.Controls.Add(Me.Label2)
        Me.pnlInsAud.Controls.Add(Me.btnInsAud)
        Me.pnlInsAud.Controls.Add(Me.lnkInsAudBack)
        Me.pnlInsAud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInsAud.Location = New System.Drawing.Point(0, 0)
        Me.pnlInsAud.Name = "pnlInsAud"
        Me.pnlInsAud.Size = New System.Drawing.Size(228, 265)
        Me.pnlInsAud.TabIndex = 5
        Me.pnlInsAud.Visible = False
        '
        'numInsAud
        '
        Me.numInsAud.DecimalPlaces = 4
        Me.numInsAud.Location = New System.Drawing.Point(7, 71)
        Me.numInsAud.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numInsAud.Name = "numInsAud"
        Me.numInsAud.Size = New System.Drawing.Size(120, 20)
        Me.numInsAud.TabIndex = 7
        Me.numInsAud.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'effectPanel
        '
        Me.effectPanel.Controls.Add(Me.effectProps)
        Me.effectPanel.Controls.Add(Me.lstEffects)
        Me.effectPanel.Controls.Add(Me.Panel1)
        Me.effectPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.effectPanel.Location = New System.Drawing.Point(0, 0)
        Me.effectPanel.Name = "effectPanel"
        Me.effectPanel.Size = New System.Drawing.Size(228, 265)
        Me.effectPanel.TabIndex = 2
        Me.effectPanel.Visible = False
        '
        'lstEffects
        '
        Me.lstEffects.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstEffects.FormattingEnabled = True
        Me.lstEffects.HorizontalScrollbar = True
        Me.lstEffects.IntegralHeight = False
        Me.lstEffects.Location = New System.Drawing.Point(0, 0)
        Me.lstEffects.Name = "lstEffects"
        Me.lstEffects.Size = New System.Drawing.Size(79, 236)
        Me.lstEffects.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lnkEffectsBack)
        Me.Panel1.Controls.Add(Me.btnEffectApply)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 236)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(228, 29)
        Me.Panel1.TabIndex = 3
        '
        'pnlTasks
        '
        Me.pnlTasks.Controls.Add(Me.lnkChanFlip)
        Me.pnlTasks.Controls.Add(Me.lnkFade)
        Me.pnlTasks.Controls.Add(Me.lnkEffect)
        Me.pnlTasks.Controls.Add(Me.lnkExportFile)
        Me.pnlTasks.Controls.Add(Me.lnkInsertBegin)
        Me.pnlTasks.Controls.Add(Me.lnkInsertEnd)
        Me.pnlTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTasks.Location = New System.Drawing.Point(0, 0)
        Me.pnlTasks.Name = "pnlTasks"
        Me.pnlTasks.Size = New System.Drawing.Size(228, 265)
        Me.pnlTasks.TabIndex = 12
        '
        'PropsPanel
        '
        Me.PropsPanel.AutoScroll = True
        Me.PropsPanel.Controls.Add(Me.TableLayoutPanel1)
        Me.PropsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropsPanel.Location = New System.Drawing.Point(0, 25)
        Me.PropsPanel.Name = "PropsPanel"
        Me.PropsPanel.Size = New System.Drawing.Size(228, 71)
        Me.PropsPanel.TabIndex = 15
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblChannels, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSampleRate, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblBits, 1, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(218, 62)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'audEdit
        '
        Me.audEdit.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.audEdit.AutoScrollPosition = New System.Drawing.Point(0, 0)
        Me.audEdit.CurrentPosition = 0
        Me.audEdit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.audEdit.CustomHScroll = Nothing
        Me.audEdit.CustomVScroll = Nothing
        Me.audEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.audEdit.EnableSpectrum = True
        Me.audEdit.Location = New System.Drawing.Point(32, 25)
        Me.audEdit.LogarithmicZoomLevel = 1
        Me.audEdit.MeasureSize = 100
        Me.audEdit.Name = "audEdit"
        Me.audEdit.Part = Nothing
        Me.audEdit.ReadOnly = False
        Me.audEdit.Size = New System.Drawing.Size(452, 385)
        Me.audEdit.SpectrumBarHeight = 5
        Me.audEdit.SpectrumHeight = 285
        Me.audEdit.TabIndex = 0
        Me.audEdit.ToolBothChannels = True
        Me.audEdit.ToolType = ZMaestroApp.AudioEditor.ToolTypeEnum.TimeSelect
        Me.audEdit.WaveformHeight = 95
        Me.audEdit.WaveformSpectrumRatio = 0.25R
        '
        'sclLeft
        '
        Me.sclLeft.Channels = 2
        Me.sclLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.sclLeft.HertzHeight = 200
        Me.sclLeft.HertzLogZoom = 1
        Me.sclLeft.Location = New System.Drawing.Point(0, 25)
        Me.sclLeft.Name = "sclLeft"
        Me.sclLeft.Orientation = ZMaestroApp.DecibelScale.ScaleSide.Left
        Me.sclLeft.SampleRate = 44000
        Me.sclLeft.SeparatorHeight = 10
        Me.sclLeft.Size = New System.Drawing.Size(32, 385)
        Me.sclLeft.TabIndex = 2
        Me.sclLeft.Visible = False
        Me.sclLeft.WaveformHeight = 100
        '
        'sclRight
        '
        Me.sclRight.Channels = 2
        Me.sclRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.sclRight.HertzHeight = 200
        Me.sclRight.HertzLogZoom = 1
        Me.sclRight.Location = New System.Drawing.Point(484, 25)
        Me.sclRight.Name = "sclRight"
        Me.sclRight.Orientation = ZMaestroApp.DecibelScale.ScaleSide.Right
        Me.sclRight.SampleRate = 44000
        Me.sclRight.SeparatorHeight = 10
        Me.sclRight.Size = New System.Drawing.Size(32, 385)
        Me.sclRight.TabIndex = 1
        Me.sclRight.WaveformHeight = 100
        '
        'timPart
        '
        Me.timPart.CurrentPosition = 0
        Me.timPart.Dock = System.Windows.Forms.DockStyle.Top
        Me.timPart.Enabled = False
        Me.timPart.LeftBlank = 0
        Me.timPart.Location = New System.Drawing.Point(0, 0)
        Me.timPart.Name = "timPart"
        Me.timPart.PartColor = System.Drawing.Color.Empty
        Me.timPart.PartLength = 0R
        Me.timPart.PartName = Nothing
        Me.timPart.Project = Nothing
        Me.timPart.RightBlank = 0
        Me.timPart.ScrolledOffset = 0
        Me.timPart.ShowPart = True
        Me.timPart.Size = New System.Drawing.Size(516, 25)
        Me.timPart.StartValue = 0
        Me.timPart.Suffix = "s"
        Me.timPart.TabIndex = 3
        Me.timPart.UnitSize = 100R
        Me.timPart.UseGlobalMeasureSize = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Type:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 20)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Apply Fade"
        '
        'btnFadeApply
        '
        Me.btnFadeApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFadeApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFadeApply.Location = New System.Drawing.Point(3, 239)
        Me.btnFadeApply.Name = "btnFadeApply"
        Me.btnFadeApply.Size = New System.Drawing.Size(79, 23)
        Me.btnFadeApply.TabIndex = 5
        Me.btnFadeApply.Text = "&Apply"
        Me.btnFadeApply.UseVisualStyleBackColor = True
        '
        'lnkFadeBack
        '
        Me.lnkFadeBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkFadeBack.AutoSize = True
        Me.lnkFadeBack.Location = New System.Drawing.Point(184, 244)
        Me.lnkFadeBack.Name = "lnkFadeBack"
        Me.lnkFadeBack.Size = New System.Drawing.Size(41, 13)
        Me.lnkFadeBack.TabIndex = 4
        Me.lnkFadeBack.TabStop = True
        Me.lnkFadeBack.Text = "< Back"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(133, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "seconds"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Insert Audio"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(2, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(223, 23)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "How many seconds of audio would you like to insert?"
        '
        'btnInsAud
        '
        Me.btnInsAud.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInsAud.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsAud.Location = New System.Drawing.Point(3, 239)
        Me.btnInsAud.Name = "btnInsAud"
        Me.btnInsAud.Size = New System.Drawing.Size(79, 23)
        Me.btnInsAud.TabIndex = 5
        Me.btnInsAud.Text = "&Insert"
        Me.btnInsAud.UseVisualStyleBackColor = True
        '
        'lnkInsAudBack
        '
        Me.lnkInsAudBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkInsAudBack.AutoSize = True
        Me.lnkInsAudBack.Location = New System.Drawing.Point(184, 244)
        Me.lnkInsAudBack.Name = "lnkInsAudBack"
        Me.lnkInsAudBack.Size = New System.Drawing.Size(41, 13)
        Me.lnkInsAudBack.TabIndex = 4
        Me.lnkInsAudBack.TabStop = True
        Me.lnkInsAudBack.Text = "< Back"
        '
        'effectProps
        '
        Me.effectProps.AutoScroll = True
        Me.effectProps.Description = Nothing
        Me.effectProps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.effectProps.Effect = Nothing
        Me.effectProps.Location = New System.Drawing.Point(79, 0)
        Me.effectProps.Name = "effectProps"
        Me.effectProps.Size = New System.Drawing.Size(149, 236)
        Me.effectProps.TabIndex = 4
        '
        'lnkEffectsBack
        '
        Me.lnkEffectsBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkEffectsBack.AutoSize = True
        Me.lnkEffectsBack.Location = New System.Drawing.Point(184, 8)
        Me.lnkEffectsBack.Name = "lnkEffectsBack"
        Me.lnkEffectsBack.Size = New System.Drawing.Size(41, 13)
        Me.lnkEffectsBack.TabIndex = 3
        Me.lnkEffectsBack.TabStop = True
        Me.lnkEffectsBack.Text = "< Back"
        '
        'btnEffectApply
        '
        Me.btnEffectApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEffectApply.Enabled = False
        Me.btnEffectApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEffectApply.Location = New System.Drawing.Point(2, 3)
        Me.btnEffectApply.Name = "btnEffectApply"
        Me.btnEffectApply.Size = New System.Drawing.Size(79, 23)
        Me.btnEffectApply.TabIndex = 2
        Me.btnEffectApply.Text = "&Apply"
        Me.btnEffectApply.UseVisualStyleBackColor = True
        '
        'lnkChanFlip
        '
        Me.lnkChanFlip.AutoSize = True
        Me.lnkChanFlip.Enabled = False
        Me.lnkChanFlip.Location = New System.Drawing.Point(4, 48)
        Me.lnkChanFlip.Name = "lnkChanFlip"
        Me.lnkChanFlip.Size = New System.Drawing.Size(70, 13)
        Me.lnkChanFlip.TabIndex = 8
        Me.lnkChanFlip.TabStop = True
        Me.lnkChanFlip.Text = "Flip Channels"
        '
        'lnkFade
        '
        Me.lnkFade.AutoSize = True
        Me.lnkFade.Location = New System.Drawing.Point(4, 22)
        Me.lnkFade.Name = "lnkFade"
        Me.lnkFade.Size = New System.Drawing.Size(60, 13)
        Me.lnkFade.TabIndex = 7
        Me.lnkFade.TabStop = True
        Me.lnkFade.Text = "Apply Fade"
        '
        'lnkEffect
        '
        Me.lnkEffect.AutoSize = True
        Me.lnkEffect.Location = New System.Drawing.Point(4, 9)
        Me.lnkEffect.Name = "lnkEffect"
        Me.lnkEffect.Size = New System.Drawing.Size(79, 13)
        Me.lnkEffect.TabIndex = 1
        Me.lnkEffect.TabStop = True
        Me.lnkEffect.Text = "Apply an Effect"
        '
        'lnkExportFile
        '
        Me.lnkExportFile.AutoSize = True
        Me.lnkExportFile.Location = New System.Drawing.Point(4, 35)
        Me.lnkExportFile.Name = "lnkExportFile"
        Me.lnkExportFile.Size = New System.Drawing.Size(115, 13)
        Me.lnkExportFile.TabIndex = 4
        Me.lnkExportFile.TabStop = True
        Me.lnkExportFile.Text = "Export Selection to File"
        '
        'lnkInsertBegin
        '
        Me.lnkInsertBegin.AutoSize = True
        Me.lnkInsertBegin.Location = New System.Drawing.Point(4, 68)
        Me.lnkInsertBegin.Name = "lnkInsertBegin"
        Me.lnkInsertBegin.Size = New System.Drawing.Size(143, 13)
        Me.lnkInsertBegin.TabIndex = 5
        Me.lnkInsertBegin.TabStop = True
        Me.lnkInsertBegin.Text = "Insert Audio at the Beginning"
        '
        'lnkInsertEnd
        '
        Me.lnkInsertEnd.AutoSize = True
        Me.lnkInsertEnd.Location = New System.Drawing.Point(4, 81)
        Me.lnkInsertEnd.Name = "lnkInsertEnd"
        Me.lnkInsertEnd.Size = New System.Drawing.Size(115, 13)
        Me.lnkInsertEnd.TabIndex = 6
        Me.lnkInsertEnd.TabStop = True
        Me.lnkInsertEnd.Text = "Insert Audio at the End"
        '
        'TasksHeadingControl
        '
        Me.TasksHeadingControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TasksHeadingControl.Location = New System.Drawing.Point(0, 0)
        Me.TasksHeadingControl.Name = "TasksHeadingControl"
        Me.TasksHeadingControl.Size = New System.Drawing.Size(228, 25)
        Me.TasksHeadingControl.TabIndex = 13
        Me.TasksHeadingControl.Text = "Tasks"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sample Rate:"
        '
        'lblChannels
        '
        Me.lblChannels.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblChannels.AutoSize = True
        Me.lblChannels.Location = New System.Drawing.Point(112, 25)
        Me.lblChannels.Name = "lblChannels"
        Me.lblChannels.Size = New System.Drawing.Size(53, 13)
        Me.lblChannels.TabIndex = 4
        Me.lblChannels.Text = "2 (Stereo)"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(52, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Channels:"
        '
        'lblSampleRate
        '
        Me.lblSampleRate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSampleRate.AutoSize = True
        Me.lblSampleRate.Location = New System.Drawing.Point(112, 4)
        Me.lblSampleRate.Name = "lblSampleRate"
        Me.lblSampleRate.Size = New System.Drawing.Size(13, 13)
        Me.lblSampleRate.TabIndex = 1
        Me.lblSampleRate.Text = "0"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(23, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Bits per Sample:"
        '
        'lblBits
        '
        Me.lblBits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblBits.AutoSize = True
        Me.lblBits.Location = New System.Drawing.Point(112, 45)
        Me.lblBits.Name = "lblBits"
        Me.lblBits.Size = New System.Drawing.Size(33, 13)
        Me.lblBits.TabIndex = 6
        Me.lblBits.Text = "16-bit"
        '
        'PropsHeadingControl
        '
        Me.PropsHeadingControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.PropsHeadingControl.Location = New System.Drawing.Point(0, 0)
        Me.PropsHeadingControl.Name = "PropsHeadingControl"
        Me.PropsHeadingControl.Size = New System.Drawing.Size(228, 25)
        Me.PropsHeadingControl.TabIndex = 14
        Me.PropsHeadingControl.Text = "Properties"
        '
        'zoomBar
        '
        Me.zoomBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.zoomBar.DrawLines = False
        Me.zoomBar.Location = New System.Drawing.Point(0, 390)
        Me.zoomBar.Maximum = 800
        Me.zoomBar.Minimum = 4
        Me.zoomBar.Name = "zoomBar"
        Me.zoomBar.Size = New System.Drawing.Size(228, 20)
        Me.zoomBar.TabIndex = 13
        Me.zoomBar.Text = "ZoomTrackBar1"
        '
        'AudioEditorContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Name = "AudioEditorContainer"
        Me.Size = New System.Drawing.Size(747, 410)
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        Me.MainSplitContainer.ResumeLayout(False)
        Me.SideSplitContainer.Panel1.ResumeLayout(False)
        Me.SideSplitContainer.Panel2.ResumeLayout(False)
        Me.SideSplitContainer.ResumeLayout(False)
        Me.ToolsPanel.ResumeLayout(False)
        Me.pnlApplyFade.ResumeLayout(False)
        Me.pnlApplyFade.PerformLayout()
        Me.FadeToolStrip.ResumeLayout(False)
        Me.FadeToolStrip.PerformLayout()
        Me.pnlInsAud.ResumeLayout(False)
        Me.pnlInsAud.PerformLayout()
        Me.effectPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlTasks.ResumeLayout(False)
        Me.pnlTasks.PerformLayout()
        Me.PropsPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents audEdit As AudioEditor
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents effectPanel As System.Windows.Forms.Panel
    Friend WithEvents lstEffects As System.Windows.Forms.ListBox
    Friend WithEvents lnkEffect As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnEffectApply As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents lnkEffectsBack As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents lnkExportFile As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents effectProps As AudioEffectPropSheet
    Friend WithEvents lnkInsertBegin As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents lnkInsertEnd As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents pnlInsAud As System.Windows.Forms.Panel
    Friend WithEvents Label3 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents numInsAud As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents btnInsAud As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents lnkInsAudBack As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents Label4 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents sclRight As ZMaestroApp.DecibelScale
    Friend WithEvents pnlApplyFade As System.Windows.Forms.Panel
    Friend WithEvents radFadeOut As System.Windows.Forms.RadioButton
    Friend WithEvents radFadeIn As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents btnFadeApply As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents lnkFadeBack As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents FadeToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlTasks As System.Windows.Forms.Panel
    Friend WithEvents lnkFade As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents Label5 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lnkChanFlip As GalneRia.GraphiteStyle.GraphiteLinkLabel
    Friend WithEvents sclLeft As ZMaestroApp.DecibelScale
    Friend WithEvents ToolsPanel As System.Windows.Forms.Panel
    Friend WithEvents TasksHeadingControl As ZMaestroApp.HeadingControl
    Friend WithEvents PropsHeadingControl As ZMaestroApp.HeadingControl
    Friend WithEvents PropsPanel As System.Windows.Forms.Panel
    Friend WithEvents lblChannels As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents Label8 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblSampleRate As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents Label1 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents SideSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label7 As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblBits As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents zoomBar As ZMaestroApp.ZoomTrackBar
    Friend WithEvents timPart As ZMaestroApp.TimeSlider

End Class
