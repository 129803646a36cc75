''' <summary>
''' A tool strip colour table whose colours are all settable: each clr field feeds the property of
''' the same name; a field left empty gives the standard colour.
''' </summary>
<Serializable()>
Public Class OpenProfessionalColorTable
    Inherits ProfessionalColorTable
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Supplies tool strip and menu colours that can each be overridden one at a time. A renderer
    ''' made by CreateRenderer asks this table for each colour through the overriding properties,
    ''' and each property returns its clr field unless that field is still Color.Empty, in which
    ''' case it returns the base ProfessionalColorTable value. All state lives in the public fields,
    ''' so settings code assigns them directly, and serialization writes and reads back those same
    ''' fields. Both serialization directions walk the public fields by reflection, so a new public
    ''' field is written and read without further code. RoundedEdges is the only field that is not a
    ''' colour; it is handed to the renderer when one is made.
    ''' </summary>
    Public RoundedEdges As Boolean = True
    ''' <summary>
    ''' Every colour field starts as Color.Empty, the default of the Color structure, so a new table
    ''' returns exactly the base colours until a field is assigned; assigning Color.Empty again
    ''' restores the standard colour for that property.
    ''' </summary>
    Public clrButtonCheckedGradientBegin As Color
    Public clrButtonCheckedGradientEnd As Color
    Public clrButtonCheckedGradientMiddle As Color
    Public clrButtonCheckedHighlight As Color
    Public clrButtonCheckedHighlightBorder As Color
    Public clrButtonPressedBorder As Color
    Public clrButtonPressedGradientBegin As Color
    Public clrButtonPressedGradientEnd As Color
    Public clrButtonPressedGradientMiddle As Color
    Public clrButtonPressedHighlight As Color
    Public clrButtonPressedHighlightBorder As Color
    Public clrButtonSelectedBorder As Color
    Public clrButtonSelectedGradientBegin As Color
    Public clrButtonSelectedGradientEnd As Color
    Public clrButtonSelectedGradientMiddle As Color
    Public clrButtonSelectedHighlight As Color
    Public clrButtonSelectedHighlightBorder As Color
    Public clrCheckBackground As Color
    Public clrCheckPressedBackground As Color
    Public clrCheckSelectedBackground As Color
    Public clrGripDark As Color
    Public clrGripLight As Color
    Public clrImageMarginGradientBegin As Color
    Public clrImageMarginGradientEnd As Color
    Public clrImageMarginGradientMiddle As Color
    Public clrImageMarginRevealedGradientBegin As Color
    Public clrImageMarginRevealedGradientEnd As Color
    Public clrImageMarginRevealedGradientMiddle As Color
    Public clrMenuBorder As Color
    Public clrMenuItemBorder As Color
    Public clrMenuItemPressedGradientBegin As Color
    Public clrMenuItemPressedGradientEnd As Color
    Public clrMenuItemPressedGradientMiddle As Color
    Public clrMenuItemSelected As Color
    Public clrMenuItemSelectedGradientBegin As Color
    Public clrMenuItemSelectedGradientEnd As Color
    Public clrMenuStripGradientBegin As Color
    Public clrMenuStripGradientEnd As Color
    Public clrOverflowButtonGradientBegin As Color
    Public clrOverflowButtonGradientEnd As Color
    Public clrOverflowButtonGradientMiddle As Color
    Public clrRaftingContainerGradientBegin As Color
    Public clrRaftingContainerGradientEnd As Color
    Public clrSeparatorDark As Color
    Public clrSeparatorLight As Color
    Public clrStatusStripGradientBegin As Color
    Public clrStatusStripGradientEnd As Color
    Public clrToolStripBorder As Color
    Public clrToolStripContentPanelGradientBegin As Color
    Public clrToolStripContentPanelGradientEnd As Color
    Public clrToolStripDropDownBackground As Color
    Public clrToolStripGradientBegin As Color
    Public clrToolStripGradientEnd As Color
    Public clrToolStripGradientMiddle As Color
    Public clrToolStripPanelGradientBegin As Color
    Public clrToolStripPanelGradientEnd As Color

    ''' <summary>
    ''' This constructor is needed because the serialization constructor would otherwise be the only
    ''' one; it leaves RoundedEdges True and every colour empty.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The base table is not serializable, so the fields are written and read by name.
    ''' </summary>
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' GetFields() without binding flags returns only public instance fields, so RoundedEdges
        ' and every clr field are read and private fields would be skipped;
        ' GetType(OpenProfessionalColorTable), not Me.GetType(), means public fields added by a
        ' subclass are neither read here nor written by GetObjectData.
        For Each f As Reflection.FieldInfo In GetType(OpenProfessionalColorTable).GetFields()
            ' Values are looked up by name, so the order GetFields returns does not matter; every
            ' current public field must have an entry of that name in the data, or GetValue throws
            ' a SerializationException and the object is not built.
            f.SetValue(Me, info.GetValue(f.Name, f.FieldType))
        Next
    End Sub

    ''' <summary>
    ''' The formatter calls this method when writing; it must walk the same field list as the
    ''' protected constructor for a written table to read back.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        For Each f As Reflection.FieldInfo In GetType(OpenProfessionalColorTable).GetFields()
            ' Each value is stored with the field's declared type, so a Color comes back as a
            ' Color, and an empty colour comes back empty and keeps its fallback after a round
            ' trip.
            info.AddValue(f.Name, f.GetValue(Me), f.FieldType)
        Next
    End Sub

    ''' <summary>
    ''' A renderer that draws with this table.
    ''' </summary>
    Public Function CreateRenderer() As ToolStripProfessionalRenderer
        ' The renderer is given this table and draws with the overriding properties below;
        ' RoundedEdges is a Boolean copied at this moment, so changing the field later affects
        ' only renderers made afterwards.
        Return New ToolStripProfessionalRenderer(Me) With {.RoundedEdges = RoundedEdges}
    End Function

    ''' <summary>
    ''' Every property below keeps one rule: the matching clr field wins unless IsEmpty is true.
    ''' IsEmpty is true only for Color.Empty, not for black or transparent, so
    ''' clrButtonCheckedGradientBegin = Color.FromArgb(0, 0, 0, 0) is returned as a fully
    ''' transparent colour rather than replaced by the standard one.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
        Get
            Return If(clrButtonCheckedGradientBegin.IsEmpty, MyBase.ButtonCheckedGradientBegin, clrButtonCheckedGradientBegin)
        End Get
    End Property

    ''' <summary>
    ''' Begin, Middle and End fall back one by one; with only clrButtonCheckedGradientBegin set to
    ''' red, this property returns the base end colour, so the renderer gets one custom and one
    ''' standard gradient colour.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
        Get
            Return If(clrButtonCheckedGradientEnd.IsEmpty, MyBase.ButtonCheckedGradientEnd, clrButtonCheckedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
        Get
            Return If(clrButtonCheckedGradientMiddle.IsEmpty, MyBase.ButtonCheckedGradientMiddle, clrButtonCheckedGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' Highlight and HighlightBorder are separate fields, so a theme must set both to change both;
    ''' setting one leaves the other at the base value.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedHighlight As Color
        Get
            Return If(clrButtonCheckedHighlight.IsEmpty, MyBase.ButtonCheckedHighlight, clrButtonCheckedHighlight)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder As Color
        Get
            Return If(clrButtonCheckedHighlightBorder.IsEmpty, MyBase.ButtonCheckedHighlightBorder, clrButtonCheckedHighlightBorder)
        End Get
    End Property

    ''' <summary>
    ''' The fallback is read from MyBase on every call rather than stored, so an empty field follows
    ''' whatever the base table returns at that moment, while a set field stays fixed.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedBorder As Color
        Get
            Return If(clrButtonPressedBorder.IsEmpty, MyBase.ButtonPressedBorder, clrButtonPressedBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
        Get
            Return If(clrButtonPressedGradientBegin.IsEmpty, MyBase.ButtonPressedGradientBegin, clrButtonPressedGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
        Get
            Return If(clrButtonPressedGradientEnd.IsEmpty, MyBase.ButtonPressedGradientEnd, clrButtonPressedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
        Get
            Return If(clrButtonPressedGradientMiddle.IsEmpty, MyBase.ButtonPressedGradientMiddle, clrButtonPressedGradientMiddle)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight As Color
        Get
            Return If(clrButtonPressedHighlight.IsEmpty, MyBase.ButtonPressedHighlight, clrButtonPressedHighlight)
        End Get
    End Property

    ''' <summary>
    ''' Pressed, Selected and Checked colours are independent. A table that sets only the Selected
    ''' fields still returns the standard values from every Pressed property.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedHighlightBorder As Color
        Get
            Return If(clrButtonPressedHighlightBorder.IsEmpty, MyBase.ButtonPressedHighlightBorder, clrButtonPressedHighlightBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder As Color
        Get
            Return If(clrButtonSelectedBorder.IsEmpty, MyBase.ButtonSelectedBorder, clrButtonSelectedBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
        Get
            Return If(clrButtonSelectedGradientBegin.IsEmpty, MyBase.ButtonSelectedGradientBegin, clrButtonSelectedGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
        Get
            Return If(clrButtonSelectedGradientEnd.IsEmpty, MyBase.ButtonSelectedGradientEnd, clrButtonSelectedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
        Get
            Return If(clrButtonSelectedGradientMiddle.IsEmpty, MyBase.ButtonSelectedGradientMiddle, clrButtonSelectedGradientMiddle)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
        Get
            Return If(clrButtonSelectedHighlight.IsEmpty, MyBase.ButtonSelectedHighlight, clrButtonSelectedHighlight)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder As Color
        Get
            Return If(clrButtonSelectedHighlightBorder.IsEmpty, MyBase.ButtonSelectedHighlightBorder, clrButtonSelectedHighlightBorder)
        End Get
    End Property

    ''' <summary>
    ''' The three check background properties share no fallback with one another: an empty
    ''' clrCheckPressedBackground gives the base pressed colour, not the value of
    ''' clrCheckBackground.
    ''' </summary>
    Public Overrides ReadOnly Property CheckBackground As Color
        Get
            Return If(clrCheckBackground.IsEmpty, MyBase.CheckBackground, clrCheckBackground)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckPressedBackground As Color
        Get
            Return If(clrCheckPressedBackground.IsEmpty, MyBase.CheckPressedBackground, clrCheckPressedBackground)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground As Color
        Get
            Return If(clrCheckSelectedBackground.IsEmpty, MyBase.CheckSelectedBackground, clrCheckSelectedBackground)
        End Get
    End Property

    ''' <summary>
    ''' Dark and light fall back separately; with clrGripDark = Color.Black and clrGripLight empty,
    ''' GripDark returns black while GripLight returns the base light colour.
    ''' </summary>
    Public Overrides ReadOnly Property GripDark As Color
        Get
            Return If(clrGripDark.IsEmpty, MyBase.GripDark, clrGripDark)
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight As Color
        Get
            Return If(clrGripLight.IsEmpty, MyBase.GripLight, clrGripLight)
        End Get
    End Property

    ''' <summary>
    ''' The image margin colours use the same Begin, Middle, End rule as the button gradients, each
    ''' field checked on its own.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            Return If(clrImageMarginGradientBegin.IsEmpty, MyBase.ImageMarginGradientBegin, clrImageMarginGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return If(clrImageMarginGradientEnd.IsEmpty, MyBase.ImageMarginGradientEnd, clrImageMarginGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return If(clrImageMarginGradientMiddle.IsEmpty, MyBase.ImageMarginGradientMiddle, clrImageMarginGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' The Revealed colours are separate fields from the plain ImageMargin ones, so setting
    ''' clrImageMarginGradientBegin leaves ImageMarginRevealedGradientBegin at its base value.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin As Color
        Get
            Return If(clrImageMarginRevealedGradientBegin.IsEmpty, MyBase.ImageMarginRevealedGradientBegin, clrImageMarginRevealedGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd As Color
        Get
            Return If(clrImageMarginRevealedGradientEnd.IsEmpty, MyBase.ImageMarginRevealedGradientEnd, clrImageMarginRevealedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle As Color
        Get
            Return If(clrImageMarginRevealedGradientMiddle.IsEmpty, MyBase.ImageMarginRevealedGradientMiddle, clrImageMarginRevealedGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' MenuBorder and MenuItemBorder come from two different fields, so changing one border colour
    ''' does not carry over to the other.
    ''' </summary>
    Public Overrides ReadOnly Property MenuBorder As Color
        Get
            Return If(clrMenuBorder.IsEmpty, MyBase.MenuBorder, clrMenuBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder As Color
        Get
            Return If(clrMenuItemBorder.IsEmpty, MyBase.MenuItemBorder, clrMenuItemBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
        Get
            Return If(clrMenuItemPressedGradientBegin.IsEmpty, MyBase.MenuItemPressedGradientBegin, clrMenuItemPressedGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
        Get
            Return If(clrMenuItemPressedGradientEnd.IsEmpty, MyBase.MenuItemPressedGradientEnd, clrMenuItemPressedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle As Color
        Get
            Return If(clrMenuItemPressedGradientMiddle.IsEmpty, MyBase.MenuItemPressedGradientMiddle, clrMenuItemPressedGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' MenuItemSelected is a single colour with its own field, apart from the
    ''' MenuItemSelectedGradient pair; setting only the gradient pair leaves this property at the
    ''' base colour.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected As Color
        Get
            Return If(clrMenuItemSelected.IsEmpty, MyBase.MenuItemSelected, clrMenuItemSelected)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
        Get
            Return If(clrMenuItemSelectedGradientBegin.IsEmpty, MyBase.MenuItemSelectedGradientBegin, clrMenuItemSelectedGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
        Get
            Return If(clrMenuItemSelectedGradientEnd.IsEmpty, MyBase.MenuItemSelectedGradientEnd, clrMenuItemSelectedGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientBegin As Color
        Get
            Return If(clrMenuStripGradientBegin.IsEmpty, MyBase.MenuStripGradientBegin, clrMenuStripGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd As Color
        Get
            Return If(clrMenuStripGradientEnd.IsEmpty, MyBase.MenuStripGradientEnd, clrMenuStripGradientEnd)
        End Get
    End Property

    ''' <summary>
    ''' The overflow button trio follows the same per-field rule, so a partial set mixes custom and
    ''' standard colours exactly as the button gradients do.
    ''' </summary>
    Public Overrides ReadOnly Property OverflowButtonGradientBegin As Color
        Get
            Return If(clrOverflowButtonGradientBegin.IsEmpty, MyBase.OverflowButtonGradientBegin, clrOverflowButtonGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd As Color
        Get
            Return If(clrOverflowButtonGradientEnd.IsEmpty, MyBase.OverflowButtonGradientEnd, clrOverflowButtonGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle As Color
        Get
            Return If(clrOverflowButtonGradientMiddle.IsEmpty, MyBase.OverflowButtonGradientMiddle, clrOverflowButtonGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' The rafting container pair has no Middle field; only Begin and End can be overridden here.
    ''' </summary>
    Public Overrides ReadOnly Property RaftingContainerGradientBegin As Color
        Get
            Return If(clrRaftingContainerGradientBegin.IsEmpty, MyBase.RaftingContainerGradientBegin, clrRaftingContainerGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd As Color
        Get
            Return If(clrRaftingContainerGradientEnd.IsEmpty, MyBase.RaftingContainerGradientEnd, clrRaftingContainerGradientEnd)
        End Get
    End Property

    ''' <summary>
    ''' SeparatorDark and SeparatorLight fall back independently, like the grip pair.
    ''' </summary>
    Public Overrides ReadOnly Property SeparatorDark As Color
        Get
            Return If(clrSeparatorDark.IsEmpty, MyBase.SeparatorDark, clrSeparatorDark)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight As Color
        Get
            Return If(clrSeparatorLight.IsEmpty, MyBase.SeparatorLight, clrSeparatorLight)
        End Get
    End Property

    ''' <summary>
    ''' The status strip pair is checked field by field; one set colour and one empty colour give
    ''' one custom end and one standard end.
    ''' </summary>
    Public Overrides ReadOnly Property StatusStripGradientBegin As Color
        Get
            Return If(clrStatusStripGradientBegin.IsEmpty, MyBase.StatusStripGradientBegin, clrStatusStripGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd As Color
        Get
            Return If(clrStatusStripGradientEnd.IsEmpty, MyBase.StatusStripGradientEnd, clrStatusStripGradientEnd)
        End Get
    End Property

    ''' <summary>
    ''' ToolStripBorder has its own field, independent of MenuBorder and the button border colours.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder As Color
        Get
            Return If(clrToolStripBorder.IsEmpty, MyBase.ToolStripBorder, clrToolStripBorder)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin As Color
        Get
            Return If(clrToolStripContentPanelGradientBegin.IsEmpty, MyBase.ToolStripContentPanelGradientBegin, clrToolStripContentPanelGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd As Color
        Get
            Return If(clrToolStripContentPanelGradientEnd.IsEmpty, MyBase.ToolStripContentPanelGradientEnd, clrToolStripContentPanelGradientEnd)
        End Get
    End Property

    ''' <summary>
    ''' The drop-down background is a single colour, not a gradient, so one field covers it.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            Return If(clrToolStripDropDownBackground.IsEmpty, MyBase.ToolStripDropDownBackground, clrToolStripDropDownBackground)
        End Get
    End Property

    ''' <summary>
    ''' The tool strip trio reads clrToolStripGradientBegin, Middle and End one by one; none of them
    ''' borrows a value from the MenuStrip or panel fields.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin As Color
        Get
            Return If(clrToolStripGradientBegin.IsEmpty, MyBase.ToolStripGradientBegin, clrToolStripGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd As Color
        Get
            Return If(clrToolStripGradientEnd.IsEmpty, MyBase.ToolStripGradientEnd, clrToolStripGradientEnd)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
        Get
            Return If(clrToolStripGradientMiddle.IsEmpty, MyBase.ToolStripGradientMiddle, clrToolStripGradientMiddle)
        End Get
    End Property

    ''' <summary>
    ''' The panel and content panel pairs are kept apart, so setting clrToolStripPanelGradientBegin
    ''' leaves ToolStripContentPanelGradientBegin at its base value.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripPanelGradientBegin As Color
        Get
            Return If(clrToolStripPanelGradientBegin.IsEmpty, MyBase.ToolStripPanelGradientBegin, clrToolStripPanelGradientBegin)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd As Color
        Get
            ' Like every property here, this one only reads its field and MyBase and writes
            ' nothing, so asking for colours never changes the table's state.
            Return If(clrToolStripPanelGradientEnd.IsEmpty, MyBase.ToolStripPanelGradientEnd, clrToolStripPanelGradientEnd)
        End Get
    End Property

End Class
