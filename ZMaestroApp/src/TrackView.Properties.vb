Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports ZMaestro.Core
Imports ZMaestro.FileFormats
Imports ZMaestro.Core.Audio
Imports ZMaestro.DOM
Imports ZMaestro.Gfx
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Web.Services
Imports ZMaestro.Codecs
Imports System.Runtime.InteropServices
Imports ManagedWinapi.Hooks

Partial Public Class TrackView
    Inherits EditorBase



    Private WithEvents FadeMenu As New ToolStripDropDownMenu


    ''' <summary>
    ''' Creates a new <see cref="TrackView"/> instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Create the brushes (see below)
        InitBrushes()

        ' Initialise the designer
        InitializeComponent()

        ' Set view options
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
            ControlStyles.OptimizedDoubleBuffer Or
            ControlStyles.ResizeRedraw Or
            ControlStyles.UserPaint Or
            ControlStyles.Opaque, True)

        ' Default directories
        ofdImportAudio.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic

        ' Audio and MIDI exports default to the user's Music folder.
        sfdExportAudio.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
        sfdExportMIDI.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic

        ' The spectrogram is an image, so its export defaults to the Pictures folder instead.
        sfdExportSpectrogram.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyPictures

        ' Load cursors
        Try
            ' If the custom cursor cannot be built from the resource, the built-in split cursor is
            ' used instead. Either way loopCurs is set once the constructor finishes.
            loopCurs = NativeControls.CreateCursor(My.Resources.Loop_Cursor1, 16, 16)
        Catch ex As Exception
            loopCurs = Cursors.VSplit
        End Try
    End Sub

    ''' <summary>
    ''' Gets or sets the size of one measure in the <see cref="TrackView"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property MeasureSize As Integer
        Get
            Return MyBase.MeasureSize
        End Get
        Set(ByVal value As Integer)
            ' Zero, negative and unchanged values are ignored. Only an actual change is written to
            ' the settings and passed to the base control.
            If value > 0 AndAlso value <> MyBase.MeasureSize Then
                ' The setting is saved before the base value changes, so the next session starts
                ' at the size last chosen.
                My.Settings.MeasureSize = value
                MyBase.MeasureSize = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get or set the part that the user is currently dragging, or null if no part is being dragged
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DragPart() As Part
        Get
            Return _dragPart
        End Get
        Set(value As Part)
            _dragPart = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the context menu for the project (when no parts or parameters are selected)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProjectMenu As ContextMenuStrip

    ''' <summary>
    ''' Gets or sets the top coordinate of the track view
    ''' </summary>
    ''' <value>An <see cref="Integer"/></value>
    ''' <returns>An <see cref="Integer"/></returns>
    ''' <remarks></remarks>
    Public Property TrackStart As Integer
        Get
            Return TrackYStart
        End Get
        Set(ByVal value As Integer)
            ' TrackStart reads and writes the same field as TrackYStart, which starts at 25
            ' pixels.
            TrackYStart = value
        End Set
    End Property

    ''' <summary>
    ''' Get or sets a <see cref="Project"></see> whose tracks are displayed in this <see cref="TrackView"></see>
    ''' </summary>
    ''' <returns>The <see cref="Project"></see> whose tracks are displayed in this <see cref="TrackView"></see> (<c>null</c> if no project is displayed)</returns>
    ''' <remarks></remarks>
    Public Property Project() As Project
        Get
            Return _project
        End Get
        Set(ByVal value As Project)
            _project = value
            ' Listeners are told about the selection on every assignment, even when the same
            ' project is set again. The control is then repainted.
            OnSelectionChanged(GetFirstSelectedPart)
            MyBase.Refresh()
        End Set
    End Property

#Region "Dragging variables"
    ''' <summary>
    ''' Variable representing drag select info on GEMOS
    ''' </summary>
    ''' <remarks></remarks>
    Dim drgSelect As New DragSelectInfo

    ''' <summary>
    ''' Variable representing drag parts info on GEMOS
    ''' </summary>
    ''' <remarks></remarks>
    Dim drgParts As New DragPartInfo

    ''' <summary>
    ''' Variable representing drag repitition info on GEMOS
    ''' </summary>
    ''' <remarks></remarks>
    Dim drgRepLen As New DragRepLenInfo

    ''' <summary>
    ''' Variable representing drag timeline info on GEMOS
    ''' </summary>
    ''' <remarks></remarks>
    Dim drgTimelineEvents As New DragTimelineInfo

    ''' <summary>
    ''' Variable representing dragging a part on the timeline
    ''' </summary>
    ''' <remarks></remarks>
    Dim drgSelectTimeline As New DragSelectTimelineInfo

#End Region

    ''' <summary>
    ''' Refreshes the timeline next move (to fix a tearing problem; see <see cref="TimelinePanel"/>)
    ''' </summary>
    ''' <remarks></remarks>
    Private refreshNextMove As Boolean = False


#Region "Constants and graphics variables"
    ''' <summary>
    ''' The <see cref="Dictionary"/> that can be indexed with the type of part and a selected/unselected value, representing the colour that the part should be.
    ''' </summary>
    ''' <remarks></remarks>
    Protected BrushDictionary As New Dictionary(Of TrackPartType, BrushDictionaryEntry)


    ''' <summary>
    ''' Initializes the <see cref="BrushDictionary"/> values
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub InitBrushes()
        ' Clearing first lets this method run again. Dictionary.Add throws on a key that is
        ' already present, so a second call without the Clear would fail on the first Add.
        BrushDictionary.Clear()

        'Initialize each brush to a block of colour

        'Green square
        'Selected brush for Green note
        BrushDictionary.Add(TrackPartType.MIDI, New BrushDictionaryEntry)
        ' The gradient runs from y 0 to TrackHeight and tiles outside that band. Changing
        ' TrackHeight rescales every block brush built here.
        BrushDictionary.Item(TrackPartType.MIDI).SelectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(0, 189, 0), Color.FromArgb(0, 124, 0))
        ' Brushes.White is a shared brush owned by the framework, unlike the SolidBrush and
        ' gradient brushes created here. Any code disposing these entries must leave it alone.
        BrushDictionary.Item(TrackPartType.MIDI).SelectedText = Brushes.White

        'Unselected brush for green note
        BrushDictionary.Item(TrackPartType.MIDI).UnselectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.LightGreen, Color.Green)
        BrushDictionary.Item(TrackPartType.MIDI).UnselectedText = New SolidBrush(Color.FromArgb(230, 230, 230))

        'Contents Brushes
        BrushDictionary.Item(TrackPartType.MIDI).SelectedContent = New SolidBrush(Color.FromArgb(0, 88, 0))
        ' Alpha 200 of 255 makes unselected content about 78% opaque, so the block colour shows
        ' faintly through it.
        BrushDictionary.Item(TrackPartType.MIDI).UnselectedContent = New SolidBrush(Color.FromArgb(200, 0, 88, 0))

        'Darker red
        BrushDictionary.Add(TrackPartType.MIDIDrum, New BrushDictionaryEntry)
        BrushDictionary.Item(TrackPartType.MIDIDrum).SelectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(207, 0, 0), Color.DarkRed)
        BrushDictionary.Item(TrackPartType.MIDIDrum).SelectedText = Brushes.White
        BrushDictionary.Item(TrackPartType.MIDIDrum).UnselectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.LightCoral, Color.DarkRed)
        BrushDictionary.Item(TrackPartType.MIDIDrum).UnselectedText = New SolidBrush(Color.FromArgb(230, 230, 230))
        BrushDictionary.Item(TrackPartType.MIDIDrum).SelectedContent = New SolidBrush(Color.FromArgb(90, 0, 0))
        BrushDictionary.Item(TrackPartType.MIDIDrum).UnselectedContent = New SolidBrush(Color.FromArgb(200, 90, 0, 0))


        'Sampled audio  brushes
        'Selected brush for sampled audio
        BrushDictionary.Add(TrackPartType.Audio, New BrushDictionaryEntry)
        BrushDictionary.Item(TrackPartType.Audio).SelectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(135, 186, 215), Color.SteelBlue)
        BrushDictionary.Item(TrackPartType.Audio).SelectedText = Brushes.White

        'Unselected brush for sampled audio
        BrushDictionary.Item(TrackPartType.Audio).UnselectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.LightBlue, Color.SteelBlue)
        BrushDictionary.Item(TrackPartType.Audio).UnselectedText = New SolidBrush(Color.FromArgb(230, 230, 230))
        BrushDictionary.Item(TrackPartType.Audio).SelectedContent = New SolidBrush(Color.FromArgb(12, 75, 134))
        BrushDictionary.Item(TrackPartType.Audio).UnselectedContent = New SolidBrush(Color.FromArgb(200, 12, 75, 134))

        'Sequencer  brushes
        
        'Selected brush for sequencer
        BrushDictionary.Add(TrackPartType.Video, New BrushDictionaryEntry)
        BrushDictionary.Item(TrackPartType.Video).SelectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(155, 126, 214), Color.FromArgb(91, 41, 195))
        BrushDictionary.Item(TrackPartType.Video).SelectedText = Brushes.White

        'Unselected brush for sequencer
        BrushDictionary.Item(TrackPartType.Video).UnselectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(193, 175, 230), Color.FromArgb(91, 41, 195))
        BrushDictionary.Item(TrackPartType.Video).UnselectedText = New SolidBrush(Color.FromArgb(230, 230, 230))
        BrushDictionary.Item(TrackPartType.Video).SelectedContent = Brushes.Black

        'Part with repeats  brushes
        
        'Selected brush for Part with repitition
        BrushDictionary.Add(TrackPartType.Text, New BrushDictionaryEntry)
        BrushDictionary.Item(TrackPartType.Text).SelectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(255, 216, 122), Color.FromArgb(202, 142, 0))
        BrushDictionary.Item(TrackPartType.Text).SelectedText = Brushes.White

        'Unselected brush for Part with repitition
        BrushDictionary.Item(TrackPartType.Text).UnselectedBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, TrackHeight), Color.FromArgb(255, 247, 227), Color.FromArgb(202, 142, 0))
        BrushDictionary.Item(TrackPartType.Text).UnselectedText = New SolidBrush(Color.FromArgb(230, 230, 230))
        BrushDictionary.Item(TrackPartType.Text).SelectedContent = Brushes.Black
    End Sub

#End Region

#Region "Special modes"

    ''' <summary>
    ''' Gets or sets the current special mode for the track view
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SpecialMode As SpecialModeEnum
        Get
            Return _specialMode
        End Get
        Set(value As SpecialModeEnum)
            'Ignore if read-only
            If Not [ReadOnly] Then
                ' Setting the current mode again does nothing, so merge picks and the selection
                ' survive it.
                If Not value = _specialMode Then
                    _specialMode = value

                    'Reset merge parts
                    _mergePart1 = Nothing
                    _mergePart2 = Nothing

                    ' Entering any special mode selects every part; returning to None clears the
                    ' selection.
                    If Not value = SpecialModeEnum.None Then
                        SelectAll()
                    Else
                        UnselectAll()
                    End If
                    Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the value of <see cref="SpecialMode"></see>
    ''' </summary>
    ''' <remarks></remarks>
    Private _specialMode As SpecialModeEnum = SpecialModeEnum.None

#End Region


#Region "Part merging variables"

#End Region

    ''' <summary>
    ''' Holds the value of <see cref="TrackStart"></see>
    ''' </summary>
    ''' <remarks></remarks>
    Private TrackYStart As Integer = 25



    ''' <summary>
    ''' Holds a collection of selected parts
    ''' </summary>
    ''' <remarks></remarks>
    Private selectedParts As New Collection(Of Part)


    ''' <summary>
    ''' Used to simulate a double-click effect if the current mouse action was preceded by another
    ''' </summary>
    ''' <remarks></remarks>
    Private _canDoubleClick As Boolean = False
    ''' <summary>
    ''' A placeholder click with no button at the origin, so the first real click has a value to be
    ''' compared against.
    ''' </summary>
    Private _lastClick As New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0)


    ''' <summary>
    ''' Is called when the <see cref="TrackView"/> gains the focus
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' The base handler runs first, then the app-wide focus record names this view.
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.TrackView
    End Sub


End Class
