' Holds one library entry: a Part together with its author, comments, categories, key and default
' MIDI code. It saves as a zip package whose XML document part is found through a relationship
' with id ZMaestroPart, followed by whatever the part itself writes into the package. Loading
' tries the package form first and falls back to a bare XML file. A deferred load reads only the
' XML and leaves the part's package content until FinishLoad reopens the file by FileName.
Imports System.IO, System.IO.Packaging, System.Xml.Serialization
Namespace PartLibraries
<Serializable(), XmlTypeAttribute()>
Public Class Library
    Implements ICloneable, IPackageSerializable
    ''' <summary>
    ''' Fields other than the part are copied as references, but the part is cloned so both
    ''' libraries can edit their parts separately. The file name is left for Clone to set.
    ''' </summary>
    Protected Sub New(ByVal orig As Library)
        Me._author = orig._author
        Me._categories = orig._categories
        Me._comments = orig._comments
        Me._deferredLoad = orig._deferredLoad
        Me._key = orig._key
        Me._midicode = orig._midicode
        Me._package = orig._package
        If orig._part IsNot Nothing Then Me._part = CType(orig._part.Clone(), ZMaestro.DOM.Part)
    End Sub
    Private _part As DOM.Part
    Public Property Part As DOM.Part
        Get
            Return _part
        End Get
        Set(ByVal value As DOM.Part)
            _part = value
        End Set
    End Property
    Private _categories As Category
    Public Property Categories As Category
        Get
            Return _categories
        End Get
        Set(ByVal value As Category)
            _categories = value
        End Set
    End Property
    Private _author As String
    Public Property Author As String
        Get
            Return _author
        End Get
        Set(ByVal value As String)
            _author = value
        End Set
    End Property
    Private _comments As String
    Public Property Comments As String
        Get
            Return _comments
        End Get
        Set(ByVal value As String)
            _comments = value
        End Set
    End Property
    Private _package As String
    Public Property Package As String
        Get
            Return _package
        End Get
        Set(ByVal value As String)
            _package = value
        End Set
    End Property
    Private _midicode As Byte = 0
    Public Property DefaultMIDICode() As Byte
        Get
            Return _midicode
        End Get
        Set(ByVal value As Byte)
            _midicode = value
        End Set
    End Property
    Private _key As DOM.Key
    Public Property Key As DOM.Key
        Get
            Return _key
        End Get
        Set(ByVal value As DOM.Key)
            _key = value
        End Set
    End Property
    Private _fileName As String
    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim l As New Library(Me)
        l._fileName = Me._fileName
        Return l
    End Function
    Public Sub Save(ByVal shortName As String)
        ' The user folder is created if it is missing. FileMode.Create overwrites any existing
        ' file with the same short name, so Bass always becomes Bass.zmp in that folder.
        If Not IO.Directory.Exists(GetUserFolderPath()) Then IO.Directory.CreateDirectory(GetUserFolderPath())
        Using FS As Stream = New IO.FileStream(IO.Path.Combine(GetUserFolderPath(), shortName & ".zmp"), FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            ' FileName is set before writing, so it points at the new file even if saving then
            ' fails.
            Me._fileName = IO.Path.Combine(GetUserFolderPath(), shortName & ".zmp")
            SavePackage(FS)
        End Using
    End Sub

    ''' <summary>
    ''' Saving and loading use this one serializer, so both know the same part and format types.
    ''' </summary>
    Private Shared ReadOnly _serializer As New Xml.Serialization.XmlSerializer(GetType(Library), New Type() {GetType(DOM.AudioPart), GetType(DOM.MIDIPart), GetType(DOM.MIDIDrumPart), GetType(Codecs.WaveFormat), GetType(ZAudio.Wave.WaveFormat)})

    Public Sub SaveXML(s As Stream)
        _serializer.Serialize(s, Me)
    End Sub

    Public Sub SavePackage(s As Stream)
        Using pkg As ZipPackage = System.IO.Packaging.Package.Open(s, FileMode.Create)
            ' The XML document goes in first under ZMaestroPart.xml, compressed at the maximum
            ' level.
            Dim p As PackagePart = pkg.CreatePart(PackUriHelper.CreatePartUri(New Uri("ZMaestroPart.xml", UriKind.Relative)), Net.Mime.MediaTypeNames.Text.Xml, CompressionOption.Maximum)
            Using ps As Stream = p.GetStream(FileMode.Create, FileAccess.ReadWrite)
                SaveXML(ps)
            End Using
            ' The relationship id ZMaestroPart is what LoadPackage looks up to find this document
            ' again.
            pkg.CreateRelationship(p.Uri, TargetMode.Internal, "RootDocument", "ZMaestroPart")
            ' The part writes any extra content last, which requires Part to be set.
            SaveToPackage(pkg)
        End Using
    End Sub

    Public Shared Function Load(filename As String, deferred As Boolean) As Library
        Try
            ' Any failure opening or reading the package, including a file that is not a zip
            ' package, falls back to reading the file as plain XML. If that also fails, its
            ' exception reaches the caller.
            Return LoadPackage(filename, deferred)
        Catch ex As Exception
            Return LoadXML(filename)
        End Try
    End Function
    Public Shared Function LoadXML(ByVal fileName As String) As Library
        Dim l As Library
        Using FS As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            l = LoadXML(FS)
        End Using
        l._fileName = fileName
        Return l
    End Function
    Public Shared Function LoadXML(ByVal stream As IO.Stream) As Library
        Dim settings As New Xml.XmlReaderSettings()
        ' DTDs make the reader throw instead of being processed, and with no resolver set, no
        ' external resource is fetched.
        settings.DtdProcessing = Xml.DtdProcessing.Prohibit
        settings.XmlResolver = Nothing
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(stream, settings)
            Return CType(_serializer.Deserialize(reader), Library)
        End Using
    End Function
    Public Shared Function LoadPackage(fileName As String, deferred As Boolean) As Library
        Using pkg As Package = System.IO.Packaging.Package.Open(fileName, FileMode.Open, FileAccess.Read)
            Dim l_pkg As Library
            Dim docpart As PackagePart = pkg.GetPart(pkg.GetRelationship("ZMaestroPart").TargetUri)
            Using FS As Stream = docpart.GetStream()
                l_pkg = LoadXML(FS)
            End Using
            ' When deferred is set, only the XML is read, and the flag records that FinishLoad
            ' still has to run.
            If Not deferred Then
                l_pkg.LoadFromPackage(pkg)
            Else
                l_pkg._deferredLoad = True
            End If
            ' FileName is kept so FinishLoad can reopen the same package later.
            l_pkg._fileName = fileName
            Return l_pkg
        End Using
    End Function

    Public Sub LoadFromPackage(package As Package) Implements IPackageSerializable.LoadFromPackage
        Part.LoadFromPackage(package)
    End Sub
    Public Sub SaveToPackage(package As Package) Implements IPackageSerializable.SaveToPackage
        Part.SaveToPackage(package)
    End Sub

    Private _deferredLoad As Boolean = False
    Public ReadOnly Property DeferredLoad As Boolean
        Get
            Return _deferredLoad
        End Get
    End Property

    Public Sub FinishLoad()
        ' Does work only once after a deferred load and does nothing otherwise. It reopens the
        ' file by FileName, so the file must still exist at that path.
        If _deferredLoad = True Then
            Using pkg As Package = System.IO.Packaging.Package.Open(Me.FileName, FileMode.Open, FileAccess.Read)
                LoadFromPackage(pkg)
            End Using
            _deferredLoad = False
        End If
    End Sub
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create instances while reading.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
