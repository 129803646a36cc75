' Stand-in for the maker's FluidSynth wrapper: Settings holds a native fluid_settings_t.
Namespace FluidSynthWrapper

    Public Class Settings
        Implements IDisposable

        Private _handle As IntPtr
        ''' <summary>
        ''' These starting values match FluidSynth's own defaults, and each getter returns only its
        ''' managed copy, never reading the native settings back.
        ''' </summary>
        Private _audioChannels As Integer = 1
        Private _sampleRate As Integer = 44100
        Private _polyphony As Integer = 256
        Private _midiChannels As Integer = 16
        Private _audioDriver As String = ""

        Public Sub New()
            _handle = NativeMethods.new_fluid_settings()
        End Sub

        Friend ReadOnly Property Handle As IntPtr
            Get
                Return _handle
            End Get
        End Property

        ''' <summary>
        ''' Number of stereo audio channel pairs.
        ''' </summary>
        Public Property SynthAudioChannels As Integer
            Get
                Return _audioChannels
            End Get
            Set(ByVal value As Integer)
                ' The field takes the value whatever setint returns, while FluidSynth refuses an
                ' out-of-range value and keeps its own.
                _audioChannels = value
                NativeMethods.fluid_settings_setint(_handle, "synth.audio-channels", value)
            End Set
        End Property

        Public Property SynthSampleRate As Integer
            Get
                Return _sampleRate
            End Get
            Set(ByVal value As Integer)
                _sampleRate = value
                NativeMethods.fluid_settings_setnum(_handle, "synth.sample-rate", value)
            End Set
        End Property

        Public Property SynthPolyphony As Integer
            Get
                Return _polyphony
            End Get
            Set(ByVal value As Integer)
                _polyphony = value
                NativeMethods.fluid_settings_setint(_handle, "synth.polyphony", value)
            End Set
        End Property

        Public Property SynthMidiChannels As Integer
            Get
                Return _midiChannels
            End Get
            Set(ByVal value As Integer)
                _midiChannels = value
                NativeMethods.fluid_settings_setint(_handle, "synth.midi-channels", value)
            End Set
        End Property

        ''' <summary>
        ''' Name of the sound driver. No driver is opened here (see AudioDriver), so it is only kept.
        ''' </summary>
        Public Property AudioDriver As String
            Get
                Return _audioDriver
            End Get
            Set(ByVal value As String)
                _audioDriver = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If _handle <> IntPtr.Zero Then
                NativeMethods.delete_fluid_settings(_handle)
                _handle = IntPtr.Zero
            End If
        End Sub

    End Class

End Namespace
