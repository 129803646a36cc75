' Keeps the application's list of named colour gradients. The list is loaded lazily from an XML
' file in the user's application-data folder, or seeded with five built-in gradients, and the
' default-palette setting is made to name a palette that exists. Callers read the list through the
' SpectrumPalettes properties, which run Init on first access, and SavePalettes writes the same
' list back. Each SpectrumPalette pairs colours with positions by index, serializes its colours as
' ARGB integers through ColorString, and converts to a ColorBlend for drawing.
Imports System.Drawing

Module SpectrumPalettes
    Private Const DefaultPalette As String = "UV"

    ''' <summary>
    ''' Set only at the end of Init; until then, the first read of the list property triggers Init.
    ''' </summary>
    Private hasInited As Boolean = False

    ''' <summary>
    ''' Replaced by a new list when Init deserializes the file, so a reference taken before Init
    ''' runs no longer points at the live list.
    ''' </summary>
    Dim palettes As New List(Of SpectrumPalette)

    Public ReadOnly Property SpectrumPalettes() As List(Of SpectrumPalette)
        Get
            If hasInited = False Then Init()
            Return palettes
        End Get
    End Property

    ''' <summary>
    ''' Linear search by exact, case-sensitive name that returns the first match; throws
    ''' KeyNotFoundException when none matches.
    ''' </summary>
    Public ReadOnly Property SpectrumPalettes(ByVal name As String) As SpectrumPalette
        Get
            For Each p In SpectrumPalettes()
                If p.Name = name Then Return p
            Next
            Throw New KeyNotFoundException
        End Get
    End Property

    ''' <summary>
    ''' The index goes straight to the list, so an out-of-range index throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property SpectrumPalettes(ByVal index As Integer) As SpectrumPalette
        Get
            Return SpectrumPalettes()(index)
        End Get
    End Property

    ''' <summary>
    ''' Creates the application-data folder if it is missing, so both reading and writing can open
    ''' the file inside it.
    ''' </summary>
    Private ReadOnly Property PaletteFile As String
        Get
            If Not System.IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData) Then System.IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)
            Return System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "SpectrumPalettes.xml")
        End Get
    End Property

    ''' <summary>
    ''' FileMode.Create truncates any existing file, so the whole list is rewritten on each save.
    ''' </summary>
    Public Sub SavePalettes()
        Dim s As New System.Xml.Serialization.XmlSerializer(palettes.GetType)
        Using fs As New System.IO.FileStream(PaletteFile, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            s.Serialize(fs, palettes)
        End Using
    End Sub

    Public Sub AddDefaults()
        Dim wtb As New SpectrumPalette
        wtb.Colors.AddRange(New Color() {Color.White, Color.Black})
        wtb.Positions.AddRange(New Single() {0, 1})
        wtb.Name = "White to Black"

        Dim btw As New SpectrumPalette
        btw.Colors.AddRange(New Color() {Color.Black, Color.White})
        btw.Positions.AddRange(New Single() {0, 1})
        btw.Name = "Black to White"

        ' Init relies on this palette's name matching DefaultPalette when it resets the default
        ' setting.
        Dim uv As New SpectrumPalette
        uv.Colors.AddRange(New Color() {Color.Black, Color.Indigo, Color.OrangeRed, Color.White})
        uv.Positions.AddRange(New Single() {0, 0.1, 0.5, 1})
        uv.Name = DefaultPalette

        Dim fire As New SpectrumPalette
        fire.Colors.AddRange(New Color() {Color.Black, Color.DarkRed, Color.Orange, Color.Yellow, Color.White})
        fire.Positions.AddRange(New Single() {0, 0.1, 0.3, 0.5, 1})
        fire.Name = "Fire"

        Dim frost As New SpectrumPalette
        frost.Colors.AddRange(New Color() {Color.Black, Color.DarkBlue, Color.Blue, Color.Cyan, Color.White})
        frost.Positions.AddRange(New Single() {0, 0.1, 0.3, 0.5, 1})
        frost.Name = "Frost"

        ' Appends rather than replaces, so a second call adds another copy of all five palettes.
        palettes.AddRange(New SpectrumPalette() {wtb, btw, uv, fire, frost})
    End Sub

    Public Sub Init()
        If IO.File.Exists(PaletteFile) Then
            Dim s As New System.Xml.Serialization.XmlSerializer(palettes.GetType)
            Using fs As New System.IO.FileStream(PaletteFile, IO.FileMode.Open, IO.FileAccess.Read)
                Dim readerSettings As New System.Xml.XmlReaderSettings
                ' DTDs are rejected and no external resources are resolved while the file is read.
                readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                palettes = s.Deserialize(System.Xml.XmlReader.Create(fs, readerSettings))
            End Using
            ' A file that holds an empty list is treated like a missing file.
            If palettes.Count = 0 Then
                AddDefaults()
                My.Settings.DefaultSpectrumPalette = DefaultPalette
            End If
        Else
            AddDefaults()
            My.Settings.DefaultSpectrumPalette = DefaultPalette
        End If

        Dim s_hasDef As Boolean = False
        Dim s_hasUV As Boolean = False
        ' Checks whether the saved default name exists. Exit For stops the scan early, so s_hasUV
        ' is complete only when no match was found, which is the only case where it is read.
        For Each p In palettes
            If My.Settings.DefaultSpectrumPalette = p.Name Then
                s_hasDef = True
                Exit For
            ElseIf p.Name = DefaultPalette Then
                s_hasUV = True
            End If
        Next
        If Not s_hasDef Then
            ' If no "UV" palette exists, the built-in set is appended so that the reset default
            ' name can be found.
            If s_hasUV = False Then AddDefaults()
            My.Settings.DefaultSpectrumPalette = DefaultPalette
        End If

        hasInited = True
    End Sub

End Module

Public Class SpectrumPalette
    Implements ICloneable

    ''' <summary>
    ''' Colour values are not written directly; ColorString carries them in the XML as integers.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Colors As New List(Of Color)

    Public Positions As New List(Of Single)

    Public Name As String = "New Palette"

    ''' <summary>
    ''' Copies each element into new lists, so editing the clone's lists leaves the original
    ''' unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim p As New SpectrumPalette
        For Each c In Colors
            p.Colors.Add(c)
        Next
        For Each f As Single In Positions
            p.Positions.Add(f)
        Next
        p.Name = Name
        Return p
    End Function

    ''' <summary>
    ''' For example, White gives -1 and Black gives -16777216. The setter clears Colors and rebuilds
    ''' it from such values in order.
    ''' </summary>
    Public Property ColorString() As Integer()
        Get
            Dim res(Colors.Count - 1) As Integer
            For i As Integer = 0 To res.Length - 1
                res(i) = Colors(i).ToArgb
            Next
            Return res
        End Get
        Set(ByVal value As Integer())
            Colors.Clear()
            For i As Integer = 0 To value.Length - 1
                Colors.Add(Color.FromArgb(value(i)))
            Next
        End Set
    End Property

    Public Sub New()

    End Sub
    Public Sub New(ByVal name As String, ByVal colors As IEnumerable(Of Color), ByVal pos As IEnumerable(Of Single))
        Me.Name = name
        Me.Colors.AddRange(colors)
        Me.Positions.AddRange(pos)
    End Sub
    Public Sub New(ByVal name As String, ByVal blend As Drawing2D.ColorBlend)
        Me.Name = name
        Me.Colors.AddRange(blend.Colors)
        Me.Positions.AddRange(blend.Positions)
    End Sub


    ''' <summary>
    ''' ReDim to Count minus one gives arrays of exactly Count elements, or empty arrays when a list
    ''' is empty. The two lengths are not checked against each other.
    ''' </summary>
    Public Function ToColorBlend() As Drawing2D.ColorBlend
        Dim b As New Drawing2D.ColorBlend
        ReDim b.Colors(Me.Colors.Count - 1)
        ReDim b.Positions(Me.Positions.Count - 1)
        Me.Colors.CopyTo(b.Colors)
        Me.Positions.CopyTo(b.Positions)
        Return b
    End Function
End Class
