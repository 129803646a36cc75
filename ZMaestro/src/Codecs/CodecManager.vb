' Discovers audio codecs by reflection. Init walks every type in every assembly loaded in the
' AppDomain and wraps concrete AudioStream subclasses as Decoder and AudioWriter subclasses as
' Encoder. It keeps only the wrappers whose constructor assigned a file filter. The Decoders and
' Encoders properties run Init lazily, and the filter strings and filename lookups build on them.
' Each wrapper fixes its filter from the type name and, for several codecs, from Activated, then
' creates streams, writers, configs and editors through constructors found by reflection.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports ZMaestro.IO

Namespace Codecs
''' <summary>
''' Manages the instanating of Z-Maestro codecs.
''' </summary>
Public Module CodecManager
    Private _inited As Boolean = False

    Private ReadOnly _decoders As New Collection(Of Decoder)
    Private ReadOnly _encoders As New Collection(Of Encoder)
    ''' <summary>
    ''' Initializes the manager.
    ''' </summary>
    Public Sub Init()
        If _inited Then Return
        Dim streamType As Type = GetType(AudioStream)
        For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies
            Dim asmTypes As Type()
            Try
                asmTypes = asm.GetTypes
            Catch ex As ReflectionTypeLoadException
                ' Only the types that loaded are kept; the others are Nothing.
                asmTypes = ex.Types
            End Try
            For Each typ As Type In asmTypes
                If typ Is Nothing Then Continue For
                ' Any exception while inspecting or wrapping one type is swallowed, so the scan
                ' goes on with the next type.
                Try
                    ' AiffStream is excluded by name here even though Decoder.New gives it a
                    ' filter under a debugger.
                    If typ.Name = "AiffStream" OrElse typ.IsAbstract Then Continue For
                    If typ.BaseType IsNot Nothing AndAlso GetType(AudioStream).IsAssignableFrom(typ) Then
                        Dim drd As New Decoder(typ)
                        ' In VB, comparing Nothing to String.Empty with = is True, so types whose
                        ' constructor left the filter unset (RawAudioStream, or Ogg and Wma when
                        ' not activated) are dropped too.
                        If drd.FileFilter = String.Empty Then Continue For
                        _decoders.Add(drd)
                    ElseIf typ.BaseType IsNot Nothing AndAlso GetType(AudioWriter).IsAssignableFrom(typ) Then
                        Dim encdr As New Encoder(typ)
                        If encdr.FileFilter = String.Empty Then Continue For
                        _encoders.Add(encdr)
                    End If
                Catch ex As LicenseException
                Catch ex As NotSupportedException
                Catch ex As Exception

                End Try
            Next
        Next
        ' Set only after the whole scan and never reset, so a later SetActivated does not add the
        ' codecs that need activation.
        _inited = True
    End Sub

    Public ReadOnly Property Decoders() As Collection(Of Decoder)
        Get
            If Not _inited Then Init()
            Return _decoders
        End Get
    End Property

    Public ReadOnly Property Encoders() As Collection(Of Encoder)
        Get
            If Not _inited Then Init()
            Return _encoders
        End Get
    End Property
    ''' <summary>
    ''' A filter for a standard open file dialog.
    ''' </summary>
    Public ReadOnly Property EncoderFileFilter() As String
        Get
            Dim fil As String = ""
            For Each enc As Encoder In Encoders
                fil &= enc.FileFilter & "|"
            Next
            ' Drops the trailing separator; with a Wave and an Ogg encoder in that order the
            ' result is "Wave Files (*.wav)|*.wav|Ogg Vorbis Files (*.ogg)|*.ogg".
            fil = fil.Remove(fil.Length - 1, 1)
            Return fil
        End Get
    End Property
    ''' <summary>
    ''' A filter for a standard open file dialog.
    ''' </summary>
    Public ReadOnly Property DecoderFileFilter() As String
        Get
            Dim fil As String = "All Supported Media Files|"
            For Each dec As Decoder In Decoders
                ' Split("|")(1) takes the pattern half of each filter, so with only the Wave
                ' decoder the result is "All Supported Media Files|*.wav;|Wave Files
                ' (*.wav)|*.wav|All Files (*.*)|*.*".
                If dec.FileFilter IsNot Nothing Then fil &= dec.FileFilter.Split("|"c)(1) & ";"
            Next
            fil &= "|"
            For Each dec As Decoder In Decoders
                If dec.FileFilter IsNot Nothing Then fil &= dec.FileFilter & "|"
            Next
            fil &= "All Files (*.*)|*.*"
            Return fil
        End Get
    End Property

    Public Function DecoderFromFilename(ByVal file As String) As Decoder
        For Each dcd As Decoder In Decoders
            If dcd.FileFilter Is Nothing Then Continue For
            ' Takes everything after the first '|' and splits on ';', so the Wma filter yields
            ' *.wma, *.wmv, *.mp3, *.mpe and *.asf.
            Dim ff As String() = dcd.FileFilter.Substring(dcd.FileFilter.IndexOf("|") + 1).Split(New Char() {";"c}, System.StringSplitOptions.RemoveEmptyEntries)
            For Each f As String In ff
                ' Both sides are lowercased before Like, so "Song.MP3" matches "*.mp3"; the first
                ' decoder in discovery order whose pattern matches wins.
                If LCase(file) Like LCase(f) Then Return dcd
            Next
        Next
        Return Nothing
    End Function

    Public Function EncoderFromFilename(ByVal file As String) As Encoder
        For Each enc As Encoder In Encoders
            If enc.FileFilter Is Nothing Then Continue For
            Dim ff As String() = enc.FileFilter.Substring(enc.FileFilter.IndexOf("|") + 1).Split(New Char() {";"c}, System.StringSplitOptions.RemoveEmptyEntries)
            For Each f As String In ff
                ' Same matching as DecoderFromFilename: a lowercased Like against each pattern
                ' after the first '|', with the first match in discovery order winning.
                If LCase(file) Like LCase(f) Then Return enc
            Next
        Next
        Return Nothing
    End Function

    Private _activated As Boolean = False

    ''' <summary>
    ''' Called by Z-Maestro to activate the assembly.
    ''' </summary>
    Public Sub SetActivated()
        ' Only takes effect on filters if it runs before anything first reads Decoders or
        ' Encoders.
        _activated = True
        If Not _inited Then Init()
    End Sub

    ''' <summary>
    ''' Weather the assebmly is activated.
    ''' </summary>
    Friend ReadOnly Property Activated() As Boolean
        Get
            Return _activated
        End Get
    End Property
