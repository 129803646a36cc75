Imports ZMaestro.DOM
Imports ZMaestro.Playback.LowLevel
Imports System.Threading
Imports System.Collections.ObjectModel
Imports System.IO
Imports ZMaestro.Progress
Imports ZMaestro.AudioEffects
Imports ZMaestro.Playback
Imports ZAudio
Imports ZAudio.Wave

Namespace Playback

    ''' <summary>
    ''' Controls playback of a project
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ProjectPlayer

        Implements IDisposable

        ' Playback and project information
        Private _playPosition As Double
        Private _project As Project
        Private channels As New Collection(Of MIDIChannel)

        ' Audio output objects
        Private _waveOut As IWavePlayer
        Private _waveOutStream As ProjectAudioStream
        Private _waveFreq As FreqChangeStream

        ' Audio constants
        Private _sampleRate As Long = 22050
        Private _channelCount As Integer = 2
        Private _latency As Integer = 100

        ' Playback thread and the synthesizer
        Private playThread As Thread
        Private synth As FluidSynthSynthesizer
        Private _playing As Boolean

        ' Internal data
        Private _defVolume As Integer
        Private _defaultSF As String

        ' Constants for Play Position event
        Private Const Epsilon As Double = 0.001

        ' Interpolation type
        Private interpType As InterpolationType = Playback.InterpolationType.Cubic

        ' Playback settings
        Private _allowSolo As Boolean

        ' Audio timebase information
        Private _currentSamplePos As Long
        Private _currentSecondPos As Double
        Private _currentMeasurePos As Double

        ' Buffers for mixing audio
        Private _projMix() As Integer
        Private _trackMix()() As Integer = {}
        Private _instBuff() As Short

        ' Constants for converting seconds to measures
        Private _measuresPerSec As Double
        Private _secsPerMeasure As Double
        Private _samplesPerMeasure As Double

        ' Loop calculation
        Private _wraps As Double = 0

        ' Track audio levels
        Private _chanLevels() As Single = {}
        Private _mixLockObject As New Object
        Private Shared _globalVolume As Single = 1

#Region "Events"

        ''' <summary>
        ''' Occurs when the play position is changed on the player
        ''' </summary>
        ''' <remarks></remarks>
        Public Event PlayPositionChanged As EventHandler

#End Region

