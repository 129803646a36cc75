Imports System.IO
Imports System.Runtime.Serialization
Imports ZMaestro.AudioEffects

Namespace DOM

    ''' <summary>
    ''' Provides an object structure to create a collection of audio or MIDI tracks, note events, parts, and allows for configuration of volume and pan timelines.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Project
        Implements ICloneable, IPackageSerializable

        Public Const FileExtension As String = "zmm"

        ''' <summary>
        ''' Gets the list of tracks in this project.
        ''' </summary>
        ''' <value>The list of tracks in this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArray(), _
         System.Xml.Serialization.XmlArrayItem(GetType(MIDITrack)), _
         System.Xml.Serialization.XmlArrayItem(GetType(MIDIDrumTrack)), _
         System.Xml.Serialization.XmlArrayItem(GetType(AudioTrack))> _
        Public ReadOnly Property Tracks() As System.Collections.ObjectModel.Collection(Of Track)
            Get
                Return _tracks
            End Get
        End Property
        Private ReadOnly _tracks As New System.Collections.ObjectModel.Collection(Of Track)

        ''' <summary>
        ''' Gets or sets the name of this project.
        ''' </summary>
        ''' <value>The name of this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property
        Private _name As String

        ''' <summary>
        ''' Gets or sets the author of this project.
        ''' </summary>
        ''' <value>The author of this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Author() As String
            Get
                Return _author
            End Get
            Set(ByVal value As String)
                _author = value
            End Set
        End Property
        Private _author As String

        ''' <summary>
        ''' Gets or sets comments about this project.
        ''' </summary>
        ''' <value>Comments about this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Comments() As String
            Get
                Return _comments
            End Get
            Set(ByVal value As String)
                _comments = value
            End Set
        End Property
        Private _comments As String

        ''' <summary>
        ''' Gets or sets the tempo of this project (in BPM).
        ''' </summary>
        ''' <value>The tempo of this project (in BPM).</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Tempo() As Integer
            Get
                Return _tempo
            End Get
            Set(ByVal value As Integer)
                If _tempo = value OrElse value <= 0 Then Exit Property
                For Each trk In Tracks
                    If trk.Type = TrackPartType.Audio Then
                        For Each ap As AudioPart In trk.Parts
                            ap.CurrentTempo = value
                        Next
                    End If
                Next
                _tempo = value
            End Set
        End Property
        Private _tempo As Integer = 120

        ''' <summary>
        ''' Gets or sets the key of this project.
        ''' </summary>
        ''' <value>The key of this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Key() As Key
            Get
                Return _key
            End Get
            Set(ByVal value As Key)
                _key = value
            End Set
        End Property
        Private _key As Key = Key.C

        ''' <summary>
        ''' The start of the loop with respect to the start of the project
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property LoopStart() As Double
            Get
                Return _loopStart
            End Get
            Set(ByVal value As Double)
                _loopStart = value
            End Set
        End Property
        Private _loopStart As Double

        ''' <summary>
        ''' The length of the loop
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property LoopLength() As Double
            Get
                Return _loopLength
            End Get
            Set(ByVal value As Double)
                _loopLength = value
            End Set
        End Property
        Private _loopLength As Double = 1

        ''' <summary>
        ''' Whether or not looping is enabled
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property LoopEnabled() As Boolean
            Get
                Return _loopEnabled
            End Get
            Set(ByVal value As Boolean)
                _loopEnabled = value
            End Set
        End Property
        Private _loopEnabled As Boolean

        ''' <summary>
        ''' Gets or sets the version of ZMaestro
        ''' </summary>
        ''' <value>The version of ZMaestro</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property Version() As Integer
            Get
                Dim v = My.Application.Info.Version
                Return v.Major * 100 + v.Minor
            End Get
            Set(ByVal value As Integer)
                _origVersion = value
            End Set
        End Property
        Private _origVersion As Integer

        ''' <summary>
        ''' Gets the original version of ZMaestro this project was created with.
        ''' </summary>
        ''' <value>An <see cref="Integer" /> of the version.</value>
        ''' <remarks></remarks>
        Public ReadOnly Property OriginalVersion() As Integer
            Get
                Return _origVersion
            End Get
        End Property

        ''' <summary>
        ''' Gets a list of SoundFonts to use with MIDI tracks
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArray(), _
         System.Xml.Serialization.XmlArrayItem(GetType(String))> _
        Public ReadOnly Property SoundFonts() As System.Collections.Specialized.StringCollection
            Get
                Return _soundFonts
            End Get
        End Property
        Private ReadOnly _soundFonts As New System.Collections.Specialized.StringCollection

        ''' <summary>
        ''' Gets the volume timeline.
        ''' </summary>
        ''' <value>The volume timeline.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArray()> _
        Public ReadOnly Property VolumeTimeline() As Timeline
            Get
                Return _volTimeline
            End Get
        End Property
        Private _volTimeline As New Timeline

        ''' <summary>
        ''' Gets or sets whether or not to use the volume event.
        ''' </summary>
        ''' <value>Whether or not to use the volume event.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property UseVolumeTimeline() As Boolean
            Get
                Return _useVolumeTimeline
            End Get
            Set(ByVal value As Boolean)
                _useVolumeTimeline = value
            End Set
        End Property
        Private _useVolumeTimeline As Boolean

        ''' <summary>
        ''' Gets the pan timeline.
        ''' </summary>
        ''' <value>The pan timeline.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlArray()> _
        Public ReadOnly Property PanTimeline() As Timeline
            Get
                Return _panTimeline
            End Get
        End Property
        Private _panTimeline As New Timeline

        ''' <summary>
        ''' Gets or sets whether or not to use the pan event.
        ''' </summary>
        ''' <value>Whether or not to use the pan event.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlAttribute()> _
        Public Property UsePanTimeline() As Boolean
            Get
                Return _usePanTimeline
            End Get
            Set(ByVal value As Boolean)
                _usePanTimeline = value
            End Set
        End Property
        Private _usePanTimeline As Boolean

        ''' <summary>
        ''' Gets the runtime data of this project.
        ''' </summary>
        ''' <value>The runtime data of this project.</value>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Selection() As RuntimeData
            Get
                Return _runtime
            End Get
        End Property
        Private _runtime As New RuntimeData

        Public Function GetTimelines() As IEnumerable(Of TimelineInfo)
            Return New TimelineInfo() _
            { _
                New TimelineInfo(VolumeTimeline, UseVolumeTimeline, "Master Volume", TimelineType.Volume), _
                New TimelineInfo(PanTimeline, UsePanTimeline, "Master Pan", TimelineType.Pan) _
            }
        End Function

        Public Overridable Function GetOpenTimeline() As TimelineInfo
            If Selection.TimelineOpen = TimelineType.None Then Return Nothing
            Return GetTimelines.Where(Function(ti) ti.Type = Selection.TimelineOpen).First
        End Function

        ''' <summary>
        ''' Creates a deep copy of this project.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim p = New Project
            p.Name = Name
            p.Author = Author
            p.Comments = Comments
            p.Key = Key
            p.LoopEnabled = LoopEnabled
            p.LoopLength = LoopLength
            p.LoopStart = LoopStart
            Dim sf(SoundFonts.Count - 1) As String
            SoundFonts.CopyTo(sf, 0)
            p.SoundFonts.AddRange(sf)
            p.Tempo = Tempo
            p.Version = Version
            p._volTimeline = DirectCast(_volTimeline.Clone(), Timeline)
            p._panTimeline = DirectCast(_panTimeline.Clone(), Timeline)
            p.UseVolumeTimeline = UseVolumeTimeline
            p.UsePanTimeline = UsePanTimeline
            For Each tr In Tracks
                p.Tracks.Add(DirectCast(tr.Clone, Track))
            Next
            Return p
        End Function

#Region "Serialization"

        ''' <summary>
        ''' Serializes the project file as a compressed binary format.
        ''' </summary>
        ''' <param name="filename">The file to save to.</param>
        ''' <remarks></remarks>
        Public Overloads Sub SaveBinary(ByVal filename As String)
            Using Stream As Stream = New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.None)
                SaveBinary(Stream)
            End Using
        End Sub

        ''' <summary>
        ''' Serializes the project file as a compressed binary format.
        ''' </summary>
        ''' <param name="s">The stream to write the binary data to.</param>
        ''' <remarks></remarks>
        Public Overloads Sub SaveBinary(ByVal s As Stream)
            Dim f As IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Serialize(s, Me)
        End Sub

        ''' <summary>
        ''' Deserializes the project file from a compressed binary format.
        ''' </summary>
        ''' <param name="filename">The file to load from.</param>
        ''' <returns>A deserialized project.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function OpenBinary(ByVal filename As String) As Project
            Using Stream As Stream = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                Return OpenBinary(Stream)
            End Using
        End Function

        ''' <summary>
        ''' Deserializes the project file from a compressed binary format.
        ''' </summary>
        ''' <param name="s">The stream to read the binary data from.</param>
        ''' <returns>A deserialized project.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function OpenBinary(ByVal s As Stream) As Project
            Dim f As IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' Only the types a project is made of are read. A file naming any other is refused.
            f.Binder = New Core.KnownTypesBinder(GetType(Project).Assembly, GetType(ArrayList), GetType(List(Of )), GetType(Queue(Of )), GetType(System.Collections.ObjectModel.Collection(Of )), GetType(System.Collections.Specialized.StringCollection), GetType(Drawing.Rectangle), GetType(Guid), GetType(Nullable(Of )), GetType(WeakReference))
            OpenBinary = DirectCast(f.Deserialize(s), Project)
        End Function

        ''' <summary>
        ''' Serializes the project file as a compressed XML text stream.
        ''' </summary>
        ''' <param name="filename">The file to save to.</param>
        ''' <param name="compress">A <see cref="Boolean"/> whether or not to compress the output.</param>
        ''' <remarks></remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")> _
        Public Overloads Sub SaveXML(ByVal filename As String, Optional ByVal compress As Boolean = True)
            Dim s As Stream = New FileStream(filename, FileMode.Create, FileAccess.Write)
            SaveXML(s, True, compress)
        End Sub

        ''' <summary>
        ''' Serializes the project file as a compressed XML text stream.
        ''' </summary>
        ''' <param name="s">The stream to write to.</param>
        ''' <param name="close">Whether or not to close the stream after the save operation has completed.</param>
        ''' <param name="compress">A <see cref="Boolean"/> whether or not to compress the output.</param>
        ''' <remarks></remarks>
        Public Overloads Sub SaveXML(ByVal s As Stream, Optional ByVal close As Boolean = True, Optional ByVal compress As Boolean = True)
            If compress Then
                Dim f As New System.Xml.Serialization.XmlSerializer(GetType(Project), GetExtraTypes)
                Dim gz As New System.IO.Compression.GZipStream(s, System.IO.Compression.CompressionMode.Compress, Not close)
                f.Serialize(gz, Me)
                gz.Close()
                If close Then s.Close()
            Else
                Dim f As New System.Xml.Serialization.XmlSerializer(GetType(Project), GetExtraTypes)
                f.Serialize(s, Me)
                If close Then s.Close()
            End If
        End Sub

        ''' <summary>
        ''' We need to gather all the <see cref="System.Type">types</see> that implement
        ''' <see cref="AudioEffect" /> so serialization works properly.
        ''' </summary>
        ''' <returns>An array of <see cref="System.Type">types</see>.</returns>
        ''' <remarks>This really ugly code shouldn't be called very often
        ''' so performance shouldn't be too much of an issue.</remarks>
        Private Shared Function GetExtraTypes() As Type()
            Dim l As New List(Of Type)
            For Each asm In AppDomain.CurrentDomain.GetAssemblies
                For Each typ In asm.GetTypes
                    If GetType(AudioEffect).IsAssignableFrom(typ) Then
                        l.Add(typ)
                    End If
                Next
            Next
            l.Add(GetType(ZAudio.Wave.WaveFormat))
            Return l.ToArray
        End Function

        ''' <summary>
        ''' Deserializes the project file from a compressed XML text stream.
        ''' </summary>
        ''' <param name="filename">The file to save to.</param>
        ''' <returns>A deserialized project.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function OpenXML(ByVal filename As String, _
                                                 Optional ByVal compress As Boolean = True) As Project

            Dim s As Stream = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return OpenXML(s, True, compress)
        End Function

        ''' <summary>
        ''' Deserializes the project file from a compressed XML text stream.
        ''' </summary>
        ''' <param name="s">The stream to write to.</param>
        ''' <param name="close">Whether or not to close the stream after the save operation has completed.</param>
        ''' <param name="compress">A <see cref="Boolean"/> whether or not to compress the output.</param>
        ''' <returns>A deserialized project.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function OpenXML(ByVal s As Stream, _
                                                 Optional ByVal close As Boolean = True, _
                                                 Optional ByVal compress As Boolean = True) As Project
            Dim p As Project = Nothing
            Try
                Dim r As System.IO.StreamReader = Nothing
                Dim f As New System.Xml.Serialization.XmlSerializer(GetType(Project), GetExtraTypes)
                If compress Then
                    Dim gz As New System.IO.Compression.GZipStream(s, System.IO.Compression.CompressionMode.Decompress)
                    r = New System.IO.StreamReader(gz)
                Else
                    r = New System.IO.StreamReader(s)
                End If

                r = PreUpdateFile(r)
                p = DirectCast(f.Deserialize(r), Project)
                PostUpdateFile(p)
                For Each trk In p.Tracks
                    If trk.Type = TrackPartType.Audio Then
                        For Each ap As AudioPart In trk.Parts
                            If Not ap.OneShot Then ap.ReRenderAudio()
                        Next
                    End If
                Next
            Finally
                If close Then s.Close()
            End Try
            Return p
        End Function

        ''' <summary>
        ''' Updates old data files to be compatible with the current version.
        ''' </summary>
        ''' <param name="doc">A <see cref="StreamReader"/> that reads the current file.</param>
        ''' <returns>A <see cref="StreamReader"/> that reads the updated file.</returns>
        ''' <remarks></remarks>
        Private Shared Function PreUpdateFile(ByVal doc As System.IO.StreamReader) As System.IO.StreamReader
            Dim line As String
            Dim s As New System.IO.FileStream(My.Computer.FileSystem.GetTempFileName, System.IO.FileMode.Create, IO.FileAccess.ReadWrite)
            Dim w As New System.IO.StreamWriter(s)
            Do
                line = doc.ReadLine
                Dim iLast As Integer = -1
                If line.IndexOf("<MIDIDrumTrack ", iLast + 1) >= 0 Then
                    iLast = line.IndexOf("<MIDIDrumTrack ", iLast + 1)
                    Dim iStart = iLast
                    Dim iEnd = line.IndexOf(">", iStart)
                    Dim iInstr = line.IndexOf("InstrumentCode=""", iStart, iEnd - iStart)
                    Dim iInstr2 = line.IndexOf("InstrumentCode=""", iInstr + 1, iEnd - iInstr - 1)
                    If iInstr2 <> -1 AndAlso iInstr <> -1 Then
                        line = line.Remove(iInstr2, line.IndexOf("""", iInstr2 + "InstrumentCode=""".Length) - iInstr2 + 1)
                    End If
                End If
                w.WriteLine(line)
            Loop Until doc.EndOfStream
            w.Flush()
            s.Position = 0
            Return New System.IO.StreamReader(s)
        End Function

        ''' <summary>
        ''' Updates old data files to be compatible with the current version.
        ''' </summary>
        ''' <param name="p"></param>
        ''' <remarks></remarks>
        Private Shared Sub PostUpdateFile(ByVal p As Project)
            'Update projects older than 1.1
            If p.OriginalVersion < 101 Then
                For Each t In p.Tracks
                    If t.Type = TrackPartType.Audio Then
                        For Each e In CType(t, AudioTrack).LiveEffects
                            If TypeOf e Is Echo Then
                                CType(e, Echo).Decay = AudioVisualization.FactorToDecibel(CType(e, Echo).Decay)
                            ElseIf TypeOf e Is Chorus Then
                                CType(e, Chorus).Decay = AudioVisualization.FactorToDecibel(CType(e, Chorus).Decay)
                            End If
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Serializes the project file as an OpenPackaging-compliant ZIP file.
        ''' </summary>
        ''' <param name="filename">The file to save to.</param>
        ''' <remarks></remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")> _
        Public Overloads Sub SavePackage(ByVal filename As String)
            Using f As New System.IO.FileStream(filename, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                SavePackage(f)
            End Using
        End Sub

        ''' <summary>
        ''' Serializes the project file as an OpenPackaging-compliant ZIP file.
        ''' </summary>
        ''' <param name="stream">The stream to write to.</param>
        ''' <remarks></remarks>
        Public Overloads Sub SavePackage(ByVal stream As System.IO.Stream)
            Using p = CType(System.IO.Packaging.Package.Open(stream, System.IO.FileMode.Create), System.IO.Packaging.ZipPackage)
                'XmlDoc
                Dim docPart = p.CreatePart(System.IO.Packaging.PackUriHelper.CreatePartUri(New Uri("ZMaestroProject.xml", UriKind.Relative)), _
                                       System.Net.Mime.MediaTypeNames.Text.Xml, System.IO.Packaging.CompressionOption.Maximum)
                Using ds = docPart.GetStream(IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                    SaveXML(ds, False, False)
                End Using
                p.CreateRelationship(docPart.Uri, System.IO.Packaging.TargetMode.Internal, "RootDocument", "ZMaestroProject")

                SaveToPackage(p)
            End Using
        End Sub

        ''' <summary>
        ''' Deserializes the project file from an OpenPackaging-compliant ZIP file.
        ''' </summary>
        ''' <param name="filename">The file to load from.</param>
        ''' <returns>A deserialized <see cref="Project" />.</returns>
        ''' <remarks></remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")> _
        Public Overloads Shared Function OpenPackage(ByVal filename As String) As Project
            Using f As New System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Return OpenPackage(f)
            End Using
        End Function

        ''' <summary>
        ''' Deserializes the project file from an OpenPackaging-compliant ZIP file.
        ''' </summary>
        ''' <param name="stream">The stream to load from.</param>
        ''' <returns>A deserialized <see cref="Project" />.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function OpenPackage(ByVal stream As System.IO.Stream) As Project
            Using p = CType(System.IO.Packaging.Package.Open(stream, System.IO.FileMode.Open, System.IO.FileAccess.Read), System.IO.Packaging.ZipPackage)
                Dim docPart = p.GetPart(p.GetRelationship("ZMaestroProject").TargetUri)
                Dim root As Project
                Using ds = docPart.GetStream(IO.FileMode.Open, System.IO.FileAccess.Read)
                    root = OpenXML(ds, False, False)
                End Using

                root.LoadFromPackage(p)
                Return root
            End Using

        End Function

        ''' <summary>
        ''' Loads data from an <see cref="Package"/>. Any resource extraction should be implemented within this function.
        ''' </summary>
        ''' <param name="package">The package being loaded from.</param>
        ''' <remarks></remarks>
        Public Sub LoadFromPackage(ByVal package As System.IO.Packaging.Package) Implements IPackageSerializable.LoadFromPackage
            For Each t In Tracks
                t.LoadFromPackage(package)
            Next
            VolumeTimeline.LoadFromPackage(package)
            PanTimeline.LoadFromPackage(package)
        End Sub

        ''' <summary>
        ''' Saves data to a <see cref="Package"/>. Any resource adding should be implemented within this function.
        ''' </summary>
        ''' <param name="package">The package being saved to.</param>
        ''' <remarks></remarks>
        Public Sub SaveToPackage(ByVal package As System.IO.Packaging.Package) Implements IPackageSerializable.SaveToPackage
            For Each t In Tracks
                t.SaveToPackage(package)
            Next
            VolumeTimeline.SaveToPackage(package)
            PanTimeline.SaveToPackage(package)
        End Sub

#End Region

    End Class

End Namespace
