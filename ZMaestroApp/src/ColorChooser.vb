''' <summary>
''' Wraps a single OpenProfessionalColorTable held in opct as a designer component. Every public
''' property reads or writes a member of that table, and GetRenderer builds a
''' ToolStripProfessionalRenderer from it. SaveStyle writes the table to a stream with
''' BinaryFormatter, and OpenStyle replaces it with one read back. Because the properties and
''' GetRenderer look at opct at call time, a successful OpenStyle changes what all of them see,
''' while a failed one leaves the old table in place.
''' </summary>
Public Class ColorChooser
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' This starts as a fresh table and is replaced, never updated in place, by OpenStyle. Each
    ''' property below goes through whichever object is held here at the moment it runs.
    ''' </summary>
    Private opct As New OpenProfessionalColorTable()

    ''' <summary>
    ''' A renderer made here comes from the table object current at the call. After OpenStyle swaps
    ''' in a different object, call this again to get a renderer made by the loaded table.
    ''' </summary>
    Public Function GetRenderer() As ToolStripRenderer
        Dim result As ToolStripProfessionalRenderer = opct.CreateRenderer()
        Return result
    End Function

    ''' <summary>
    ''' Writes opct, the object every setter below changes, as one BinaryFormatter graph that
    ''' OpenStyle can read back. With closeStream True the stream is closed once Serialize returns;
    ''' pass False to keep using the stream afterwards.
    ''' </summary>
    Public Sub SaveStyle(s As IO.Stream, Optional closeStream As Boolean = True)
        Dim formatter As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        formatter.Serialize(s, opct)
        If closeStream Then s.Close()
    End Sub

    ''' <summary>
    ''' The result goes into temp first and reaches opct only after Deserialize and the cast both
    ''' succeed. A refused type, a cast failure or a read error therefore leaves the current table
    ''' untouched, and the Finally block still closes the stream when closeStream is True.
    ''' </summary>
    Public Sub OpenStyle(s As IO.Stream, Optional closeStream As Boolean = True)
        Dim formatter As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim temp As OpenProfessionalColorTable = Nothing
        ' Only a colour table and its colours are read. A file naming any other type is refused.
        formatter.Binder = New ZMaestro.Core.KnownTypesBinder(GetType(OpenProfessionalColorTable).Assembly, GetType(Color))
        Try
            ' CType throws InvalidCastException if the stream holds some other type the binder
            ' allows, such as a bare Color; the exception propagates after the Finally runs.
            temp = CType(formatter.Deserialize(s), OpenProfessionalColorTable)
        Finally
            If closeStream Then s.Close()
        End Try
        ' The whole table is replaced here, so values set through the properties before this call
        ' are discarded, not merged with the loaded ones.
        opct = temp
    End Sub

    ''' <summary>
    ''' This is the only non-Color property in the class; it passes a Boolean straight through to
    ''' the table.
    ''' </summary>
    Public Property RoundedEdges As Boolean
        Get
            Return opct.RoundedEdges
        End Get
        Set(value As Boolean)
            opct.RoundedEdges = value
        End Set
    End Property

    ''' <summary>
    ''' Each Color property below is a plain pass-through to the matching clr field of opct, with no
    ''' checks, conversions or change events. Any Color, including Transparent or Empty, is stored
    ''' as given.
    ''' </summary>
    Public Property ButtonCheckedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrButtonCheckedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonCheckedGradientBegin = value
        End Set
    End Property

    ''' <summary>
    ''' Begin, Middle and End of a gradient are separate fields, so setting one leaves the other two
    ''' as they were.
    ''' </summary>
    Public Property ButtonCheckedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrButtonCheckedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonCheckedGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Middle is the third stop of the checked gradient; nothing here requires it to lie between
    ''' Begin and End.
    ''' </summary>
    Public Property ButtonCheckedGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrButtonCheckedGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonCheckedGradientMiddle = value
        End Set
    End Property

    ''' <summary>
    ''' The checked highlight and its border are read and written independently of the three
    ''' gradient stops above.
    ''' </summary>
    Public Property ButtonCheckedHighlight As System.Drawing.Color
        Get
            Return opct.clrButtonCheckedHighlight
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonCheckedHighlight = value
        End Set
    End Property

    Public Property ButtonCheckedHighlightBorder As System.Drawing.Color
        Get
            Return opct.clrButtonCheckedHighlightBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonCheckedHighlightBorder = value
        End Set
    End Property

    ''' <summary>
    ''' The pressed group adds a border colour to the five values the checked group has, and all six
    ''' are stored on their own.
    ''' </summary>
    Public Property ButtonPressedBorder As System.Drawing.Color
        Get
            Return opct.clrButtonPressedBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedBorder = value
        End Set
    End Property

    Public Property ButtonPressedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrButtonPressedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedGradientBegin = value
        End Set
    End Property

    Public Property ButtonPressedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrButtonPressedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedGradientEnd = value
        End Set
    End Property

    Public Property ButtonPressedGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrButtonPressedGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedGradientMiddle = value
        End Set
    End Property

    Public Property ButtonPressedHighlight As System.Drawing.Color
        Get
            Return opct.clrButtonPressedHighlight
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedHighlight = value
        End Set
    End Property

    Public Property ButtonPressedHighlightBorder As System.Drawing.Color
        Get
            Return opct.clrButtonPressedHighlightBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonPressedHighlightBorder = value
        End Set
    End Property

    ''' <summary>
    ''' The selected group has the same six members as the pressed group and likewise writes each
    ''' one straight into opct.
    ''' </summary>
    Public Property ButtonSelectedBorder As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedBorder = value
        End Set
    End Property

    Public Property ButtonSelectedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedGradientBegin = value
        End Set
    End Property

    Public Property ButtonSelectedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedGradientEnd = value
        End Set
    End Property

    Public Property ButtonSelectedGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedGradientMiddle = value
        End Set
    End Property

    Public Property ButtonSelectedHighlight As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedHighlight
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedHighlight = value
        End Set
    End Property

    Public Property ButtonSelectedHighlightBorder As System.Drawing.Color
        Get
            Return opct.clrButtonSelectedHighlightBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrButtonSelectedHighlightBorder = value
        End Set
    End Property

    ''' <summary>
    ''' The three check backgrounds are single colours with no gradient stops.
    ''' </summary>
    Public Property CheckBackground As System.Drawing.Color
        Get
            Return opct.clrCheckBackground
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrCheckBackground = value
        End Set
    End Property

    Public Property CheckPressedBackground As System.Drawing.Color
        Get
            Return opct.clrCheckPressedBackground
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrCheckPressedBackground = value
        End Set
    End Property

    Public Property CheckSelectedBackground As System.Drawing.Color
        Get
            Return opct.clrCheckSelectedBackground
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrCheckSelectedBackground = value
        End Set
    End Property

    ''' <summary>
    ''' GripDark and GripLight form a pair, but nothing here keeps one darker than the other; each
    ''' setter stores its value alone.
    ''' </summary>
    Public Property GripDark As System.Drawing.Color
        Get
            Return opct.clrGripDark
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrGripDark = value
        End Set
    End Property

    Public Property GripLight As System.Drawing.Color
        Get
            Return opct.clrGripLight
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrGripLight = value
        End Set
    End Property

    ''' <summary>
    ''' Setting these plain image margin stops does not touch the Revealed variants below, which are
    ''' separate fields of the table.
    ''' </summary>
    Public Property ImageMarginGradientBegin As System.Drawing.Color
        Get
            Return opct.clrImageMarginGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginGradientBegin = value
        End Set
    End Property

    Public Property ImageMarginGradientEnd As System.Drawing.Color
        Get
            Return opct.clrImageMarginGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginGradientEnd = value
        End Set
    End Property

    Public Property ImageMarginGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrImageMarginGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginGradientMiddle = value
        End Set
    End Property

    ''' <summary>
    ''' The revealed image margin has its own three stops, kept apart from the plain image margin
    ''' ones above.
    ''' </summary>
    Public Property ImageMarginRevealedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrImageMarginRevealedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginRevealedGradientBegin = value
        End Set
    End Property

    Public Property ImageMarginRevealedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrImageMarginRevealedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginRevealedGradientEnd = value
        End Set
    End Property

    Public Property ImageMarginRevealedGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrImageMarginRevealedGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrImageMarginRevealedGradientMiddle = value
        End Set
    End Property

    ''' <summary>
    ''' MenuBorder and MenuItemBorder are distinct fields, so changing one does not change the
    ''' other.
    ''' </summary>
    Public Property MenuBorder As System.Drawing.Color
        Get
            Return opct.clrMenuBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuBorder = value
        End Set
    End Property

    Public Property MenuItemBorder As System.Drawing.Color
        Get
            Return opct.clrMenuItemBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemBorder = value
        End Set
    End Property

    ''' <summary>
    ''' The menu item pressed gradient has three stops, while the selected state below has only
    ''' Begin and End plus the single MenuItemSelected colour.
    ''' </summary>
    Public Property MenuItemPressedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrMenuItemPressedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemPressedGradientBegin = value
        End Set
    End Property

    Public Property MenuItemPressedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrMenuItemPressedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemPressedGradientEnd = value
        End Set
    End Property

    Public Property MenuItemPressedGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrMenuItemPressedGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemPressedGradientMiddle = value
        End Set
    End Property

    Public Property MenuItemSelected As System.Drawing.Color
        Get
            Return opct.clrMenuItemSelected
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemSelected = value
        End Set
    End Property

    Public Property MenuItemSelectedGradientBegin As System.Drawing.Color
        Get
            Return opct.clrMenuItemSelectedGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemSelectedGradientBegin = value
        End Set
    End Property

    Public Property MenuItemSelectedGradientEnd As System.Drawing.Color
        Get
            Return opct.clrMenuItemSelectedGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuItemSelectedGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' The menu strip, rafting container, status strip, content panel and panel gradients have two
    ''' stops each, with no Middle value.
    ''' </summary>
    Public Property MenuStripGradientBegin As System.Drawing.Color
        Get
            Return opct.clrMenuStripGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuStripGradientBegin = value
        End Set
    End Property

    Public Property MenuStripGradientEnd As System.Drawing.Color
        Get
            Return opct.clrMenuStripGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrMenuStripGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' The overflow button gradient takes three stops, like the button groups above.
    ''' </summary>
    Public Property OverflowButtonGradientBegin As System.Drawing.Color
        Get
            Return opct.clrOverflowButtonGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrOverflowButtonGradientBegin = value
        End Set
    End Property

    Public Property OverflowButtonGradientEnd As System.Drawing.Color
        Get
            Return opct.clrOverflowButtonGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrOverflowButtonGradientEnd = value
        End Set
    End Property

    Public Property OverflowButtonGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrOverflowButtonGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrOverflowButtonGradientMiddle = value
        End Set
    End Property

    ''' <summary>
    ''' After a successful OpenStyle, these rafting container getters return the loaded table's
    ''' values, as every getter here does.
    ''' </summary>
    Public Property RaftingContainerGradientBegin As System.Drawing.Color
        Get
            Return opct.clrRaftingContainerGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrRaftingContainerGradientBegin = value
        End Set
    End Property

    Public Property RaftingContainerGradientEnd As System.Drawing.Color
        Get
            Return opct.clrRaftingContainerGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrRaftingContainerGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' The separator colours are stored independently, like the grip pair.
    ''' </summary>
    Public Property SeparatorDark As System.Drawing.Color
        Get
            Return opct.clrSeparatorDark
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrSeparatorDark = value
        End Set
    End Property

    Public Property SeparatorLight As System.Drawing.Color
        Get
            Return opct.clrSeparatorLight
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrSeparatorLight = value
        End Set
    End Property

    ''' <summary>
    ''' Like every setter here, this keeps the value only in opct; it reaches a stream only through
    ''' a later SaveStyle call.
    ''' </summary>
    Public Property StatusStripGradientBegin As System.Drawing.Color
        Get
            Return opct.clrStatusStripGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrStatusStripGradientBegin = value
        End Set
    End Property

    Public Property StatusStripGradientEnd As System.Drawing.Color
        Get
            Return opct.clrStatusStripGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrStatusStripGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' ToolStripBorder is a single colour, separate from MenuBorder and MenuItemBorder.
    ''' </summary>
    Public Property ToolStripBorder As System.Drawing.Color
        Get
            Return opct.clrToolStripBorder
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripBorder = value
        End Set
    End Property

    ''' <summary>
    ''' The content panel gradient is a two-stop pair; each end is set on its own.
    ''' </summary>
    Public Property ToolStripContentPanelGradientBegin As System.Drawing.Color
        Get
            Return opct.clrToolStripContentPanelGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripContentPanelGradientBegin = value
        End Set
    End Property

    Public Property ToolStripContentPanelGradientEnd As System.Drawing.Color
        Get
            Return opct.clrToolStripContentPanelGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripContentPanelGradientEnd = value
        End Set
    End Property

    ''' <summary>
    ''' The drop-down background is one colour with no gradient stops.
    ''' </summary>
    Public Property ToolStripDropDownBackground As System.Drawing.Color
        Get
            Return opct.clrToolStripDropDownBackground
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripDropDownBackground = value
        End Set
    End Property

    ''' <summary>
    ''' The tool strip gradient keeps three stops, unlike the two-stop panel gradients on either
    ''' side of it.
    ''' </summary>
    Public Property ToolStripGradientBegin As System.Drawing.Color
        Get
            Return opct.clrToolStripGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripGradientBegin = value
        End Set
    End Property

    Public Property ToolStripGradientEnd As System.Drawing.Color
        Get
            Return opct.clrToolStripGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripGradientEnd = value
        End Set
    End Property

    Public Property ToolStripGradientMiddle As System.Drawing.Color
        Get
            Return opct.clrToolStripGradientMiddle
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripGradientMiddle = value
        End Set
    End Property

    ''' <summary>
    ''' After a failed OpenStyle, these panel getters still return the values held before that call,
    ''' since opct was not replaced.
    ''' </summary>
    Public Property ToolStripPanelGradientBegin As System.Drawing.Color
        Get
            Return opct.clrToolStripPanelGradientBegin
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripPanelGradientBegin = value
        End Set
    End Property

    Public Property ToolStripPanelGradientEnd As System.Drawing.Color
        Get
            Return opct.clrToolStripPanelGradientEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
            opct.clrToolStripPanelGradientEnd = value
        End Set
    End Property

End Class
