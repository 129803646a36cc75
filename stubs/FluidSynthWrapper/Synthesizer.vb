' Stand-in for the maker's FluidSynth wrapper: Synthesizer drives a native fluid_synth_t.
Imports System.Runtime.InteropServices

Namespace FluidSynthWrapper

    Public Enum InterpolationMethod
        None = 0
        Linear = 1
        FourthOrder = 4
        SeventhOrder = 7
    End Enum

    Public Class Synthesizer
        Implements IDisposable

        Private _handle As IntPtr
        Private _interpolation As InterpolationMethod = InterpolationMethod.FourthOrder
        ' The ids FluidSynth gave the loaded SoundFonts, in load order.
        Private ReadOnly _loaded As New List(Of Integer)

        ''' <param name="shareSettings">Kept for the callers; the settings stay owned by the caller either way.</param>
        Public Sub New(ByVal settings As Settings, ByVal shareSettings As Boolean)
            _handle = NativeMethods.new_fluid_synth(settings.Handle)
        End Sub

        Public Shared Function IsSoundFont(ByVal path As String) As Boolean
            Return Not String.IsNullOrEmpty(path) AndAlso NativeMethods.fluid_is_soundfont(path) <> 0
        End Function

        ''' <summary>
        ''' Loads a SoundFont and returns its id (1 for the first), or -1 on failure.
        ''' </summary>
        Public Function SFontLoad(ByVal path As String) As Integer
            Dim id = NativeMethods.fluid_synth_sfload(_handle, path, 1)
            If id >= 0 Then _loaded.Add(id)
            Return id
        End Function

        Public Sub SFontUnload(ByVal id As UInteger, ByVal resetPresets As Boolean)
            NativeMethods.fluid_synth_sfunload(_handle, CInt(id), If(resetPresets, 1, 0))
        End Sub

        Public ReadOnly Property SoundFontCount As Integer
            Get
                Return NativeMethods.fluid_synth_sfcount(_handle)
            End Get
        End Property

        Public Sub NoteOn(ByVal channel As Integer, ByVal key As Integer, ByVal velocity As Integer)
            NativeMethods.fluid_synth_noteon(_handle, channel, key, velocity)
        End Sub

        Public Sub NoteOff(ByVal channel As Integer, ByVal key As Integer)
            NativeMethods.fluid_synth_noteoff(_handle, channel, key)
        End Sub

        ''' <param name="value">0 to 16383; 8192 is the centre.</param>
        Public Sub PitchBend(ByVal channel As Integer, ByVal value As Integer)
            NativeMethods.fluid_synth_pitch_bend(_handle, channel, value)
        End Sub

        Public Sub ControllerChange(ByVal channel As Integer, ByVal controller As Integer, ByVal value As Integer)
            NativeMethods.fluid_synth_cc(_handle, channel, controller, value)
        End Sub

        Public Sub ProgChange(ByVal channel As Integer, ByVal program As Integer)
            NativeMethods.fluid_synth_program_change(_handle, channel, program)
        End Sub

        ''' <summary>
        ''' Selects a preset by SoundFont, bank and program. The SoundFont is its place in load order
        ''' (0 for the first loaded).
        ''' </summary>
        Public Sub ProgChange(ByVal channel As Integer, ByVal program As Integer, ByVal bank As Integer, ByVal soundFontId As Integer)
            If soundFontId >= 0 AndAlso soundFontId < _loaded.Count Then soundFontId = _loaded(soundFontId)
            NativeMethods.fluid_synth_program_select(_handle, channel, CUInt(soundFontId), CUInt(bank), CUInt(program))
        End Sub

        Public Sub ProgReset()
            NativeMethods.fluid_synth_program_reset(_handle)
        End Sub

        Public Sub Reset()
            NativeMethods.fluid_synth_system_reset(_handle)
        End Sub

        Public Property Gain As Single
            Get
                Return NativeMethods.fluid_synth_get_gain(_handle)
            End Get
            Set(ByVal value As Single)
                NativeMethods.fluid_synth_set_gain(_handle, value)
            End Set
        End Property

        Public Property InterpolationMethod As InterpolationMethod
            Get
                Return _interpolation
            End Get
            Set(ByVal value As InterpolationMethod)
                _interpolation = value
                NativeMethods.fluid_synth_set_interp_method(_handle, -1, CInt(value))
            End Set
        End Property

        ''' <summary>
        ''' Renders <paramref name="count"/> stereo frames into <paramref name="buffer"/> as
        ''' interleaved 16-bit samples (left, right), starting at the sample index <paramref name="offset"/>.
        ''' </summary>
        Public Sub FillBuffer(ByVal buffer() As Short, ByVal offset As Integer, ByVal count As Integer)
            If count <= 0 Then Exit Sub
            Dim pin = GCHandle.Alloc(buffer, GCHandleType.Pinned)
            Try
                Dim p = pin.AddrOfPinnedObject()
                NativeMethods.fluid_synth_write_s16(_handle, count, p, offset, 2, p, offset + 1, 2)
            Finally
                pin.Free()
            End Try
            ' The peaks of this block are what the level meters show.
            Dim left = 0, right = 0
            For i = offset To offset + count * 2 - 1 Step 2
                left = Math.Max(left, Math.Abs(CInt(buffer(i))))
                right = Math.Max(right, Math.Abs(CInt(buffer(i + 1))))
            Next
            AudioDriver.SetPeaks(left / 32768.0R, right / 32768.0R)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _handle <> IntPtr.Zero Then
                NativeMethods.delete_fluid_synth(_handle)
                _handle = IntPtr.Zero
            End If
        End Sub

    End Class

End Namespace