End Module

Public Class Decoder
    Private _filefilter As String
    Private decoderType As Type

    Public ReadOnly Property FileFilter() As String
        Get
            Return _filefilter
        End Get
    End Property

    Public Function GetStream(ByVal file As String) As AudioStream
        ' Needs a public constructor taking one String, the file name; GetConstructor returns
        ' Nothing when there is none, and the Invoke call then throws.
        Return DirectCast(decoderType.GetConstructor(New Type() {GetType(String)}).Invoke(New Object() {file}), AudioStream)
    End Function

    Friend Sub New(ByVal t As Type)
        ' The filter depends on the type name and on the activation flag at construction time;
        ' unlisted names and RawAudioStream keep a Nothing filter, which makes Init skip them.
        Select Case t.Name
            Case "OggStream"
                If CodecManager.Activated Then _filefilter = "Ogg Vorbis Files (*.ogg)|*.ogg"
            Case "WmaStream"
                If CodecManager.Activated Then _filefilter = "Windows Media Files (*.wma, *.wmv, *.mp3, *.mpe, *.asf)|*.wma;*.wmv;*.mp3;*.mpe;*.asf"
            Case "WaveStream"
                _filefilter = "Wave Files (*.wav)|*.wav"
            Case "AiffStream"
                If Debugger.IsAttached Then _filefilter = "AIFF Files (*.aif, *.aiff)|*.aif;*.aiff"
            Case "RawAudioStream"

        End Select
        decoderType = t
    End Sub