#Region "Init/Dispose"

        ''' <summary>
        ''' Creates a new project player
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' synth is always Nothing here, so a new player always opens a synthesizer.
            If synth Is Nothing Then
                InitSynth()
            End If
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Returns a value indicating wheter or not the player is currently playing
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Playing() As Boolean
            Get
                Return _playing
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the project loaded into the player
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Project() As Project
            Get
                Return _project
            End Get
            Set(ByVal value As Project)
                _project = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the current play position in measures
        ''' </summary>
        ''' <value>The current play position in measures</value>
        ''' <returns>The current play position in measures</returns>
        ''' <remarks></remarks>
        Public Property PlayPosition() As Double
            Get
                Return _playPosition
            End Get
            Set(ByVal value As Double)
                _playPosition = value
                RaiseEvent PlayPositionChanged(Me, New EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the volume of the player
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property GlobalVolume() As Single
            Get
                Return _globalVolume
            End Get
            Set(ByVal value As Single)
                If value > 1 Then
                    _globalVolume = 1
                Else
                    _globalVolume = value
                End If
                If Not _waveOut Is Nothing Then _waveOut.Volume = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the level of a channel
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Level(ByVal chan As Integer) As Single
            Get
                If _chanLevels.Length > chan Then
                    ' The peak is measured before the output volume is applied, so it is scaled
                    ' here.
                    Return _chanLevels(chan) * GlobalVolume
                End If
                ' Returns 0 for a channel index outside the level array.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gets the low-level instrument which is being controlled by the player
        ''' </summary>
        ''' <remarks></remarks>
        ReadOnly Property LowLevelInstrument() As FluidSynthSynthesizer
            Get
                ' Lazily creates the synthesizer if it has not been created yet.
                If synth Is Nothing Then
                    InitSynth()
                End If
                Return synth
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the default sound font to use if none is detected
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DefaultSoundFont() As String
            Get
                Return _defaultSF
            End Get
            Set(ByVal value As String)
                _defaultSF = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the sample rate of the player
        ''' </summary>
        ''' <remarks></remarks>
        Public Property SampleRate() As Integer
            Get
                Return _sampleRate
            End Get
            Set(ByVal value As Integer)
                ' The timebase and the synth rate are fixed when playback starts.
                If Playing Then Throw New InvalidOperationException("The sample rate cannot be changed while the project is playing.")
                _sampleRate = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the number of audio channels the player will synthesize
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AudioChannels() As Integer
            Get
                Return _channelCount
            End Get
            Set(ByVal value As Integer)
                ' At least two channels are required, because MIDI output and pan treat channels 0
                ' and 1 as a stereo pair.
                If value < 2 Then Throw New ArgumentOutOfRangeException("value")
                _channelCount = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the latency which the player will use
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AudioLatency() As Integer
            Get
                ' Read only when the output device is created in Play.
                Return _latency
            End Get
            Set(ByVal value As Integer)
                _latency = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the interpolation type used when generating audio
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property InterpolationType() As InterpolationType
            Get
                Return interpType
            End Get
            Set(ByVal value As InterpolationType)
                interpType = value
                If Not LowLevelInstrument.Synthesizer Is Nothing Then
                    Select Case value
                        Case Playback.InterpolationType.None
                            LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.None
                        Case Playback.InterpolationType.Linear
                            LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.Linear
                        Case Playback.InterpolationType.Cubic
                            ' Cubic maps to the synth's fourth-order method. The audio-part mixer
                            ' picks up the new mode on the next block.
                            LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.FourthOrder
                        Case Playback.InterpolationType.SeventhOrder
                            LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.SeventhOrder
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets a value which determines whether or not solo tracks will be played back
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowTrackSolo() As Boolean
            Get
                Return _allowSolo
            End Get
            Set(ByVal value As Boolean)
                _allowSolo = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the frequency mode of the internal frequency change stream
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Frequency() As Double
            Get
                If Not _waveFreq Is Nothing Then
                    ' Returns 0 when no playback stream exists.
                    Return _waveFreq.Frequency
                End If
            End Get
            Set(ByVal value As Double)
                If Not _waveFreq Is Nothing Then
                    _waveFreq.Frequency = value
                End If
            End Set
        End Property

#End Region

#Region "Playback and Rendering"

        ''' <summary>
        ''' Starts playback of the project
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Play()
            Dim rendersync As Boolean = False
            For Each track In Project.Tracks
                If track.Type = TrackPartType.Audio AndAlso track.Parts.Count > 0 Then
                    Dim proceed As Boolean = True
                    For Each part In track.Parts
                        If CType(part, AudioPart).IsRenderingSync Then
                            rendersync = True
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
            If rendersync Then
                MessageBox.Show("Your computer cannot render the audio parts fast enough. As a result, some parts may not play.", "Rendering Audio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            synth.UseAudioDriver = False
            ' MIDI is initialized before audio. InitAudio's timebase and the compiled events both
            ' start from PlayPosition.
            InitMIDI()
            synth.Synthesizer.Gain = 1
            InitAudio()
            ' Must be true before the position thread starts, or it exits at once.
            _playing = True
            If WasapiOut.IsSupported Then
                _waveOut = New WasapiOut(ZAudio.CoreAudioApi.AudioClientShareMode.Shared, False, AudioLatency, VolumeManager.GetSessionId)
            Else
                _waveOut = New DirectSoundOut(AudioLatency)
            End If
            ' The project stream never ends, so the output is kept from stopping by itself.
            _waveOut.AutoStop = False
            _waveOutStream = New ProjectAudioStream(Me)
            ' The project stream is wrapped so Frequency can change the output rate during
            ' playback.
            _waveFreq = New FreqChangeStream(_waveOutStream)
            _waveOut.Init(_waveFreq)
            _waveOut.Play()
            playThread = New Thread(AddressOf PlayPositionThread)
            playThread.Start()
        End Sub

        ''' <summary>
        ''' Stops playback or render
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub [Stop]()
            If Playing Then
                _playing = False
                If Not _waveOut Is Nothing Then
                    ' The output is stopped, then disposed under the mix lock, so no Read is
                    ' mid-render during disposal.
                    _waveOut.Stop()
                    SyncLock _mixLockObject
                        _waveOut.Dispose()
                        _waveOut = Nothing
                    End SyncLock
                    _waveFreq = Nothing
                    _waveOutStream = Nothing
                End If
                ' Waits for the position thread to see _waveOut cleared or Playing false. UI
                ' messages keep being pumped meanwhile.
                Do While playThread.IsAlive
                    Application.DoEvents()
                    Thread.Sleep(0)
                Loop
                Dim i As Integer
                ' Levels are zeroed so meters drop once playback stops.
                For i = 0 To _chanLevels.Length - 1
                    _chanLevels(i) = 0
                Next
                UninitMIDI()
                synth.UseAudioDriver = False
            End If
        End Sub

#End Region

#Region "Low-Level"

        ''' <summary>
        ''' Initializes playback or render
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub InitForRender()
            InitMIDI()
            InitAudio()
        End Sub

        ''' <summary>
        ''' Uninitializes render
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UninitForRender()
            UninitMIDI()
        End Sub

        ''' <summary>
        ''' Initializes the MIDI for playback or render, calls ResetMIDI
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitMIDI()
            ' The synth is reopened so it picks up the current SampleRate.
            If synth.Engaged Then
                synth.Close()
            End If
            synth.SampleRate = SampleRate
            synth.UseAudioDriver = False
            synth.Open()
            synth.Synthesizer.Gain = 1
            Select Case InterpolationType
                Case Playback.InterpolationType.None
                    LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.None
                Case Playback.InterpolationType.Linear
                    LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.Linear
                Case Playback.InterpolationType.Cubic
                    LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.FourthOrder
                Case Playback.InterpolationType.SeventhOrder
                    LowLevelInstrument.Synthesizer.InterpolationMethod = FluidSynthWrapper.InterpolationMethod.SeventhOrder
            End Select
            ' Sound fonts are loaded before ResetMIDI because its program changes refer to them by
            ' index.
            SoundFonts.LoadProjectSoundFonts(synth.Synthesizer, Project, DefaultSoundFont)
            ResetMIDI(PlayPosition)
        End Sub

        ''' <summary>
        ''' Resets the MIDI. Used internally
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResetMIDI(playStart As Double)
            channels.Clear()
            CompileEvents(playStart)
            For Each channel In channels
                synth.OutputChannel = channel.Channel
                ' IndexOf gives -1 for a sound font missing from the project, which becomes 0
                ' here.
                synth.Synthesizer.ProgChange(channel.Channel, channel.Patch, channel.Bank, Project.SoundFonts.IndexOf(channel.SoundFont) + 1)
            Next
            Dim soloRequired As Boolean = False
            For Each t In Project.Tracks
                If AllowTrackSolo AndAlso t.Headphones Then
                    soloRequired = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uninitializes the MIDI from playback or render
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UninitMIDI()
            synth.Reset()
            synth.Close()
            channels.Clear()
        End Sub

        ''' <summary>
        ''' Initializes the internal synthesizer object
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub InitSynth()
            synth = New FluidSynthSynthesizer
            synth.UseAudioDriver = False
            synth.SampleRate = SampleRate
            synth.Open()
            synth.Synthesizer.Gain = 1
        End Sub

        ''' <summary>
        ''' Compiles the events which will be played by the player into internal structures
        ''' </summary>
        ''' <param name="playStart">The point at which playback will start</param>
        ''' <remarks></remarks>
        Protected Sub CompileEvents(playStart As Double)
            channels.Clear()
            Dim nextChannel As Byte = 0
            For Each track In Project.Tracks
                If Not TypeOf track Is MIDITrack Then Continue For
                Dim tr As MIDITrack = track
                Dim chan As New MIDIChannel
                chan.Track = tr
                ' Scales 0..100 to 0..127, so 100 gives 127 and 50 gives about 64.
                chan.Velocity = tr.Volume / 100 * 127
                chan.Patch = tr.InstrumentCode
                chan.Pan = tr.Pan / 100 * 127
                chan.Channel = nextChannel
                chan.Bank = tr.InstrumentBank
                chan.SoundFont = tr.SoundFont
                nextChannel += 1
                ' Channel 9, the tenth channel, is the General MIDI percussion channel. It is
                ' skipped so tracks never land on it.
                If nextChannel = 9 Then nextChannel += 1
                channels.Add(chan)
                For Each part In tr.Parts
                    Me.AddNoteEvents(playStart, chan, part, tr)
                Next
                Dim len As Double = 0
                If chan.Events.Count > 0 Then
                    len = chan.Events(chan.Events.Count - 1).Position
                End If
                Dim pos As Double
                ' Volume and pan automation is sampled every 1/64 measure, from the start up to
                ' the last note event.
                For pos = playStart To len Step 1 / 4 / 16
                    AddTrackMixing(tr, chan, pos)
                Next
                ' The events must be sorted by position. SendEventsAtPos walks them with a forward
                ' cursor.
                chan.Events.Sort()
            Next
        End Sub

        ''' <summary>
        ''' Adds level and pan change events to a specified track
        ''' </summary>
        ''' <param name="t">The track to add the events to</param>
        ''' <param name="mc">The MIDI channels to add the events to</param>
        ''' <remarks></remarks>
        Private Sub AddTrackMixing(t As MIDITrack, mc As MIDIChannel, pos As Double)
            Dim ev As New MIDIEvent
            ev.Message = MIDIStatusMessages.ControllerChange
            ' Controller 7 is the standard MIDI channel volume.
            ev.Data1 = 7
            ev.Data2 = t.GetVolumeAtPoint(pos) / 100 * 127
            ev.Position = pos
            mc.Events.Add(ev)
            ev = New MIDIEvent
            ev.Message = MIDIStatusMessages.ControllerChange
            ' Controller 10 is the standard MIDI pan.
            ev.Data1 = 10
            ev.Data2 = t.GetPanAtPoint(pos) / 100 * 127
            ev.Position = pos
            mc.Events.Add(ev)
        End Sub

        ''' <summary>
        ''' Adds events for MIDI note to the specified MIDI channel
        ''' </summary>
        ''' <param name="playStart">The point at which playback will start</param>
        ''' <param name="mc">The channel to add the events to</param>
        ''' <param name="p">The MIDI part containing the events to add</param>
        ''' <param name="t">An optional track as a condition</param>
        ''' <remarks></remarks>
        Protected Sub AddNoteEvents(playStart As Double, mc As MIDIChannel, p As MIDIPart, Optional t As MIDITrack = Nothing)
            For Each note In p.Notes
                Dim repeatCount As Integer
                ' The part plays from Start to Start + Length + Repeats, with Repeats in measures.
                ' With Length 2 and Repeats 3, repeats 0 to 2 are generated and playback ends at
                ' Start + 5.
                For repeatCount = 0 To Math.Ceiling(p.Repeats / p.Length)
                    Dim pos As Double = p.Start + repeatCount * p.Length + note.Start
                    Dim pos2 As Double = p.Start + repeatCount * p.Length + note.Start + note.Length
                    ' The note-off is clamped to the part's end, so notes in the last repetition
                    ' are cut off there.
                    Dim pos3 As Double = IIf(pos2 >= p.Start + p.Length + p.Repeats, p.Start + p.Length + p.Repeats, pos2)
                    ' Notes that end at or before the playback start are dropped. Notes that are
                    ' still sounding at the start are kept.
                    If pos3 <= playStart Then
                        Continue For
                    End If
                    Dim ev As New MIDIEvent
                    ev.Message = MIDIStatusMessages.NoteOn
                    ev.Data1 = note.Pitch
                    ev.Data2 = 100
                    ev.Position = pos
                    ' In the last repetition, a note that starts at or after the part's end gets
                    ' no note-on.
                    If Not (repeatCount = Math.Ceiling(p.Repeats / p.Length) AndAlso ev.Position >= p.Start + p.Length + p.Repeats) Then
                        mc.Events.Add(ev)
                    End If
                    ev = New MIDIEvent
                    ev.Message = MIDIStatusMessages.NoteOff
                    ev.Data1 = note.Pitch
                    ev.Position = pos3
                    mc.Events.Add(ev)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Initializes audio for playback or render
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitAudio()
            ' This assumes four beats per measure. Tempo 120 gives 0.5 measures/s, 2 s per measure
            ' and 44100 samples per measure at 22050 Hz.
            _measuresPerSec = (Project.Tempo / 60) / 4
            _secsPerMeasure = 1 / _measuresPerSec
            _samplesPerMeasure = (_secsPerMeasure * _sampleRate)
            ' The start sample comes from the play position. Measure 3 at 44100 samples per
            ' measure gives sample 132300.
            _currentSamplePos = PlayPosition * _samplesPerMeasure
            _wraps = 0
            For Each track In Project.Tracks
                If track.Type = TrackPartType.Audio Then
                    For Each effect In CType(track, AudioTrack).LiveEffects
                        effect.SampleRate = SampleRate
                        ' Live effects are always initialized for two channels.
                        effect.InitializeProcessing(2)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Resets the specified buffer to the given length, or clears it if
        ''' there are enough samples in the buffer
        ''' </summary>
        ''' <typeparam name="T"></typeparam>
        ''' <param name="buffer">The buffer to clear or reset</param>
        ''' <param name="length">The length to use for clearing or resetting</param>
        ''' <remarks></remarks>
        Private Sub ResetBuffer(Of T)(ByRef buffer As T(), length As Integer)
            ' A buffer only grows. A longer buffer is cleared only up to length, so anything past
            ' length keeps old data.
            If buffer Is Nothing OrElse buffer.Length < length Then
                ' ByRef is required because ReDim replaces the array the caller holds.
                ReDim buffer(length - 1)
            Else
                Array.Clear(buffer, 0, length)
            End If
        End Sub

        ''' <summary>
        ''' Performs mixing on the specified track
        ''' </summary>
        ''' <param name="buffer"></param>
        ''' <param name="offset"></param>
        ''' <param name="size"></param>
        ''' <param name="format"></param>
        ''' <remarks></remarks>
        Private Sub Mix16(ByVal buffer() As Byte, ByVal offset As Integer, ByVal size As Integer, ByVal format As WaveFormat)
            ' This is the same lock Stop takes before disposing the output. A block being rendered
            ' therefore finishes before the device goes away.
            SyncLock _mixLockObject
                Dim startTime As Date = Now
                If size = 0 Then Return
                Try
                    Dim i As Integer

                    _currentSecondPos = _currentSamplePos / _sampleRate
                    _currentMeasurePos = _measuresPerSec * _currentSecondPos

                    ' Initialize volume levels on audio stream object
                    If _chanLevels.Length <> format.Channels Then ReDim _chanLevels(format.Channels - 1)
                    For i = 0 To _chanLevels.Length - 1
                        _chanLevels(i) = 0
                    Next

                    ' Loop if necessary
                    If Project.LoopEnabled AndAlso _currentMeasurePos < Project.LoopStart + Project.LoopLength AndAlso _currentMeasurePos + ((size \ 2 \ format.Channels) + 1) / _sampleRate * _measuresPerSec >= Project.LoopStart + Project.LoopLength Then
                        Dim samplesLeft As Integer = size \ 2 \ format.Channels ' Find out how many samples to mix
                        Do
                            Dim loopNow As Boolean = False
                            ' Frames left until the loop end, rounded to the nearest integer. When
                            ' that equals the frames still needed, the block ends exactly on the
                            ' loop point and the wrap must still happen.
                            Dim samplesIteration As Integer = (Project.LoopStart + Project.LoopLength - _currentMeasurePos) / _measuresPerSec * _sampleRate
                            If samplesIteration = samplesLeft Then loopNow = True
                            samplesIteration = Math.Min(samplesLeft, samplesIteration)
                            RenderSegment(buffer, offset, samplesIteration * 2 * format.Channels, format, Nothing)
                            samplesLeft -= samplesIteration
                            offset += samplesIteration * 2 * format.Channels
                            If loopNow OrElse samplesLeft > 0 Then
                                ' After the wrap the sample clock jumps back to LoopStart, so
                                ' every later position calculation starts from there.
                                _currentSamplePos = Project.LoopStart / _measuresPerSec * _sampleRate
                                _currentSecondPos = _currentSamplePos / _sampleRate
                                _currentMeasurePos = _measuresPerSec * _currentSecondPos
                                ' Sounding notes are silenced before the events are recompiled
                                ' from LoopStart. Otherwise notes held across the loop end would
                                ' keep ringing.
                                For Each channel In channels
                                    synth.OutputChannel = channel.Channel
                                    synth.AllNotesOff()
                                Next
                                ResetMIDI(Project.LoopStart)
                                ' _wraps counts wrapped measures. The play-position thread
                                ' subtracts it, because the stream's byte position keeps growing
                                ' across loops.
                                _wraps += Project.LoopLength
                            End If
                        Loop While samplesLeft > 0
                        Exit Sub
                    Else
                        RenderSegment(buffer, offset, size, format, Nothing)
                    End If
                Catch ex As Exception
                    Return
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Renders a specified number of bytes from the current play position into a specified 
        ''' buffer at a specified offset
        ''' </summary>
        ''' <param name="buffer">The buffer to store the rendered audio</param>
        ''' <param name="offset">The offset into the buffer to store audio</param>
        ''' <param name="byteSize">The number of bytes to render</param>
        ''' <param name="format">The format of the audio to render</param>
        ''' <param name="prog">An extra progress object to use if the project is changed to 
        ''' synchronous rendering by a part</param>
        ''' <remarks></remarks>
        Public Sub RenderSegment(ByVal buffer() As Byte, ByVal offset As Integer, ByVal byteSize As Integer, ByVal format As WaveFormat, ByVal prog As IProgressReceiver)
            Dim chans As Integer = format.Channels
            Dim tp As TaskProgress = Nothing
            If Not prog Is Nothing Then
                tp = New TaskProgress
                Dim wrapper As New ProgressWrapper
                wrapper.Receiver = prog
                wrapper.Provider = tp
                ' When progress is reported, the first half covers the audio tracks and the second
                ' half covers MIDI rendering.
                tp.StartFractionedTask(New Double() {0.5, 0.5})
            End If
            _currentSecondPos = _currentSamplePos / _sampleRate
            _currentMeasurePos = _measuresPerSec * _currentSecondPos
            ' Rebuilt on every call with one array per output channel. ResetBuffer then allocates
            ' each array at exactly the frame count.
            ReDim _trackMix(format.Channels - 1)
            Dim i As Integer
            For i = 0 To _trackMix.Length - 1
                ResetBuffer(_trackMix(i), byteSize \ 2 \ chans)
            Next ' Initialize the buffer of the audio
            ' Initialize the project mix to zeros
            ResetBuffer(_projMix, byteSize \ 2)
            Dim count As Integer = 0
            Dim numDone As Integer = 0
            Dim soloRequired As Boolean = False
            For Each track In Project.Tracks
                If AllowTrackSolo AndAlso track.Headphones Then
                    soloRequired = True
                End If
                ' Retrieve the amount of audio tracks which will be mixed
                If Not prog Is Nothing Then
                    If track.Type = TrackPartType.Audio Then
                        count += 1
                        If track.Headphones Then numDone += 1
                    End If
                End If
            Next
            If Not prog Is Nothing Then
                ' When any track is soloed, only soloed audio tracks count toward progress, which
                ' matches the tracks that are actually mixed.
                If soloRequired Then count = numDone ' Only consider the solo tracks as audio tracks if at least one solo was present
                If count > 0 Then ' Enable a task for every audio track
                    tp.StartEvenFractionedTask(count)
                Else ' If there are no audio tracks, move to next level
                    tp.NextTask()
                End If
            End If
            Dim first As Boolean = True
            For Each track In Project.Tracks
                If track.Type <> TrackPartType.Audio Then Continue For
                ' With solo active, non-solo audio tracks are skipped entirely. MIDI channels are
                ' muted separately in SendEventsAtPos.
                If soloRequired AndAlso Not track.Headphones Then Continue For ' If solo is required and this track isn't, skip it
                Dim tr As AudioTrack = track
                ' The first track uses the freshly reset buffers. Later tracks must clear them, or
                ' the previous track's audio would leak in.
                If Not first Then
                    ' Initialize the buffer of the audio
                    For i = 0 To _trackMix.Length - 1
                        Array.Clear(_trackMix(i), 0, _trackMix(i).Length)
                    Next
                End If
                first = False
                For Each part As AudioPart In tr.Parts
                    ' Mix samples from project at the current play position into a buffer
                    MixPart(_trackMix, 0, _trackMix(0).Length, part)
                    If Not prog Is Nothing Then tp.SetProgress(tr.Parts.IndexOf(part) / tr.Parts.Count)
                Next
                For Each effect In tr.LiveEffects
                    effect.ProcessBufferSections(_trackMix, 0, _trackMix(0).Length)
                Next
                ' Both timelines stay locked while caching is on. The Finally turns caching off
                ' again even if a lookup throws.
                SyncLock tr.VolumeTimeline
                    SyncLock tr.PanTimeline
                        Try
                            tr.VolumeTimeline.CachingEnabled = True
                            tr.PanTimeline.CachingEnabled = True
                            For i = 0 To _trackMix(0).Length - 1
                                Dim trackLv As Double
                                ' The automation position is measured in measures at each output
                                ' frame. With 44100 samples per measure, frame 22050 is measure
                                ' 0.5.
                                trackLv = tr.GetVolumeAtPoint((_currentSamplePos + i) / _samplesPerMeasure) / 100
                                Dim j As Integer
                                For j = 0 To _trackMix.Length - 1
                                    _trackMix(j)(i) *= trackLv
                                Next
                                If _trackMix.Length >= 2 Then
                                    Dim panLv As Double = tr.GetPanAtPoint((_currentSamplePos + i) / _samplesPerMeasure) / 100
                                    Dim ch1 As Integer = _trackMix(0)(i)
                                    Dim ch2 As Integer = _trackMix(1)(i)
                                    ' Pan law with panLv in 0..1. At 0.5 each side keeps its own
                                    ' signal and nothing crosses over. At 1 the left output is 0
                                    ' and the right is ch1 + ch2. At 0 the left is ch1 + ch2 and
                                    ' the right is 0.
                                    _trackMix(0)(i) = ch1 * (Math.Min(1 - panLv, 0.5) / 0.5) + ch2 * (Math.Max(1 - panLv - 0.5, 0) / 0.5)
                                    _trackMix(1)(i) = ch2 * (Math.Min(panLv, 0.5) / 0.5) + ch1 * (Math.Max(panLv - 0.5, 0) / 0.5)
                                End If
                            Next
                        Finally
                            tr.VolumeTimeline.CachingEnabled = False
                            tr.PanTimeline.CachingEnabled = False
                        End Try
                    End SyncLock
                End SyncLock
                For i = 0 To _trackMix(0).Length - 1
                    If i * 2 + 1 >= _projMix.Length Then Exit For
                    Dim j As Integer
                    For j = 0 To _trackMix.Length - 1
                        ' The per-channel track buffers are interleaved into the project mix as
                        ' frame * chans + channel.
                        _projMix(i * chans + j) += _trackMix(j)(i)
                    Next
                Next
                If Not prog Is Nothing Then tp.NextTask()
            Next
            ' The synth writes interleaved stereo shorts. Frames * 2 equals byteSize \ chans, so
            ' this is the buffer's required length.
            If _instBuff Is Nothing OrElse _instBuff.Length < byteSize \ chans Then ReDim _instBuff(byteSize \ chans - 1)
            RenderMIDI(_instBuff, byteSize \ 2 \ chans, soloRequired, tp)
            Try
                Project.VolumeTimeline.CachingEnabled = True
                Project.PanTimeline.CachingEnabled = True
                For i = 0 To byteSize \ 2 \ chans - 1
                    ' MIDI audio is added only to the first two output channels.
                    _projMix(i * chans) += _instBuff(i * 2)
                    _projMix(i * chans + 1) += _instBuff(i * 2 + 1)
                    ' Add volume automation from master to track
                    If Project.UseVolumeTimeline Then
                        Dim trackLv As Double
                        trackLv = Project.VolumeTimeline.GetInterpolatedValue((_currentSamplePos + i) / _samplesPerMeasure) / 100
                        Dim j As Integer
                        For j = 0 To _trackMix.Length - 1
                            _projMix(i * chans + j) *= trackLv
                        Next
                    End If
                    If Project.UsePanTimeline Then
                        Dim panLv As Double = Project.PanTimeline.GetInterpolatedValue((_currentSamplePos + i) / _samplesPerMeasure) / 100
                        Dim ch1 As Integer = _projMix(i * chans)
                        Dim ch2 As Integer = _projMix(i * chans + 1)
                        _projMix(i * chans) = ch1 * (Math.Min(1 - panLv, 0.5) / 0.5) + ch2 * (Math.Max(1 - panLv - 0.5, 0) / 0.5)
                        _projMix(i * chans + 1) = ch2 * (Math.Min(panLv, 0.5) / 0.5) + ch1 * (Math.Max(panLv - 0.5, 0) / 0.5)
                    End If
                Next
            Finally
                Project.VolumeTimeline.CachingEnabled = False
                Project.PanTimeline.CachingEnabled = False
            End Try
            ' The clock advances only after all automation for this block has been read from the
            ' old position.
            _currentSamplePos += byteSize \ 2 \ chans
            For i = 0 To byteSize \ 2 - 1
                If i * 2 + 1 >= byteSize Then Exit For
                ' Clamp to the 16-bit range before the level is measured and the bytes are
                ' written. A sum of 40000 becomes 32767.
                If _projMix(i) < Short.MinValue Then _projMix(i) = Short.MinValue
                If _projMix(i) > Short.MaxValue Then _projMix(i) = Short.MaxValue
                ' The peak level per channel is a fraction of full scale. A sample of -16384 gives
                ' about 0.5.
                Dim absVal As Single = Math.Abs(_projMix(i) / 32767)
                If _chanLevels.Length >= chans Then
                    If absVal > _chanLevels(i Mod chans) Then _chanLevels(i Mod chans) = absVal
                End If
                ' Little-endian 16-bit PCM: the low byte comes first, then the high byte.
                buffer(offset + i * 2) = _projMix(i) And &HFF
                buffer(offset + i * 2 + 1) = _projMix(i) >> 8 And &HFF
            Next
        End Sub

        ''' <summary>
        ''' Mixes all parts within the specified playback segment into
        ''' the specified buffer
        ''' </summary>
        ''' <param name="buffers">The buffers to store mix information</param>
        ''' <param name="start">The start index to mix at</param>
        ''' <param name="length">The length to mix to</param>
        ''' <param name="p">The waveform/part to mix</param>
        ''' <remarks></remarks>
        Private Sub MixPart(ByRef buffers()() As Integer, ByVal start As Integer, ByVal length As Integer, ByVal p As AudioPart)
            ' A part still rendering is skipped unless it is OneShot.
            If Not p.OneShot AndAlso p.IsRenderingSync Then Exit Sub ' Don't mix parts that are async and are rendering

            ' Positions here are in measures. A part occupies Start to Start + Length + Repeats.
            If _currentSamplePos / _sampleRate / _secsPerMeasure > p.Start + p.Length + p.Repeats Then Exit Sub ' Don't mix parts that have already played
            If (_currentSamplePos + length) / _sampleRate / _secsPerMeasure < p.Start Then Exit Sub ' Don't mix parts that haven't started yet

            Dim pos As Double
            Dim chans()() As Short = p.RenderedChannelArray
            Dim i As Integer
            For i = start To start + length - 1

                pos = (_currentSamplePos + i) / _sampleRate / _secsPerMeasure
                If pos > p.Start + p.Length + p.Repeats Then Exit For ' Don't mix samples that are after the end of the part
                If pos < p.Start Then Continue For ' Don't mix samples that were before the part started

                ' This is the offset within the current repetition of the part. With Length 2, a
                ' position 5.5 measures after Start falls at 1.5.
                Dim part As Double = pos - (p.Start + Math.Floor((pos - p.Start) / p.Length) * p.Length)
                ' Converts to a fractional index at the source's own sample rate, which resamples
                ' the part. At 2 s per measure and 44100 Hz, an offset of 0.25 measures gives
                ' 22050.0.
                Dim partSample As Double = part * _secsPerMeasure * p.Format.nSamplesPerSec
                Dim sampLeft As Integer = Math.Floor(partSample) ' The sample on the left (floored)

                Dim j As Integer
                For j = 0 To buffers.Length - 1 ' Loop for every channel in the destination buffers

                    Dim chanIndex As Integer = j ' The channel of the source waveform to sample
                    ' A mono source feeds every destination channel.
                    If chans.Length = 1 Then
                        chanIndex = 0
                    ElseIf j >= chans.Length Then ' If there are no audio data present for a certain channel, don't go any further in this sample
                        Exit For
                    End If

                    ' Every interpolation mode reads sampLeft + 1. Frames where that is past the
                    ' end are left at zero.
                    If chans(chanIndex).Length > sampLeft + 1 Then
                        Select Case InterpolationType
                            Case Playback.InterpolationType.None
                                buffers(j)(i) = chans(chanIndex)(sampLeft)
                            Case Playback.InterpolationType.Linear
                                buffers(j)(i) = LinearInterpolation(chans(chanIndex)(sampLeft), chans(chanIndex)(sampLeft + 1), partSample - sampLeft)
                            Case Playback.InterpolationType.Cubic, Playback.InterpolationType.SeventhOrder
                                ' Cubic needs sampLeft - 1 and sampLeft + 2, so cosine
                                ' interpolation is used at the edges. Audio parts also use cubic
                                ' when SeventhOrder is selected.
                                If sampLeft = 0 OrElse sampLeft >= chans(chanIndex).Length - 2 Then 'need to boundcheck 
                                    buffers(j)(i) = CosineInterpolation(chans(chanIndex)(sampLeft), chans(chanIndex)(sampLeft + 1), partSample - sampLeft)
                                Else
                                    buffers(j)(i) = CubicInterpolation(chans(chanIndex)(sampLeft - 1), chans(chanIndex)(sampLeft), chans(chanIndex)(sampLeft + 1), chans(chanIndex)(sampLeft + 2), partSample - sampLeft)
                                End If
                        End Select
                    End If
                Next

            Next

        End Sub

        ''' <summary>
        ''' Interpolates between 2 samples using linear (interpolation calcluated from 2 neighboring samples)
        ''' </summary>
        ''' <param name="sample1">The first sample</param>
        ''' <param name="sample2">The second sample</param>
        ''' <param name="position">The position between these samples to interpolate at</param>
        ''' <returns>An interpolated value between the 2 samples</returns>
        ''' <remarks></remarks>
        Protected Function LinearInterpolation(ByVal sample1 As Double, ByVal sample2 As Double, ByVal position As Double) As Double
            ' Only the fractional part is used, so a position of 1.25 acts as 0.25.
            Dim fractionalPart As Double = position - Math.Floor(position)
            Dim between As Double = sample2 - sample1
            Return (between * fractionalPart) + sample1
        End Function

        ''' <summary>
        ''' Interpolates between 2 samples using Cubic interpolation (interpolation calculated from 4 neighboring samples)
        ''' </summary>
        ''' <param name="sample0">The sample which precedes the first sample passed</param>
        ''' <param name="sample1">The first sample passed</param>
        ''' <param name="sample2">The second sample passed</param>
        ''' <param name="sample3">The sample which follows the second sample passed</param>
        ''' <param name="position">The position between sample 1 and sample 2 to interpolate at.
        ''' For example, if this value was 0.25, the result would be closer to the value of sample1 than sample2</param>
        ''' <returns>A value interpolated from the 4 samples passed at the specified position</returns>
        ''' <remarks></remarks>
        Protected Function CubicInterpolation(ByVal sample0 As Double, ByVal sample1 As Double, ByVal sample2 As Double, ByVal sample3 As Double, ByVal position As Double) As Double
            Dim a0, a1, a2, a3, mu2 As Double
            mu2 = position * position
            a0 = sample3 - sample2 - sample0 + sample1
            a1 = sample0 - sample1 - a0
            a2 = sample2 - sample0
            a3 = sample1
            ' Returns sample1 at position 0 and sample2 at position 1.
            Return (a0 * position * mu2) + (a1 * mu2) + (a2 * position) + a3
        End Function

        ''' <summary>
        ''' Interpolates between 2 samples using curved interpolation (interpolation calculated from the cosine of the position)
        ''' </summary>
        ''' <param name="sample1">The first sample passed</param>
        ''' <param name="sample2">The second sample passed</param>
        ''' <param name="position">The position between the samples to interpolate at</param>
        ''' <returns>A value interpolated from the 2 samples passed at the specified position</returns>
        ''' <remarks></remarks>
        Protected Function CosineInterpolation(ByVal sample1 As Double, ByVal sample2 As Double, ByVal position As Double) As Double
            ' Eases from sample1 at 0 to sample2 at 1. At 0.5 the result is the average.
            Dim cos_pos As Double = (1 - Math.Cos(position * Math.PI)) / 2
            Return sample1 * (1 - cos_pos) + sample2 * cos_pos
        End Function

        ''' <summary>
        ''' Renders MIDI audio from the current play position with the specified
        ''' number of samples. Audio is placed in the specified buffer
        ''' </summary>
        ''' <param name="buffer">The buffer to where the audio will be rendered</param>
        ''' <param name="samples">The amount of samples to render</param>
        ''' <param name="soloRequired">Whether or not a track is soloed</param>
        ''' <param name="prog">A progress object to report on</param>
        ''' <remarks></remarks>
        Protected Sub RenderMIDI(ByVal buffer() As Short, ByVal samples As Long, ByVal soloRequired As Boolean, ByVal prog As IProgressReceiver)
            Dim currMeasurePos As Double = _currentMeasurePos
            Dim currSamplePos As Long = _currentSamplePos
            Dim modCount As Integer
            ' From here on, samples is an absolute end position, not a count.
            samples += _currentSamplePos
            If Not synth Is Nothing Then
                If synth.Synthesizer Is Nothing Then Exit Sub
                While currSamplePos < samples
                    SendEventsAtPos(currMeasurePos, soloRequired)
                    Dim delta As Double = GetNextEventTime(currMeasurePos)
                    ' Guards against a zero step, which would never advance.
                    If delta = 0 Then Exit While
                    currMeasurePos += delta
                    ' Each step covers one gap between events, at most 1/64 measure. At 44100
                    ' samples per measure that is 689 samples.
                    Dim [step] As Integer = _samplesPerMeasure * delta
                    ' The last step is truncated so it never renders past the block.
                    If [step] + currSamplePos > samples Then [step] = samples - currSamplePos
                    ' The offset is doubled because the buffer holds interleaved stereo shorts.
                    synth.Synthesizer.FillBuffer(buffer, (currSamplePos - _currentSamplePos) * 2, [step])
                    If Not prog Is Nothing AndAlso modCount Mod 10 = 0 Then
                        modCount = 0
                        prog.SetProgress(currSamplePos / samples)
                    End If
                    currSamplePos += [step]
                    modCount += 1
                End While
            End If
        End Sub

        ''' <summary>
        ''' Gets the next time when a MIDI event will occur
        ''' </summary>
        ''' <param name="currPos">The current play position</param>
        ''' <returns>The amount of time until the next event occurs</returns>
        ''' <remarks></remarks>
        Protected Function GetNextEventTime(ByVal currPos As Double) As Double
            ' The step is capped at 1/64 measure so automation and progress advance even when
            ' there are no events.
            Dim delta As Double = 1 / 4 / 16
            For Each channel In channels
                If channel.CurrentEvent >= channel.Events.Count Then Continue For
                Dim evt As MIDIEvent = channel.Events(channel.CurrentEvent)
                ' Only events ahead of the position count. An event already due gives no zero
                ' step.
                If evt.Position - currPos > 0 Then
                    delta = Math.Min(delta, channel.Events(channel.CurrentEvent).Position - currPos)
                End If
            Next
            Return delta
        End Function

        ''' <summary>
        ''' Renders and sends all events at the specified position
        ''' </summary>
        ''' <param name="pos">The position at which the events will be played</param>
        ''' <remarks></remarks>
        Protected Sub SendEventsAtPos(ByVal pos As Double, ByVal soloRequired As Boolean)
            For Each channel In channels
                synth.OutputChannel = channel.Channel
                Dim i As Integer
                For i = channel.CurrentEvent To channel.Events.Count - 1
                    Dim evt As MIDIEvent = channel.Events(i)
                    If evt.Position <= pos Then
                        synth.SendMessage(evt.Message, evt.Data1, evt.Data2, 0)
                    ElseIf evt.Position > pos Then
                        Exit For
                    End If
                Next
                ' Past the last event when all were due, so none is sent again.
                channel.CurrentEvent = i
                If channel.Track.Headphones OrElse Not soloRequired Then
                    ' Set after the event loop, so this is the last volume the channel receives at
                    ' this position. Non-solo channels are muted to 0 while a solo is active.
                    synth.ChannelVolume = channel.Track.GetVolumeAtPoint(pos) / 100 * 127
                Else
                    synth.ChannelVolume = 0
                End If
            Next
        End Sub

#End Region

#Region "Threading"

        Private Sub PlayPositionThread()
            Thread.CurrentThread.Name = "Z-Maestro Play Position"
            Dim oldDate As Date = Now
            Dim oldPos As Double = PlayPosition
            Dim nextDate As Date = Now
            Dim firstVal As Boolean = False
            ' Tempo is read once, so tempo changes during playback do not change the update rate.
            Dim tempo As Integer = Project.Tempo
            Try
                ' Loops while Playing, so Play sets _playing before starting the thread.
                While Playing
                    Dim timeSpan As TimeSpan = Now - nextDate
                    If timeSpan.Ticks > 0 Then
                        Dim step1 As Double = 1 / 4 / 2 ^ 4
                        If Not _waveOut Is Nothing AndAlso Not _waveOutStream Is Nothing Then
                            ' Bytes handed to the output become seconds through BlockAlign *
                            ' SampleRate, then measures. The start position is added and the
                            ' wrapped loop measures are subtracted.
                            Dim newPos As Double = (_waveOutStream.Position / (_waveOutStream.WaveFormat.BlockAlign * _waveOutStream.WaveFormat.SampleRate)) / _secsPerMeasure + oldPos - _wraps
                            If PlayPosition <> newPos Then PlayPosition = newPos
                        Else
                            ' Stop clears the output before this check, which ends the thread.
                            Exit Sub
                        End If
                        ' Updates once per 1/64 measure. The interval is in 100 ns ticks. At tempo
                        ' 120 that is 0.03125 s, or 312500 ticks.
                        nextDate = nextDate + New TimeSpan((60 / tempo) * 1000 * 4 * step1 * 1000 * 10)
                    Else
                        Thread.Sleep(-timeSpan.Milliseconds)
                    End If
                End While
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only the synthesizer is closed here. Stop is not called.
                    synth.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

#Region "WaveStream Provider"
        Private Class ProjectAudioStream

            Inherits WaveStream

            Private _proj As ProjectPlayer
            Private _format As WaveFormat
            Private _pos As Long

            Public Sub New(proj As ProjectPlayer)
                _proj = proj
                _format = New WaveFormat(proj.SampleRate, 16, proj.AudioChannels)
            End Sub

            Public Overrides ReadOnly Property Length() As Long
                Get
                    ' Reports an effectively endless stream.
                    Return Long.MaxValue
                End Get
            End Property

            Public Overrides Property Position() As Long
                Get
                    Return _pos
                End Get
                Set(value As Long)
                    _pos = value
                End Set
            End Property

            Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
                _proj.Mix16(buffer, offset, count, _format)
                ' Counts bytes delivered. The position thread converts this into the play
                ' position.
                _pos += count
                ' Always returns the full count, so the stream never signals its end.
                Return count
            End Function

            Public Overrides ReadOnly Property WaveFormat() As Wave.WaveFormat
                Get
                    Return _format
                End Get
            End Property
        End Class
#End Region

    End Class

End Namespace
