Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports GalneRia.GraphiteStyle
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.IO
Imports ZMaestro.DOM
Imports ZMaestro.DOM.Legacy
Imports System.Web.Services.Protocols
Imports ZMaestro.Core
Imports System.Xml.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TrackView
    Inherits EditorBase

    ''' <summary>
    ''' Loads the specified cursor.
    ''' </summary>
    ''' <param name="fileName">Name of the file.</param>
    Private Declare Auto Function LoadCursorFromFile Lib "user32.dll" Alias "LoadCursorFromFile" _
        (ByVal fileName As String) As IntPtr

    ''' <summary>
    ''' These fields stay Nothing until InitializeComponent assigns them. Being WithEvents, their
    ''' Handles clauses attach at that point.
    ''' </summary>
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent gives this PartMenu entry a drop-down holding four export items: part
    ''' library, audio file, MIDI file and spectrogram.
    ''' </summary>
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToPartLibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToAudioFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToMIDIFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent gives this TrackMenu entry a drop-down holding two import items: audio
    ''' file and CD.
    ''' </summary>
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportAudioFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFromCDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent gives this entry a two-item drop-down: Content to Part, then Part to
    ''' Content.
    ''' </summary>
    Friend WithEvents FitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentToPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PartToContentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' In PartMenu, this separator splits Part Properties, Transpose and Fit from Update and
    ''' Export.
    ''' </summary>
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is the fourth and last item in the Export drop-down.
    ''' </summary>
    Friend WithEvents ExportSpectrogramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent sets only a Title on this dialog and no Filter.
    ''' </summary>
    Friend WithEvents ofdImportAudio As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' The filter lists four image types in this order: PNG, BMP, JPEG (.jpg or .jpeg) and GIF.
    ''' FilterIndex counts from 1 in that order, so 3 selects JPEG.
    ''' </summary>
    Friend WithEvents sfdExportSpectrogram As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' One filter entry accepts both the .mid and .midi extensions.
    ''' </summary>
    Friend WithEvents sfdExportMIDI As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' InitializeComponent sets no Title or Filter on this dialog.
    ''' </summary>
    Friend WithEvents sfdExportAudio As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' In TrackMenu, this item and Copy Track follow ToolStripSeparator2 and come before Paste
    ''' Part.
    ''' </summary>
    Friend WithEvents CutTrackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyTrackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only on an explicit Dispose are the owned components released. The two context menus
        ' were created with this container, so they are disposed here too. A finalizer call skips
        ' this.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base class is disposed last, whether or not there were components to release.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PartMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PartPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransposeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentToPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartToContentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToPartLibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToAudioFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToMIDIFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportSpectrogramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrackMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportAudioFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ofdImportAudio = New System.Windows.Forms.OpenFileDialog()
        Me.sfdExportSpectrogram = New System.Windows.Forms.SaveFileDialog()
        Me.sfdExportMIDI = New System.Windows.Forms.SaveFileDialog()
        Me.sfdExportAudio = New System.Windows.Forms.SaveFileDialog()
        Me.CopyTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutTrackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartMenu.SuspendLayout()
        Me.TrackMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'PartMenu
        '
        Me.PartMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem(9) {Me.PartPropertiesToolStripMenuItem, Me.TransposeToolStripMenuItem, Me.FitToolStripMenuItem, Me.ToolStripSeparator3, Me.UpdateToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.PartMenu.Name = "PartMenu"
        Me.PartMenu.Size = New System.Drawing.Size(161, 192)
        '
        'PartPropertiesToolStripMenuItem
        '
        Me.PartPropertiesToolStripMenuItem.Image = My.Resources.Resources.applications_16
        Me.PartPropertiesToolStripMenuItem.Name = "PartPropertiesToolStripMenuItem"
        Me.PartPropertiesToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.PartPropertiesToolStripMenuItem.Text = "&Part Properties..."
        '
        'TransposeToolStripMenuItem
        '
        Me.TransposeToolStripMenuItem.Name = "TransposeToolStripMenuItem"
        Me.TransposeToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.TransposeToolStripMenuItem.Text = "&Transpose..."
        '
        'FitToolStripMenuItem
        '
        Me.FitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentToPartToolStripMenuItem, Me.PartToContentToolStripMenuItem})
        Me.FitToolStripMenuItem.Name = "FitToolStripMenuItem"
        Me.FitToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.FitToolStripMenuItem.Text = "&Fit"
        '
        'ContentToPartToolStripMenuItem
        '
        Me.ContentToPartToolStripMenuItem.Name = "ContentToPartToolStripMenuItem"
        Me.ContentToPartToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.ContentToPartToolStripMenuItem.Text = "&Content to Part"
        '
        'PartToContentToolStripMenuItem
        '
        Me.PartToContentToolStripMenuItem.Name = "PartToContentToolStripMenuItem"
        Me.PartToContentToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.PartToContentToolStripMenuItem.Text = "&Part to Content"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(157, 6)
        '
        'UpdateToolStripMenuItem
        '
        Me.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem"
        Me.UpdateToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.UpdateToolStripMenuItem.Text = "&Update..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToPartLibraryToolStripMenuItem, Me.ExportToAudioFileToolStripMenuItem, Me.ExportToMIDIFileToolStripMenuItem, Me.ExportSpectrogramToolStripMenuItem})
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ExportToolStripMenuItem.Text = "&Export"
        '
        'ExportToPartLibraryToolStripMenuItem
        '
        Me.ExportToPartLibraryToolStripMenuItem.Name = "ExportToPartLibraryToolStripMenuItem"
        Me.ExportToPartLibraryToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ExportToPartLibraryToolStripMenuItem.Text = "Export to Part &Library..."
        '
        'ExportToAudioFileToolStripMenuItem
        '
        Me.ExportToAudioFileToolStripMenuItem.Name = "ExportToAudioFileToolStripMenuItem"
        Me.ExportToAudioFileToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ExportToAudioFileToolStripMenuItem.Text = "Export to &Audio File..."
        '
        'ExportToMIDIFileToolStripMenuItem
        '
        Me.ExportToMIDIFileToolStripMenuItem.Name = "ExportToMIDIFileToolStripMenuItem"
        Me.ExportToMIDIFileToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ExportToMIDIFileToolStripMenuItem.Text = "Export to &MIDI File..."
        '
        'ExportSpectrogramToolStripMenuItem
        '
        Me.ExportSpectrogramToolStripMenuItem.Name = "ExportSpectrogramToolStripMenuItem"
        Me.ExportSpectrogramToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ExportSpectrogramToolStripMenuItem.Text = "Export &Spectrogram..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Resources.cut_16
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CutToolStripMenuItem.Text = "&Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Resources.copy_16
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CopyToolStripMenuItem.Text = "C&opy"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DeleteToolStripMenuItem.Text = "&Delete"
        '
        'TrackMenu
        '
        Me.TrackMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewPartToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ToolStripSeparator2, Me.CutTrackToolStripMenuItem, Me.CopyTrackToolStripMenuItem, Me.PasteToolStripMenuItem, Me.SelectAllToolStripMenuItem})
        Me.TrackMenu.Name = "TrackMenu"
        Me.TrackMenu.Size = New System.Drawing.Size(135, 120)
        '
        'NewPartToolStripMenuItem
        '
        Me.NewPartToolStripMenuItem.Name = "NewPartToolStripMenuItem"
        Me.NewPartToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.NewPartToolStripMenuItem.Text = "&New Part..."
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportAudioFileToolStripMenuItem, Me.ImportFromCDToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.ImportToolStripMenuItem.Text = "&Import"
        '
        'ImportAudioFileToolStripMenuItem
        '
        Me.ImportAudioFileToolStripMenuItem.Name = "ImportAudioFileToolStripMenuItem"
        Me.ImportAudioFileToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ImportAudioFileToolStripMenuItem.Text = "Import from &Audio..."
        '
        'ImportFromCDToolStripMenuItem
        '
        Me.ImportFromCDToolStripMenuItem.Name = "ImportFromCDToolStripMenuItem"
        Me.ImportFromCDToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ImportFromCDToolStripMenuItem.Text = "Import from &CD..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(131, 6)
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = My.Resources.Resources.paste_16
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste Part"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'ofdImportAudio
        '
        Me.ofdImportAudio.Title = "Import Audio Part"
        '
        'sfdExportSpectrogram
        '
        Me.sfdExportSpectrogram.Filter = "Portable Network Graphics|*.png|Bitmap|*.bmp|JPEG|*.jpg;*.jpeg|Graphics Interchan" & _
                                         "ge Format|*.gif"
        Me.sfdExportSpectrogram.Title = "Export Spectrogram"
        '
        'sfdExportMIDI
        '
        Me.sfdExportMIDI.Filter = "MIDI File (*.mid,*.midi)|*.mid;*.midi"
        Me.sfdExportMIDI.Title = "Export MIDI File"
        '
        'CopyTrackToolStripMenuItem
        '
        Me.CopyTrackToolStripMenuItem.Name = "CopyTrackToolStripMenuItem"
        Me.CopyTrackToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.CopyTrackToolStripMenuItem.Text = "&Copy Track"
        Me.CopyTrackToolStripMenuItem.Image = My.Resources.copy_16
        '
        'CutTrackToolStripMenuItem
        '
        Me.CutTrackToolStripMenuItem.Name = "CutTrackToolStripMenuItem"
        Me.CutTrackToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.CutTrackToolStripMenuItem.Text = "&Cut Track"
        Me.CutTrackToolStripMenuItem.Image = My.Resources.cut_16
        '
        'TrackView
        '
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Size = New System.Drawing.Size(385, 65)
        Me.PartMenu.ResumeLayout(False)
        Me.TrackMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' PartMenu and TrackMenu are created with the components container, which ties their lifetime
    ''' to this control.
    ''' </summary>
    Friend WithEvents PartMenu As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' This is the first of PartMenu's ten entries. The AddRange array is declared with upper bound
    ''' 9, which gives ten slots, so adding or removing an entry means changing that bound along
    ''' with the list.
    ''' </summary>
    Friend WithEvents PartPropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This separator splits Update and Export from the clipboard entries Cut, Copy and Delete.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent fills this menu with seven entries in order: New Part, Import, a
    ''' separator, Cut Track, Copy Track, Paste Part and Select All.
    ''' </summary>
    Friend WithEvents TrackMenu As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' New Part is the first entry of TrackMenu.
    ''' </summary>
    Friend WithEvents NewPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This separator splits New Part and Import from the track clipboard entries and Select All.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' InitializeComponent sets this item to Enabled = False, so pasting stays unavailable until
    ''' the item is enabled.
    ''' </summary>
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Transpose is PartMenu's second entry, right after Part Properties.
    ''' </summary>
    Friend WithEvents TransposeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Delete is the last entry of PartMenu.
    ''' </summary>
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

    ''' <summary>
    ''' TrackInnerHeight plus TrackSeparatorHeight equals TrackHeight (46 + 4 = 50). Changing one of
    ''' the three alone breaks that sum.
    ''' </summary>
    Public Const CornerRadius As Integer = 10

    Public Const TrackSeparatorHeight As Integer = 4
    Public Const TrackHeight As Integer = 50
    Public Const TrackInnerHeight As Integer = 46

    ''' <summary>
    ''' A class-level Dim declares a Private field, so this field and the one below are private like
    ''' the fields marked Private.
    ''' </summary>
    Dim _project As Project
    Dim _MeasurePosition As Double

#Region " Drag Variables "

    Private loopCurs As Cursor
#End Region

#Region " Brushes "

#End Region

#Region " Property Variables "

    Private _mergePart1 As Part
    Private _mergePart2 As Part
    Private _dragPart As Part

    ''' <summary>
    ''' A Date field starts at Date.MinValue, so the first time span measured from it is very large.
    ''' </summary>
    Private _lastClickTime As Date

#End Region

#Region " Events "

#Region " Part Properties "

#End Region

#Region " New Part "

    Private selectedTrack As Track
    Private selectedPosition As Double

#End Region

#Region " Selection Changed "

#End Region
#End Region

#Region " Fade Menu "

    Dim fadeMenuEvent As TimelineEvent

#End Region

#Region " Mouse "

    ''' <summary>
    ''' This starts at Date.MinValue, so the first scroll measured against it sees a very long gap.
    ''' </summary>
    Private _lastMouseScrollTime As Date
#End Region

End Class
