Imports System.ComponentModel
Imports System.Threading
Imports ZAudio
Imports ZAudio.Utils
Imports ZMaestro.Codecs
Imports ZMaestro.AudioEffects
Imports ZMaestro.Progress
Imports System.IO

Namespace DOM
''' <summary>
''' An audio part in a track.
''' </summary>
<Serializable()> _
<System.Xml.Serialization.XmlType()> _
Public Class AudioPart
    Inherits Part

    ''' <summary>
    ''' A field that stores the channels of audio.
    ''' </summary>
    Private _channel As Short()() = New Short(1)() {}
    ''' <summary>
    ''' The channels that are rerecorded.
    ''' </summary>
    Private _rendChannel As Short()() = New Short(1)() {}
    ''' <summary>
    ''' Gets or sets the value specifying if the audio in this part is a one-shot sample..
    ''' </summary>
    Private _oneshot As Boolean = True
    ''' <summary>
    ''' The format of the waveform.
    ''' </summary>
    Private _waveFormat As New WaveFormat(44100, 16, 2)

    ''' <summary>
    ''' The filename from which this audio came.
    ''' </summary>
    Private _filename As String

    ''' <summary>
    ''' Specifies if sharing the channel information requires a copy when editing.
    ''' </summary>
    <NonSerialized()> Private _needsCopyOnWrite As Boolean = False

    ''' <summary>
    ''' A clone protected constructor.
    ''' </summary>
    ''' <param name="ap">Another AudioPart to clone from.</param>
    Protected Sub New(ByVal ap As AudioPart)
        ' The Format setter resizes _channel and _rendChannel to the source's channel count, so it
        ' must run before the loop below, which takes its bound from _channel.Length.
        MyBase.New(ap)
        Format = CType(ap.Format.Clone, WaveFormat)
        For i = 0 To _channel.Length - 1
            _channel(i) = ap._channel(i)
            _rendChannel(i) = ap._rendChannel(i)
        Next
        ' Both parts now share the same sample arrays. Flagging both makes whichever part is
        ' edited first through EditableChannel or EditableChannelArray clone its own copies before
        ' writing.
        _needsCopyOnWrite = True
        ap._needsCopyOnWrite = True
        Me.CurrentTempo = ap.CurrentTempo
        Me.RecordedTempo = ap.RecordedTempo
        Me.OneShot = ap.OneShot
    End Sub

    <System.Xml.Serialization.XmlAttribute()> _
    Public Overrides Property Length() As Double
        Get
            Return MyBase.Length
        End Get
        Set(ByVal value As Double)
            ' Exactly zero becomes 0.0625, so the part never has zero length. Every other value,
            ' negative ones included, passes through.
            MyBase.Length = CDbl(IIf(value = 0, 0.0625, value))
        End Set
    End Property


    <System.Xml.Serialization.XmlAttribute()> _
    Public Property [OneShot]() As Boolean
        Get
            Return _oneshot
        End Get
        Set(ByVal value As Boolean)
            _oneshot = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Default Public Property [RenderedChannel](ByVal i As Integer) As Short()
        Get
            ' The stretched copy is used only for looped audio whose tempo differs from the
            ' recorded one. One-shot audio always gives the original samples.
            If Not OneShot AndAlso CurrentTempo <> RecordedTempo Then
                Return _rendChannel(i)
            Else
                Return _channel(i)
            End If
        End Get
        Set(ByVal value As Short())
            _rendChannel(i) = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property [RenderedChannelArray]() As Short()()
        Get
            If Not OneShot AndAlso CurrentTempo <> RecordedTempo Then
                Return _rendChannel
            Else
                Return _channel
            End If
        End Get
    End Property

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property [OriginalFile]() As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
        End Set
    End Property

    Public Overrides Sub Transpose(ByVal difference As Integer)
        Dim p As New PitchShift()
        p.SampleRate = Format.nSamplesPerSec
        p.Semitones = difference
        ' Reading EditableChannel(0) runs CopyOnWrite, which replaces the entries inside this same
        ' _channel array, so shared buffers are cloned before the pitch shift receives them. The
        ' length of channel 0 is used for every channel.
        p.ProcessBuffers(_channel, 0, EditableChannel(0).Length, Nothing)
        Me.Selection.NeedsRefresh = True
        If Not OneShot Then
            ReRenderAudio()
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As TrackPartType
        Get
            Return TrackPartType.Audio
        End Get
    End Property

    ''' <summary>
    ''' Does a copy of _channel if needed and requested.
    ''' </summary>
    Private Sub CopyOnWrite()
        If _needsCopyOnWrite Then
            For i = 0 To _channel.Length - 1
                _channel(i) = CType(If(_channel(i) Is Nothing, Nothing, _channel(i).Clone()), Short())

                '' copy the rendered channels too
                _rendChannel(i) = CType(If(_rendChannel(i) Is Nothing, Nothing, _rendChannel(i).Clone), Short())
            Next
            _needsCopyOnWrite = False
        End If
    End Sub


    ''' <summary>
    ''' Gets the samples in this channel. 
    ''' </summary>
    ''' <param name="i">The channel to get. The values available at this index 
    ''' depend on the number of channels in this audio part (e.g. if the audio is mono, 
    ''' then only 0 is available. If it is stereo, 0 and 1 are available, etc.)</param>
    Public Overloads ReadOnly Property [ReadOnlyChannel](ByVal i As Integer) As ReadOnlyArray(Of Short)
        Get
            If _channel(i) Is Nothing Then
                ' A missing channel, such as one added by UpdateToFormat, is filled with silence
                ' the length of channel 0, or length 0 if channel 0 is missing too. This only
                ' replaces a Nothing entry, so it needs no CopyOnWrite.
                _channel(i) = CType(Array.CreateInstance(GetType(Short), If(_channel(0) Is Nothing, 0, _channel(0).Length)), Short())
            End If
            Return _channel(i).ToReadOnly()
        End Get
    End Property

    Public Overloads Property [EditableChannel](ByVal channel As Integer) As Short()
        Get
            CopyOnWrite()
            If _channel(channel) Is Nothing Then
                _channel(channel) = CType(Array.CreateInstance(GetType(Short), If(_channel(0) Is Nothing, 0, _channel(0).Length)), Short())
            End If
            Return _channel(channel)
        End Get
        Set(ByVal value As Short())
            _channel(channel) = value
        End Set
    End Property

    ''' <summary>
    ''' An optimized way to copy a channel from this piece of audio into an array.
    ''' </summary>
    ''' <param name="channel">The channel to copy.</param>
    ''' <param name="srcIndex">The offset in the channel to copy.</param>
    ''' <param name="dest">The destination array to copy into.</param>
    ''' <param name="destIndex">The offset in the destination array.</param>
    ''' <param name="length">The length of the copy operation.</param>
    Public Sub [CopyChannelToArray](ByVal channel As Integer, _
                        ByVal srcIndex As Long, _
                        ByVal [dest] As Short(), _
                        ByVal destIndex As Long, _
                        ByVal length As Long)
        If _channel(channel) Is Nothing Then
            _channel(channel) = CType(Array.CreateInstance(GetType(Short), If(_channel(0) Is Nothing, 0, _channel(0).Length)), Short())
        End If
        Array.Copy(_channel(channel), srcIndex, [dest], destIndex, length)
    End Sub

    ''' <summary>
    ''' This is retained for backwards compatibility only. Will not serialize.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Channels")> _
    Public Property [LegacyChannelBytes]() As Byte()
        Get
            ' Always Nothing, so the serializer writes no Channels element. Only reading old
            ' documents uses the setter.
            Return Nothing
        End Get
        Set(ByVal value As Byte())
            If Not value Is Nothing AndAlso value.Length <> 0 Then
                Using s As New MemoryStream(value)
                    Using r As New BinaryReader(s)
                        ' Old data is interleaved stereo at two Int16 per frame, 4 bytes in all:
                        ' 400 bytes give 100 samples in each of channels 0 and 1.
                        _channel(0) = New Short(CInt(s.Length / 4 - 1)) {}
                        _channel(1) = New Short(CInt(s.Length / 4 - 1)) {}
                        For i = 0 To CInt(s.Length / 4 - 1)
                            [EditableChannel](0)(i) = r.ReadInt16()
                            [EditableChannel](1)(i) = r.ReadInt16()
                        Next
                    End Using
                End Using
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets the samples in all channels. 
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property ReadOnlyChannelArray() As ReadOnlyArray(Of ReadOnlyArray(Of Short))
        Get
            Dim chan(_channel.Length - 1) As ReadOnlyArray(Of Short)
            For j = 0 To _channel.Length - 1
                If _channel(j) Is Nothing Then
                    _channel(j) = CType(Array.CreateInstance(GetType(Short), If(_channel(0) Is Nothing, 0, _channel(0).Length)), Short())
                End If
                chan(j) = _channel(j).ToReadOnly()
            Next
            Return chan.ToReadOnly()
        End Get
    End Property

    ''' <summary>
    ''' Gets the samples in all channels. The number of channels available 
    ''' depends on the number of channels in this audio part (e.g. if the audio is mono, 
    ''' then only 0 is available. If it is stereo, 0 and 1 are available, etc.)
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overloads ReadOnly Property [EditableChannelArray]() As Short()()
        Get
            CopyOnWrite()
            For j = 0 To _channel.Length - 1
                If _channel(j) Is Nothing Then
                    _channel(j) = CType(Array.CreateInstance(GetType(Short), If(_channel(0) Is Nothing, 0, _channel(0).Length)), Short())
                End If
            Next
            Return _channel
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the format of the waveform contained in this object.
    ''' </summary>
    Public Property [Format]() As WaveFormat
        Get
            Return _waveFormat
        End Get
        Set(ByVal value As WaveFormat)
            _waveFormat = value
            UpdateToFormat()
        End Set
    End Property

    ''' <summary>
    ''' Updates the structures to the number of channels specified.
    ''' </summary>
    Public Sub UpdateToFormat()
        If _channel.Length <> Format.nChannels Then
            ' ReDim Preserve keeps the existing channels. Added entries start as Nothing and are
            ' filled on access, while shrinking drops the highest channels.
            ReDim Preserve _channel(Format.nChannels - 1)
            ReDim Preserve _rendChannel(Format.nChannels - 1)
        End If
    End Sub

    Public Sub New(ByVal n As String)
        MyBase.New(n)
    End Sub

    Public Sub New(ByVal n As String, ByVal s As Double, Optional ByVal l As Double = 1, Optional ByVal r As Double = 0)
        MyBase.New(n, s, l, r)
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates an AudioPart from an AudioFile.
    ''' </summary>
    ''' <param name="s">The stream of data to use to create the object.</param>
    ''' <returns>An AudioPart if successful, Nothing if the operation was canceled.</returns>
    Public Overloads Shared Function FromAudioFile(ByVal s As AudioStream) As AudioPart
        Return AudioPart.FromAudioFile(s, Nothing)
    End Function

    ''' <summary>
    ''' Creates an AudioPart from an AudioFile.
    ''' </summary>
    ''' <param name="s">The stream of data to use to create the object.</param>
    ''' <param name="bw">The BackgroundWorker to which progress will be reported.</param>
    ''' <returns>An AudioPart if successful, Nothing if the operation was canceled.</returns>
    Public Overloads Shared Function FromAudioFile(ByVal s As AudioStream, _
                        ByVal bw As BackgroundWorker) As AudioPart
        Dim ap As New AudioPart()
        ' Accepts WAVE format tags 1 (integer PCM), 6 (A-law) and 7 (mu-law) at any depth checked
        ' below, and tag 3 (IEEE float) only at 32 or 64 bits.
        If s.Format.wFormatTag <> 1 AndAlso s.Format.wFormatTag <> 7 AndAlso s.Format.wFormatTag <> 6 Then
            If s.Format.wFormatTag <> 3 OrElse (s.Format.wBitsPerSample <> 32 AndAlso s.Format.wBitsPerSample <> 64) Then
                Throw New FormatException("Invalid sample format.")
            End If
        End If

        ' Frame count: 88200 bytes of 16-bit stereo (block align 4) is 22050 frames. Progress is
        ' reported every 1% of frames, here 220, since CInt(220.5) rounds to even. With 50 frames
        ' or fewer the increment is 0 and no progress is reported.
        Dim numberOfSamples As Long = CLng(s.Length / s.Format.nBlockAlign)
        Dim increment As Integer = CInt(numberOfSamples / 100)

        ' Scaled up to all channels here and divided back below, so the reported percentage stays
        ' per frame.
        numberOfSamples *= s.Format.nChannels

        If s.Format.wBitsPerSample <> 8 AndAlso s.Format.wBitsPerSample <> 16 AndAlso s.Format.wBitsPerSample <> 32 AndAlso s.Format.wBitsPerSample <> 64 AndAlso s.Format.wBitsPerSample <> 24 Then
            Throw New FormatException("The WAV file must be either 8, 16, 24, 32, or 64 bit PCM; or 32 or 64 bit float format.")
        End If

        ' Pass the crucial formatting stuff on like the WAV writer does. :)
        ap.Format = New WaveFormat(s.Format.nSamplesPerSec, 16, CInt(s.Format.nChannels))


        Dim count As Integer = 0

        ' Start with an unknown length for each channel...
        Dim l(ap.Format.nChannels - 1) As List(Of Short)
        For i = 0 To ap.Format.nChannels - 1
            l(i) = New List(Of Short)
        Next

        ' One buffer holds a whole frame. The reader over it is rewound after each Read, so the
        ' channels are decoded in their interleaved order.
        Dim sample(CInt(s.Format.nBlockAlign - 1)) As Byte
        Dim read As Integer = 0
        Using ms As New MemoryStream(sample)
            Using r As New BinaryReader(ms)
                Do
                    read = s.Read(sample, 0, sample.Length)
                    ms.Position = 0
                    ' A short final read is dropped as a partial frame and ends the loop.
                    If read = sample.Length Then
                        For i = 0 To ap.Format.nChannels - 1
                            l(i).Add(AudioPart.GetShortFromWAV(r, s.Format))
                        Next
                    End If

                    count += 1

                    If Not bw Is Nothing Then
                        If bw.CancellationPending Then
                            Exit Do
                        ElseIf increment > 0 AndAlso count Mod increment = 0 Then
                            bw.ReportProgress(CInt(System.Math.Min(100, count / (numberOfSamples / ap.Format.nChannels) * 100)))
                        End If
                    End If
                Loop While read = sample.Length
            End Using

        End Using

        For i = 0 To ap.Format.nChannels - 1
            ' Copy from the lists to the arrays.
            ap.EditableChannel(i) = CType(Array.CreateInstance(GetType(Short), l(i).Count), Short())
            l(i).CopyTo(ap.EditableChannel(i), 0)
            l(i).Clear()
        Next

        Return ap
    End Function

    ''' <summary>
    ''' Converts the contents of the passed stream to a Short value.
    ''' </summary>
    ''' <param name="r">The reader.</param>
    ''' <param name="f">The wave file reference.</param>
    ''' <returns>The corresponding 16-bit PCM integer.</returns>
    Private Shared Function GetShortFromWAV(ByVal r As BinaryReader, ByVal f As WaveFormat) As Short
        Dim o As Double
        Select Case f.wBitsPerSample
            Case 8
                ' 8-bit data is unsigned around 128. The other integer depths are signed and
                ' divided by 2 to the power of the bit depth minus 1, so they land in -1..1.
                o = (r.ReadByte() - 128) / 128.0
            Case 16
                o = r.ReadInt16 / 32768.0
            Case 24
                ' The three little-endian bytes go into bits 8 to 31 of an Int32, and the top byte
                ' is read signed so the sign carries. Bytes 00 00 80 give -2^31, which becomes
                ' -1.0.
                o = (CInt(r.ReadByte()) << 8 Or CInt(r.ReadByte()) << 16 Or CInt(r.ReadSByte()) << 24) / 2147483648.0
            Case 32
                If f.wFormatTag = 3 Then
                    o = Math.Min(Math.Max(r.ReadSingle, -1.0F), 1.0F)
                Else
                    o = r.ReadInt32 / 2147483648.0
                End If
            Case 64
                If f.wFormatTag = 3 Then
                    o = Math.Min(Math.Max(r.ReadDouble, -1.0R), 1.0R)
                Else
                    o = r.ReadInt64 / 9.2233720368547758E+18
                End If
        End Select

        ' Companding is undone after the value is scaled to -1..1. With 8 bits, mu is 255.
        If f.wFormatTag = 7 Then
            ' Decode Mu-Law
            Dim mu As Double = Math.Pow(2, CInt(f.wBitsPerSample)) - 1
            o = Math.Sign(o) * (1 / mu) * (Math.Pow(1 + mu, Math.Abs(o)) - 1)
        ElseIf f.wFormatTag = 6 Then
            ' Decode A-Law
            Dim A As Double = 87.7
            Dim AL As Double = Math.Log(87.7)
            o = Math.Sign(o) * If(Math.Abs(o) < 1 / (1 + AL), Math.Abs(o) * (1 + AL) / A, Math.Exp(Math.Abs(o) * (1 + AL) - 1) / A)
        End If

        ' -1.0 becomes -32767, so -32768 is never produced. CShort rounds halves to even.
        Return CShort(o * 32767.0)
    End Function


    <NonSerialized()> Private WithEvents bwBitmap As New BackgroundWorker()

    ''' <summary>
    ''' Carries the size and the callback into the worker and, through e.Result, back to the
    ''' completion handler.
    ''' </summary>
    Private Structure RenderArgs
        Public Sub New(ByVal w As Integer, ByVal h As Integer, ByVal r As EmptyMethod)
            Width = w
            Height = h
            ReturnMethod = r
        End Sub

        Public Width As Integer
        Public Height As Integer
        Public ReturnMethod As EmptyMethod
    End Structure


    Private _isRendering As Boolean = False


    ''' <summary>
    ''' Rerender the graphic for this audio. Uses multi-threading! Completion method will be called on the UI thread.
    ''' </summary>
    ''' <param name="width">The width.</param>
    ''' <param name="height">The height.</param>
    ''' <param name="returnMethod">The method to call when the rendering is complete.</param>
    Public Sub ReRenderGraphic(ByVal width As Integer, ByVal height As Integer, ByVal returnMethod As EmptyMethod)
        ' A request made while a render is running is dropped, not queued. RunWorkerAsync would
        ' throw on a busy worker.
        If Not _isRendering Then
            _isRendering = True
            ' The worker field is NonSerialized, so after deserialization it can be Nothing.
            ' Assigning a WithEvents field hooks up its Handles methods again.
            If bwBitmap Is Nothing Then
                bwBitmap = New BackgroundWorker()
            End If
            bwBitmap.RunWorkerAsync(New RenderArgs(width, height, returnMethod))
        End If
    End Sub

    Public ReadOnly Property IsRenderingBitmap() As Boolean
        Get
            Return _isRendering
        End Get
    End Property

    ''' <summary>
    ''' Limits bitmap renders across all audio parts to one per processor.
    ''' </summary>
    Private Shared waveformMutex As New Semaphore(Environment.ProcessorCount, Environment.ProcessorCount)

    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwBitmap.DoWork
        Thread.CurrentThread.Name = "Z-Maestro Audio Bitmap Rendering"

        While True
            ' Waits in 200 ms slices so a pending cancellation can end the wait without taking a
            ' slot.
            If waveformMutex.WaitOne(200, True) Then
                Exit While
            ElseIf bwBitmap.CancellationPending Then
                Return
            End If
        End While
        Try
            Dim textPen As New Drawing.Pen(Drawing.Color.FromArgb(12, 75, 134))

            Dim bmp As Drawing.Bitmap = AudioVisualization.GetWaveBitmap(Me, textPen, DirectCast(e.Argument, RenderArgs).Width, DirectCast(e.Argument, RenderArgs).Height)
            Selection.Bitmap = bmp
            Selection.NeedsRefresh = False

            ' Passing the arguments back as the result is how bw_RunWorkerCompleted finds the
            ' callback to invoke.
            e.Result = e.Argument
        Finally
            waveformMutex.Release()
        End Try
    End Sub

    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwBitmap.RunWorkerCompleted
        ' Cleared before the callback, so the callback itself can start another render.
        _isRendering = False
        DirectCast(e.Result, RenderArgs).ReturnMethod.Invoke()
    End Sub

    <NonSerialized()> Private WithEvents bwSync As New BackgroundWorker()

    Public Shared Sub GetSyncProgress(ByVal proj As Project, _
                        ByRef total As Integer, _
                        ByRef prog As Integer)
        total = 0
        prog = 0
        ' Only looped audio parts count, at 100 each: two looped parts, one done and one at 40,
        ' give 140 of 200.
        For Each t In proj.Tracks
            If t.Type = TrackPartType.Audio Then
                For Each ap As AudioPart In t.Parts
                    If Not ap.OneShot Then
                        total += 100
                        prog += ap.SyncProgress
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' 100 means no stretch is pending, so an idle part counts as complete in GetSyncProgress.
    ''' </summary>
    Private _syncProg As Integer = 100

    Public ReadOnly Property SyncProgress() As Integer
        Get
            Return _syncProg
        End Get
    End Property

    Public Shared Event SyncProgressChanged()

    Private _currentTempo As Integer = 120
    Private _recordedTempo As Double = 120
    Private _renderingSync As Boolean = False

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property RecordedTempo() As Double
        Get
            Return _recordedTempo
        End Get
        Set(ByVal value As Double)
            _recordedTempo = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property [CurrentTempo]() As Integer
        Get
            Return _currentTempo
        End Get
        Set(ByVal value As Integer)
            ' Only the current tempo triggers a new stretch. Changing RecordedTempo or OneShot
            ' leaves the stretched channels as they are until ReRenderAudio is called.
            _currentTempo = value
            If Not OneShot AndAlso CurrentTempo <> RecordedTempo Then
                ReRenderAudio()
            End If
        End Set
    End Property


    Public ReadOnly Property IsRenderingSync() As Boolean
        Get
            Return _renderingSync
        End Get
    End Property

    Private needsRerender As Boolean = False

    ''' <summary>
    ''' Only one time-stretch runs at a time across all audio parts.
    ''' </summary>
    Private Shared renderMutex As New Semaphore(1, 1)


    Public Sub ReRenderAudio()
        If Not OneShot AndAlso CurrentTempo <> RecordedTempo Then
            ' As in ReRenderGraphic, the NonSerialized worker may be Nothing, and reassigning it
            ' rewires the Handles methods.
            If bwSync Is Nothing Then
                bwSync = New BackgroundWorker
            End If
            ' A request made while a stretch is running cancels it and sets needsRerender, so the
            ' completion handler starts again with the tempo current at that time.
            If bwSync.IsBusy Then
                needsRerender = True
                bwSync.CancelAsync()
            Else
                bwSync.WorkerSupportsCancellation = True
                bwSync.WorkerReportsProgress = True
                _renderingSync = True
                _syncProg = 0
                _channelsCompleted = 0
                bwSync.RunWorkerAsync()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The progress arrives as a fraction and is scaled to percent for the worker. The ByRef flag
    ''' passes a pending cancellation back to the processor.
    ''' </summary>
    Private Sub ReportSyncProgress(ByVal progress As Double, ByRef cancel As Boolean)
        bwSync.ReportProgress(CInt(progress * 100))
        cancel = bwSync.CancellationPending
    End Sub

    Private Sub bwSync_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSync.DoWork
        Thread.CurrentThread.Name = "Z-Maestro Audio Syncing"

        While True
            If renderMutex.WaitOne(200, True) Then
                Exit While
            ElseIf bwSync.CancellationPending Then
                Return
            End If
        End While
        Try
            Dim newChan(Format.nChannels - 1)() As Single
            For i = 0 To Format.nChannels - 1
                Dim processor As New DIRACProcess(DIRACProcess.Lambda.Lambda4, DIRACProcess.Quality.Normal, Format.nSamplesPerSec)
                processor.PitchFactor = 1
                ' For example, recorded at 120 and now at 150 gives a factor of 0.8.
                processor.TimeFactor = RecordedTempo / CurrentTempo
                AddHandler processor.UpdateProgress, AddressOf ReportSyncProgress
                Dim f() As Single = ToFloatArray([ReadOnlyChannel](i))

                If bwSync.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                ' Assigning a new array, rather than writing into the old one, leaves any clone
                ' that still shares _rendChannel untouched.
                [RenderedChannel](i) = ToShortArray(processor.ProcessData(f))
                ' A non-null user state marks one channel as finished, and bwSync_ProgressChanged
                ' counts these.
                bwSync.ReportProgress(0, New Object)
                If bwSync.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                RemoveHandler processor.UpdateProgress, AddressOf ReportSyncProgress
                processor.Dispose()
            Next
        Finally
            renderMutex.Release()
        End Try
    End Sub

    Private _channelsCompleted As Integer = 0

    Private Sub bwSync_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwSync.ProgressChanged
        If Not e.UserState Is Nothing Then
            _channelsCompleted += 1
        End If
        ' Each channel fills a 50-point share. With one channel done and the second at 60%,
        ' progress is 60 / 2 + 1 * 50 = 80.
        _syncProg = CInt(e.ProgressPercentage / 2 + _channelsCompleted * 50)
        RaiseEvent SyncProgressChanged()
    End Sub

    Private Sub bwSync_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSync.RunWorkerCompleted
        ' A pending request restarts the worker at once. _renderingSync stays True, and _syncProg
        ' is not set to 100 until a run ends without a pending request.
        If needsRerender Then
            needsRerender = False
            bwSync.RunWorkerAsync()
        Else
            _syncProg = 100
            _renderingSync = False
        End If
        RaiseEvent SyncProgressChanged()
    End Sub

    Private Function ToFloatArray(ByVal arr As IList(Of Short)) As Single()
        Dim f(arr.Count - 1) As Single
        For i = 0 To f.Length - 1
            ' Dividing by 32767 maps -32768 slightly below -1. ToShortArray clamps to -1..1 before
            ' scaling, so values from the stretcher always fit a Short.
            f(i) = CSng(arr(i) / 32767.0)
        Next
        Return f
    End Function

    Private Function ToShortArray(ByVal arr() As Single) As Short()
        Dim f(arr.Length - 1) As Short
        For i = 0 To f.Length - 1
            f(i) = CShort(Math.Min(1, Math.Max(-1, arr(i))) * 32767.0F)
        Next
        Return f
    End Function

    ''' <summary>
    ''' Resamples the audio based on the new rate.
    ''' </summary>
    ''' <param name="newRate">The new rate to sample at.</param>
    Public Sub Resample(ByVal newRate As Integer)
        For j = 0 To Format.nChannels - 1
            ' Sample-and-hold rate change with no filtering: 44100 samples at 44100 Hz resampled to
            ' 22050 give 22050 samples, each taken from source index 2 * i. Format is not changed
            ' here.
            Dim newC(CInt(([EditableChannel](j).Length / Format.nSamplesPerSec * newRate - 1))) As Short
            For i = 0 To newC.Length - 1
                newC(i) = [ReadOnlyChannel](j)(Math.Floor(i / newRate * Format.nSamplesPerSec))
            Next
            ' The old channel is read until this point, so the new array may only be assigned
            ' after the inner loop.
            [EditableChannel](j) = newC
        Next
    End Sub

    Public Overrides Function Clone() As Object
        Return New AudioPart(Me)
    End Function

    Public Overrides Sub LoadFromPackage(ByVal package As System.IO.Packaging.Package)
        MyBase.LoadFromPackage(package)

        ' Get the root part.
        Dim root As Packaging.PackagePart = package.GetPart(package.GetRelationshipsByType("RootDocument")(0).TargetUri)

        For i = 0 To Format.nChannels - 1
            ' This part name must match the one SaveToPackage writes.
            Dim chan = package.GetPart(Packaging.PackUriHelper.CreatePartUri(New Uri("Audio/" + Id.ToString() + "/Channel" + i.ToString(), UriKind.Relative)))
            If chan.ContentType <> "audio/L16" Then
                Throw New NotSupportedException("Only raw PCM data is currently supported for audio data. This package might be from a newer version of Z-Maestro.")
            End If
            Using stream = chan.GetStream(FileMode.Open)
                ' Two bytes per sample: a 1000-byte part gives 500 samples, and an odd trailing
                ' byte is ignored. ReDim goes through EditableChannel, so shared arrays are cloned
                ' first.
                ReDim Preserve [EditableChannel](i)(CInt(stream.Length \ 2 - 1))
                Using bufferedStream = New BufferedStream(stream, 1048576)
                    Using r = New BinaryReader(bufferedStream)
                        For readInt = 0 To CInt(stream.Length \ 2 - 1)
                            [EditableChannel](i)(readInt) = r.ReadInt16()
                        Next
                    End Using
                End Using
            End Using
        Next

    End Sub

    Public Overrides Sub SaveToPackage(ByVal package As System.IO.Packaging.Package)

        MyBase.SaveToPackage(package)

        ' Get the root part.
        Dim root As Packaging.PackagePart = package.GetPart(package.GetRelationshipsByType("RootDocument")(0).TargetUri)

        For i = 0 To Format.nChannels - 1
            ' CreatePart throws if a part with this name already exists, so each part's channels
            ' can be written only once per package.
            Dim chan = package.CreatePart(Packaging.PackUriHelper.CreatePartUri(New Uri("Audio/" + Id.ToString() + "/Channel" + i.ToString(), UriKind.Relative)), "audio/L16", Packaging.CompressionOption.NotCompressed)
            Using stream = chan.GetStream(FileMode.Create)
                Using bufferedStream = New BufferedStream(stream, 1048576)
                    ' BinaryWriter writes each Short as two little-endian bytes, the order
                    ' LoadFromPackage's BinaryReader reads back. Disposing the writer flushes the
                    ' buffer into the part stream.
                    Using w = New BinaryWriter(bufferedStream)
                        For writeInt = 0 To [ReadOnlyChannel](i).Count - 1
                            w.Write([ReadOnlyChannel](i)(writeInt))
                        Next
                    End Using
                End Using
            End Using
            root.CreateRelationship(chan.Uri, Packaging.TargetMode.Internal, "ChannelData")
        Next
    End Sub
End Class
End Namespace
