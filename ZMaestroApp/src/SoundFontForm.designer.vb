<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SoundFontForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SoundFontForm))
        Me.btnOK = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.ofdSF = New System.Windows.Forms.OpenFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.btnCancel = New GalneRia.GraphiteStyle.GraphiteButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnFolder = New ZMaestroApp.ControlButton()
        Me.btnAdd = New ZMaestroApp.ControlButton()
        Me.btnRemove = New ZMaestroApp.ControlButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.trvAvailable = New System.Windows.Forms.TreeView()
        Me.imlSoundfonts = New System.Windows.Forms.ImageList(Me.components)
        Me.lstProject = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HeadingControl1 = New ZMaestroApp.HeadingControl()
        Me.HeadingControl2 = New ZMaestroApp.HeadingControl()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnUp = New ZMaestroApp.ControlButton()
        Me.btnDown = New ZMaestroApp.ControlButton()
        Me.GraphitePanel1 = New GalneRia.GraphiteStyle.GraphitePanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblName = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblSize = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblAuthor = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.lblCopyright = New GalneRia.GraphiteStyle.GraphiteLabel()
        Me.SoundFontMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenContainingFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GraphitePanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.HelpProvider1.SetShowHelp(Me.btnOK, CType(resources.GetObject("btnOK.ShowHelp"), Boolean))
        '
        'ofdSF
        '
        resources.ApplyResources(Me.ofdSF, "ofdSF")
        Me.ofdSF.RestoreDirectory = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.HelpProvider1.SetShowHelp(Me.btnCancel, CType(resources.GetObject("btnCancel.ShowHelp"), Boolean))
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnFolder)
        Me.Panel1.Controls.Add(Me.btnAdd)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, CType(resources.GetObject("Panel1.ShowHelp"), Boolean))
        '
        'btnFolder
        '
        Me.btnFolder.AllowDrop = True
        resources.ApplyResources(Me.btnFolder, "btnFolder")
        Me.btnFolder.Checked = False
        Me.btnFolder.CheckOnClick = False
        Me.btnFolder.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Popup
        Me.btnFolder.Image = My.Resources.Resources.folder_open_16
        Me.btnFolder.Monochrome = False
        Me.btnFolder.Name = "btnFolder"
        Me.HelpProvider1.SetShowHelp(Me.btnFolder, CType(resources.GetObject("btnFolder.ShowHelp"), Boolean))
        '
        'btnAdd
        '
        Me.btnAdd.AllowDrop = True
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Checked = False
        Me.btnAdd.CheckOnClick = False
        Me.btnAdd.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Popup
        Me.btnAdd.Image = My.Resources.Resources.arrow_forward_16
        Me.btnAdd.Monochrome = False
        Me.btnAdd.Name = "btnAdd"
        Me.HelpProvider1.SetShowHelp(Me.btnAdd, CType(resources.GetObject("btnAdd.ShowHelp"), Boolean))
        '
        'btnRemove
        '
        Me.btnRemove.AllowDrop = True
        resources.ApplyResources(Me.btnRemove, "btnRemove")
        Me.btnRemove.Checked = False
        Me.btnRemove.CheckOnClick = False
        Me.btnRemove.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Popup
        Me.btnRemove.Image = My.Resources.Resources.delete_16
        Me.btnRemove.Monochrome = False
        Me.btnRemove.Name = "btnRemove"
        Me.HelpProvider1.SetShowHelp(Me.btnRemove, CType(resources.GetObject("btnRemove.ShowHelp"), Boolean))
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.trvAvailable, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstProject, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.HeadingControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.HeadingControl2, 2, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'trvAvailable
        '
        Me.trvAvailable.AllowDrop = True
        resources.ApplyResources(Me.trvAvailable, "trvAvailable")
        Me.trvAvailable.FullRowSelect = True
        Me.trvAvailable.HideSelection = False
        Me.trvAvailable.HotTracking = True
        Me.trvAvailable.ImageList = Me.imlSoundfonts
        Me.trvAvailable.Name = "trvAvailable"
        Me.HelpProvider1.SetShowHelp(Me.trvAvailable, CType(resources.GetObject("trvAvailable.ShowHelp"), Boolean))
        Me.trvAvailable.ShowLines = False
        '
        'imlSoundfonts
        '
        Me.imlSoundfonts.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imlSoundfonts, "imlSoundfonts")
        Me.imlSoundfonts.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstProject
        '
        Me.lstProject.AllowDrop = True
        Me.lstProject.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        resources.ApplyResources(Me.lstProject, "lstProject")
        Me.lstProject.FullRowSelect = True
        Me.lstProject.HideSelection = False
        Me.lstProject.LargeImageList = Me.imlSoundfonts
        Me.lstProject.MultiSelect = False
        Me.lstProject.Name = "lstProject"
        Me.HelpProvider1.SetShowHelp(Me.lstProject, CType(resources.GetObject("lstProject.ShowHelp"), Boolean))
        Me.lstProject.SmallImageList = Me.imlSoundfonts
        Me.lstProject.UseCompatibleStateImageBehavior = False
        Me.lstProject.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'HeadingControl1
        '
        resources.ApplyResources(Me.HeadingControl1, "HeadingControl1")
        Me.HeadingControl1.Name = "HeadingControl1"
        '
        'HeadingControl2
        '
        resources.ApplyResources(Me.HeadingControl2, "HeadingControl2")
        Me.HeadingControl2.Name = "HeadingControl2"
        Me.HelpProvider1.SetShowHelp(Me.HeadingControl2, CType(resources.GetObject("HeadingControl2.ShowHelp"), Boolean))
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnUp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnRemove)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GraphitePanel1)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'btnUp
        '
        Me.btnUp.AllowDrop = True
        resources.ApplyResources(Me.btnUp, "btnUp")
        Me.btnUp.Checked = False
        Me.btnUp.CheckOnClick = False
        Me.btnUp.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Popup
        Me.btnUp.Image = My.Resources.Resources.arrow_up_16
        Me.btnUp.Monochrome = False
        Me.btnUp.Name = "btnUp"
        Me.HelpProvider1.SetShowHelp(Me.btnUp, CType(resources.GetObject("btnUp.ShowHelp"), Boolean))
        '
        'btnDown
        '
        Me.btnDown.AllowDrop = True
        resources.ApplyResources(Me.btnDown, "btnDown")
        Me.btnDown.Checked = False
        Me.btnDown.CheckOnClick = False
        Me.btnDown.HorizontalType = GalneRia.GraphiteStyle.HorizontalControlType.Popup
        Me.btnDown.Image = My.Resources.Resources.arrow_down_16
        Me.btnDown.Monochrome = False
        Me.btnDown.Name = "btnDown"
        Me.HelpProvider1.SetShowHelp(Me.btnDown, CType(resources.GetObject("btnDown.ShowHelp"), Boolean))
        '
        'GraphitePanel1
        '
        resources.ApplyResources(Me.GraphitePanel1, "GraphitePanel1")
        Me.GraphitePanel1.Controls.Add(Me.PictureBox1)
        Me.GraphitePanel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.GraphitePanel1.DisplayMode = GalneRia.GraphiteStyle.GraphiteBorderStyle.Panel
        Me.GraphitePanel1.Name = "GraphitePanel1"
        Me.HelpProvider1.SetShowHelp(Me.GraphitePanel1, CType(resources.GetObject("GraphitePanel1.ShowHelp"), Boolean))
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.SoundFont64
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Controls.Add(Me.lblName)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblSize)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblAuthor)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblCopyright)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.FlowLayoutPanel1, CType(resources.GetObject("FlowLayoutPanel1.ShowHelp"), Boolean))
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        Me.HelpProvider1.SetShowHelp(Me.lblName, CType(resources.GetObject("lblName.ShowHelp"), Boolean))
        '
        'lblSize
        '
        resources.ApplyResources(Me.lblSize, "lblSize")
        Me.lblSize.Name = "lblSize"
        Me.HelpProvider1.SetShowHelp(Me.lblSize, CType(resources.GetObject("lblSize.ShowHelp"), Boolean))
        '
        'lblAuthor
        '
        resources.ApplyResources(Me.lblAuthor, "lblAuthor")
        Me.lblAuthor.Name = "lblAuthor"
        Me.HelpProvider1.SetShowHelp(Me.lblAuthor, CType(resources.GetObject("lblAuthor.ShowHelp"), Boolean))
        '
        'lblCopyright
        '
        resources.ApplyResources(Me.lblCopyright, "lblCopyright")
        Me.lblCopyright.Name = "lblCopyright"
        Me.HelpProvider1.SetShowHelp(Me.lblCopyright, CType(resources.GetObject("lblCopyright.ShowHelp"), Boolean))
        '
        'SoundFontMenu
        '
        Me.SoundFontMenu.Name = "SoundFontMenu"
        resources.ApplyResources(Me.SoundFontMenu, "SoundFontMenu")
        Me.SoundFontMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenContainingFolderToolStripMenuItem, Me.PropertiesToolStripMenuItem})
        '
        'OpenContainingFolderToolStripMenuItem
        '
        Me.OpenContainingFolderToolStripMenuItem.Image = My.Resources.Resources.folder_closed_16
        Me.OpenContainingFolderToolStripMenuItem.Name = "OpenContainingFolderToolStripMenuItem"
        resources.ApplyResources(Me.OpenContainingFolderToolStripMenuItem, "OpenContainingFolderToolStripMenuItem")
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        resources.ApplyResources(Me.PropertiesToolStripMenuItem, "PropertiesToolStripMenuItem")
        '
        'SoundFontForm
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SoundFontForm"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GraphitePanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents ofdSF As System.Windows.Forms.OpenFileDialog
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnCancel As GalneRia.GraphiteStyle.GraphiteButton
    Friend WithEvents btnUp As ControlButton
    Friend WithEvents btnDown As ControlButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnAdd As ControlButton
    Friend WithEvents btnRemove As ControlButton
    Friend WithEvents btnFolder As ControlButton
    Friend WithEvents lstProject As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents trvAvailable As System.Windows.Forms.TreeView
    Friend WithEvents imlSoundfonts As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GraphitePanel1 As GalneRia.GraphiteStyle.GraphitePanel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblName As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblAuthor As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblCopyright As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents lblSize As GalneRia.GraphiteStyle.GraphiteLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HeadingControl1 As ZMaestroApp.HeadingControl
    Friend WithEvents HeadingControl2 As ZMaestroApp.HeadingControl
    Friend WithEvents SoundFontMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenContainingFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
