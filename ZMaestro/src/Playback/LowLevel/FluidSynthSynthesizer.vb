' Wraps a FluidSynth synthesizer behind an open/close lifecycle and a few MIDI-style send methods.
' Open builds a Settings object from SampleRate, creates the Synthesizer and, when UseAudioDriver
' is set, an AudioDriver on those settings. Close silences notes, unloads SoundFonts and disposes
' the objects in reverse order of creation. The _Engaged flag is the shared state: ChannelVolume
' and PatchNumber push to the synth only while it is true, while SendMessage, AllNotesOff and
' LoadSoundFont call synth directly and so need Open to have run first.
Imports System.Runtime.InteropServices

Namespace Playback.LowLevel
    Public Class FluidSynthSynthesizer
        Implements IDisposable

#Region " Private Variables "

        ''' <summary>
        ''' True from the end of a successful Open until Close finishes; the property setters below
        ''' check it before touching synth.
        ''' </summary>
        Private _Engaged As Boolean = False
        Private synth As FluidSynthWrapper.Synthesizer
        Private audioDrv As FluidSynthWrapper.AudioDriver
        Private fluidSettings As FluidSynthWrapper.Settings

#End Region

#Region " Synthesizer Open Functions "

        Private _sendPatchChangeOnOpen As Boolean = True

        Public Sub Open()

            ' Reopening closes first, and Close clears _Engaged, so the block below then builds
            ' fresh objects from the current property values.
            If _Engaged = True Then Call Close()

            If Not _Engaged Then

                'Open FluidSynth Device
                fluidSettings = New FluidSynthWrapper.Settings
                fluidSettings.SynthAudioChannels = 2
                ' The sample rate is read only here, so changing SampleRate while engaged takes
                ' effect at the next Open.
                fluidSettings.SynthSampleRate = _sampleRate
                fluidSettings.SynthPolyphony = 256
                fluidSettings.SynthMidiChannels = 256
                fluidSettings.AudioDriver = "dsound"

                synth = New FluidSynthWrapper.Synthesizer(fluidSettings, True)

                ' When the driver is skipped, audioDrv stays Nothing, which Close and Dispose both
                ' check for.
                If Me.UseAudioDriver = True Then
                    audioDrv = New FluidSynthWrapper.AudioDriver(fluidSettings, synth)
                End If

                _Engaged = True

                If _sendPatchChangeOnOpen Then
                End If


            End If

        End Sub

        Public Sub Close()

            If _Engaged = True Then

                'stop, in anycase
                Call AllNotesOff()

                'Unload all SoundFonts 
                Dim i As UInteger
                ' Unloads ids 1 through the reported SoundFontCount; with a count of 0 the loop
                ' runs zero times.
                For i = 1 To CUInt(Synthesizer.SoundFontCount)
                    Call Synthesizer.SFontUnload(i, False)
                Next

                ' The driver was built on top of synth and fluidSettings, so it is disposed before
                ' them.
                If Not Me.audioDrv Is Nothing Then
                    audioDrv.Dispose()
                    audioDrv = Nothing
                End If

                synth.Dispose()
                synth = Nothing
                fluidSettings.Dispose()
                fluidSettings = Nothing
                _Engaged = False
                Trace.WriteLine("FluidSynth Device Closed at " & Now.ToLongTimeString)

            End If

        End Sub

        Private _Transpose As Integer = 0

        ''' <summary>
        ''' Every message goes to OutputChannel. Status values other than the five cases fall
        ''' through the Select and are ignored.
        ''' </summary>
        Public Sub SendMessage(ByVal msg As MIDIStatusMessages, Optional ByRef data1 As Byte = 0, Optional ByVal data2 As Byte = Nothing, Optional ByVal data3 As Byte = Nothing)

            Select Case msg
                Case MIDIStatusMessages.ControllerChange
                    synth.ControllerChange(OutputChannel, data1, data2)
                Case MIDIStatusMessages.NoteOff
                    synth.NoteOff(OutputChannel, data1)
                Case MIDIStatusMessages.NoteOn
                    synth.NoteOn(OutputChannel, data1, data2)
                Case MIDIStatusMessages.PitchBend
                    ' Only data1 is passed, widened to Short, so the bend value here ranges from 0
                    ' to 255 and data2 is not used.
                    synth.PitchBend(OutputChannel, CType(data1, Short))

                Case MIDIStatusMessages.ProgramChange 'probably wont ever get called
                    synth.ProgChange(OutputChannel, CInt(data1))
                    synth.ProgReset()


            End Select

        End Sub

        ''' <summary>
        ''' The arguments shift by one: controller is sent as the controller number, data1 as its
        ''' value, and data2 reaches SendMessage as data3, which ControllerChange does not read.
        ''' </summary>
        Public Sub SendControllerChange(ByVal controller As MIDIControllers, ByRef data1 As Byte, Optional ByVal data2 As Byte = Nothing)

            SendMessage(MIDIStatusMessages.ControllerChange, controller, data1, data2)

        End Sub

        Public Sub Reset()

            ' Does nothing while closed, because synth is Nothing before Open and after Close.
            If Not synth Is Nothing Then
                synth.Reset()
            End If

        End Sub

        ''' <summary>
        ''' Sends NoteOff for keys 0 to 127 on channels 0 to 255, matching the 256 MIDI channels set
        ''' in Open; that is 256 × 128 = 32768 calls. Close calls this first, and synth must be
        ''' open.
        ''' </summary>
        Public Sub AllNotesOff()

            Dim i As Integer
            For i = 0 To &HFF
                Dim J As Short
                For J = 0 To &H7F
                    synth.NoteOff(i, J)
                Next
            Next

        End Sub

        ''' <summary>
        ''' synth must exist, so Open has to be called before loading a font; Close unloads every
        ''' font again.
        ''' </summary>
        Public Sub LoadSoundFont(ByVal fileName As String)

            'load up the requested soundfont
            synth.SFontLoad(fileName)

        End Sub

        Public Property SendPatchChangeOnOpen() As Boolean
            Get
                Return Me._sendPatchChangeOnOpen
            End Get
            Set(ByVal value As Boolean)
                Me._sendPatchChangeOnOpen = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the number of semitones to transposed
        ''' played midi notes by.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Transpose() As Integer
            Get
                Return Me._Transpose
            End Get
            Set(ByVal value As Integer)
                Me._Transpose = value
            End Set
        End Property

        Private _FilterAfterTouch As Boolean = True

        Public Property FilterAfterTouch() As Boolean
            Get
                Return _FilterAfterTouch
            End Get
            Set(ByVal value As Boolean)
                _FilterAfterTouch = value
            End Set
        End Property

