' Wraps the Windows multimedia MIDI output API to open a device, send program-change, note-on and
' note-off short messages, and close the device. OpenMIDI must run first to obtain the handle that
' every message and CloseMIDI use. Each message packs the status and channel into the low byte and
' its data bytes into the next bytes of one integer.
Imports System.Runtime.InteropServices

Namespace Playback.LowLevel
Public Class LowLevelMIDI
	Private hmidi As IntPtr

	<DllImport("winmm.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)> _
	Private Shared Function midiOutClose( _
	  ByVal hMidiOut As IntPtr _
	  ) As Integer
	End Function

	<DllImport("winmm.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)> _
	Private Shared Function midiOutOpen( _
	  ByRef lphMidiOut As IntPtr, _
	  ByVal uDeviceID As Integer, _
	  ByVal dwCallback As Integer, _
	  ByVal dwInstance As Integer, _
	  ByVal dwFlags As Integer _
	  ) As Integer
	End Function

	<DllImport("winmm.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)> _
	Private Shared Function midiOutShortMsg( _
	  ByVal hMidiOut As IntPtr, _
	  ByVal dwMsg As Integer _
	  ) As Integer
	End Function

	Private Sub sm(ByVal message As Integer)
		midiOutShortMsg(hmidi, message)
	End Sub

	Public Sub OpenMIDI()
		' &HFFFFFFFF is -1 as an Integer, which is the winmm MIDI mapper device, and no callback
		' is requested.
		Dim result As Integer = midiOutOpen(hmidi, &HFFFFFFFF, &H0, &H0, &H0)
		If result <> 0 Then
			Throw New InvalidOperationException("midiOutOpen failed with error code " & result.ToString() & ".")
		End If
	End Sub

	Public Sub SetChannelInstrument(ByVal channel As Integer, ByVal instrument As Integer)
		If channel > 15 Or channel < 0 Then
			Throw New ArgumentException("Channel number must be from 0 to 15.", "channel")
		End If
		If instrument > &H7F Or instrument < &H0 Then
			Throw New ArgumentException("Instrument number must be from 0 to 127.", "instrument")
		End If
		' For example, instrument 5 on channel 2 gives &HC0 + &H500 + 2 = &H5C2.
		sm(&HC0 + instrument * &H100 + channel)
	End Sub

	Public Sub StartNote(ByVal pitch As Integer, ByVal velocity As Integer, ByVal channel As Integer)
		' Pitch, velocity and channel are not range-checked here. For example, pitch 60, velocity
		' 100 and channel 0 give &H643C90.
		sm(&H90 + pitch * &H100 + velocity * &H10000 + channel)
	End Sub

	Public Sub EndNote(ByVal pitch As Integer, ByVal channel As Integer)
		' The velocity byte is left at 0.
		sm(&H80 + pitch * &H100 + channel)
	End Sub

	Public Sub CloseMIDI()
		midiOutClose(hmidi)
	End Sub
End Class
End Namespace