End Class

Public Class Encoder
    Private _fileFilter As String
    Private encoderType As Type

    Public ReadOnly Property FileFilter() As String
        Get
            Return _fileFilter
        End Get
    End Property

    Public Function GetWriter(ByVal s As Stream, ByVal wf As WaveFormat) As AudioWriter
        Return DirectCast(encoderType.GetConstructor(New Type() {GetType(Stream), GetType(WaveFormat)}).Invoke(New Object() {s, wf}), AudioWriter)
    End Function
    Public Function GetWriter(ByVal s As Stream, ByVal config As AudioWriterConfig) As AudioWriter
        Dim attributes() As Object = encoderType.GetCustomAttributes(GetType(AudioWriterConfigTypeAttribute), False)
        ' The first attribute whose Type derives from AudioWriterConfig names the constructor's
        ' second parameter type; config is passed as is, so it must be an instance of that type
        ' for Invoke to accept it.
        For Each satt As AudioWriterConfigTypeAttribute In attributes
            If GetType(AudioWriterConfig).IsAssignableFrom(satt.Type) Then
                Return DirectCast(encoderType.GetConstructor(New Type() {GetType(Stream), satt.Type}).Invoke(New Object() {s, config}), AudioWriter)
            End If
        Next
        Throw New ArgumentException("The audio writer configuration could not be found.")
    End Function

    Public Function GetBasicConfig(ByVal format As WaveFormat) As AudioWriterConfig
        Dim attributes() As Object = encoderType.GetCustomAttributes(GetType(AudioWriterConfigTypeAttribute), False)
        For Each satt As AudioWriterConfigTypeAttribute In attributes
            If GetType(AudioWriterConfig).IsAssignableFrom(satt.Type) Then
                ' Builds the config type named by the same attribute lookup as GetWriter, through
                ' its constructor taking a WaveFormat.
                Return DirectCast(satt.Type.GetConstructor(New Type() {GetType(WaveFormat)}).Invoke(New Object() {format}), AudioWriterConfig)
            End If
        Next
        Throw New ArgumentException("The audio writer configuration could not be found.")
    End Function

    Public Function GetEditor() As Windows.Forms.Control
        Dim attributes() As Object = encoderType.GetCustomAttributes(GetType(EditAudioWriterConfigTypeAttribute), False)
        For Each satt As EditAudioWriterConfigTypeAttribute In attributes
            ' The editor type must be both a Control and an IEditAudioWriterConfig and have a
            ' parameterless constructor; Nothing is returned when no attribute qualifies.
            If GetType(Windows.Forms.Control).IsAssignableFrom(satt.Type) AndAlso GetType(IEditAudioWriterConfig).IsAssignableFrom(satt.Type) Then
                Return DirectCast(satt.Type.GetConstructor(New Type() {}).Invoke(New Object() {}), Windows.Forms.Control)
            End If
        Next
        Return Nothing
    End Function

    Friend Sub New(ByVal t As Type)
        Select Case t.Name
            Case "WmaWriter"
                If CodecManager.Activated Then _fileFilter = "Windows Media Audio Files (*.wma)|*.wma"
            Case "WaveWriter"
                _fileFilter = "Wave Files (*.wav)|*.wav"
            Case "Mp3Writer"
                ' The MP3 encoder is listed only when activated and when lame_enc.dll sits in the
                ' folder of the executing assembly.
                If CodecManager.Activated AndAlso System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "lame_enc.dll")) Then
                    _fileFilter = "MP3 Files (*.mp3)|*.mp3"
                End If
            Case "OggWriter"
                If CodecManager.Activated Then _fileFilter = "Ogg Vorbis Files (*.ogg)|*.ogg"
        End Select
        encoderType = t
    End Sub

End Class

''' <summary>
''' Init catches this per type along with other exceptions, leaving that codec out.
''' </summary>
<Serializable()> _
Public Class LicenseException
    Inherits Exception

    Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub
End Class

End Namespace