#End Region
#Region " Synthesizer Open Properties "

        Public ReadOnly Property Engaged() As Boolean
            Get
                Return _Engaged
            End Get
        End Property

#End Region
#Region " Output Channel Property "

        Private _OutputChannel As Byte = 0

        Public Property OutputChannel() As Byte
            Get
                Return _OutputChannel
            End Get
            Set(ByVal value As Byte)
                _OutputChannel = value
            End Set
        End Property

#End Region
#Region "Audio Level"

        Private _ChannelVolume As Byte = 127
        ''' <summary>
        ''' Defaults to full level. The value is always stored, but it is sent as controller 11 on
        ''' OutputChannel only while engaged, and Open does not resend it.
        ''' </summary>
        Public Property ChannelVolume() As Byte
            Get
                Return Me._ChannelVolume
            End Get
            Set(ByVal value As Byte)
                Me._ChannelVolume = value
                If Me._Engaged Then
                    Me.synth.ControllerChange(CInt(OutputChannel()), 11, value)
                End If
            End Set
        End Property

#End Region
#Region "Patch Number"

        Private _PatchNumber As Byte = 0
        ''' <summary>
        ''' The patch is stored always but sent only while engaged, as a program change followed by
        ''' ProgReset, the same pair SendMessage uses.
        ''' </summary>
        Public Property PatchNumber() As Byte
            Get
                Return Me._PatchNumber
            End Get
            Set(ByVal value As Byte)
                Me._PatchNumber = value
                If Me._Engaged = True Then
                    Me.synth.ProgChange(CInt(OutputChannel), CInt(value))
                    Me.synth.ProgReset()
                End If
            End Set
        End Property

#End Region
#Region "FluidSynth Synthesizer"

        ''' <summary>
        ''' Returns a reference to the synthesizer.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Synthesizer() As FluidSynthWrapper.Synthesizer
            Get
                ' Returns Nothing before Open and after Close; Close reads SoundFontCount through
                ' this property.
                Return Me.synth
            End Get
        End Property

#End Region
#Region "AudioDriver"

        ''' <summary>
        ''' Default rate used when SampleRate is not set before Open.
        ''' </summary>
        Private _sampleRate As Integer = 22050
        Public Property SampleRate() As Integer
            Get
                Return Me._sampleRate
            End Get
            Set(ByVal value As Integer)
                Me._sampleRate = value
            End Set
        End Property

        ''' <summary>
        ''' Read once per Open to decide whether an AudioDriver is created.
        ''' </summary>
        Private _useAudio As Boolean = True
        Public Property UseAudioDriver() As Boolean
            Get
                Return Me._useAudio
            End Get
            Set(ByVal value As Boolean)
                Me._useAudio = value
            End Set
        End Property

#End Region
#Region " IDisposable Support "

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ''' <summary>
        ''' Close already disposes and clears all three fields, so the null checks after it only act
        ''' on objects still held when the instance was not engaged. disposedValue is set even when
        ''' disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' DISPOSE IF disposing = true;
                    If Me.Engaged Then
                        Me.Close()
                    End If
                    If Not Me.audioDrv Is Nothing Then
                        Me.audioDrv.Dispose()
                    End If
                    If Not Me.synth Is Nothing Then
                        Me.synth.Dispose()
                    End If
                    If Not Me.fluidSettings Is Nothing Then
                        Me.fluidSettings.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

#End Region
    End Class

End Namespace
