' Calls into Debian's libfluidsynth (FluidSynth 2.x), the native synthesizer the wrapper stands on.
Imports System.Runtime.InteropServices

Namespace FluidSynthWrapper

    ''' <summary>
    ''' Declares cdecl P/Invoke entry points into the native libfluidsynth library, which
    ''' Synthesizer in this namespace calls to create a synth from settings, load and count
    ''' SoundFonts, send note, controller, pitch-bend and program events, set gain and
    ''' interpolation, and render interleaved 16-bit stereo audio into a pinned buffer.
    ''' </summary>
    Friend Module NativeMethods

        Private Const FluidLib As String = "libfluidsynth.so.3"

        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function new_fluid_settings() As IntPtr
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Sub delete_fluid_settings(ByVal settings As IntPtr)
        End Sub
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_settings_setint(ByVal settings As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal name As String, ByVal val As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_settings_setnum(ByVal settings As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal name As String, ByVal val As Double) As Integer
        End Function

        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function new_fluid_synth(ByVal settings As IntPtr) As IntPtr
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Sub delete_fluid_synth(ByVal synth As IntPtr)
        End Sub
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_is_soundfont(<MarshalAs(UnmanagedType.LPStr)> ByVal filename As String) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_sfload(ByVal synth As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal filename As String, ByVal resetPresets As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_sfunload(ByVal synth As IntPtr, ByVal id As Integer, ByVal resetPresets As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_sfcount(ByVal synth As IntPtr) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_noteon(ByVal synth As IntPtr, ByVal chan As Integer, ByVal key As Integer, ByVal vel As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_noteoff(ByVal synth As IntPtr, ByVal chan As Integer, ByVal key As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_pitch_bend(ByVal synth As IntPtr, ByVal chan As Integer, ByVal val As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_cc(ByVal synth As IntPtr, ByVal chan As Integer, ByVal num As Integer, ByVal val As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_program_change(ByVal synth As IntPtr, ByVal chan As Integer, ByVal program As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_program_select(ByVal synth As IntPtr, ByVal chan As Integer, ByVal sfontId As UInteger, ByVal bank As UInteger, ByVal preset As UInteger) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_program_reset(ByVal synth As IntPtr) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_system_reset(ByVal synth As IntPtr) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Sub fluid_synth_set_gain(ByVal synth As IntPtr, ByVal gain As Single)
        End Sub
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_get_gain(ByVal synth As IntPtr) As Single
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_set_interp_method(ByVal synth As IntPtr, ByVal chan As Integer, ByVal method As Integer) As Integer
        End Function
        <DllImport(FluidLib, CallingConvention:=CallingConvention.Cdecl)>
        Function fluid_synth_write_s16(ByVal synth As IntPtr, ByVal len As Integer, ByVal lout As IntPtr, ByVal loff As Integer, ByVal lincr As Integer, ByVal rout As IntPtr, ByVal roff As Integer, ByVal rincr As Integer) As Integer
        End Function

    End Module

End Namespace
