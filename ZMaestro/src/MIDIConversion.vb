''' <summary>
''' Converts between MIDI note numbers, note names and frequencies, taking note 57 as A4 at 440 Hz
''' and numbering octaves from 0 at note 0, so note 60 is "C 5"; -1 or "---" marks input that cannot
''' be converted.
''' </summary>
Public Module MIDIConversion
	''' <summary>
	''' Each name is padded to two characters, so every note name is three characters long for notes
	''' 0 to 119.
	''' </summary>
	Private notes() As String = New String() {"C ", "C#", "D ", "D#", "E ", "F ", "F#", "G ", "G#", "A ", "A#", "B "}
	Private base_a4 As Double = 440

	Public Function NoteToFrequency(ByVal n As Integer) As Double
		' Only notes 0 to 119 get a frequency. For example, note 69 gives 440*2^(12/12) = 880 Hz.
		If n >= 0 And n <= &H77 Then Return base_a4 * Math.Pow(2, (n - 57) / 12)
		Return -1
	End Function

	Public Function NoteToName(ByVal n As Integer) As String
		If n >= 0 And n <= &H7F Then
			Return notes(n Mod 12) + (n \ 12).ToString
		Else
			Return "---"
		End If
	End Function

	Public Function FrequencyToNote(ByVal f As Double) As Integer
		' Inverts NoteToFrequency and rounds to the nearest note. For example, 261.6 Hz gives
		' round(12*log2(261.6/440)) + 57 = -9 + 57 = 48.
		Return CInt(Math.Round(12 * Math.Log(f / base_a4, 2)) + 57)
	End Function

	''' <summary>
	''' Accepts forms like "C4" or "c#4". The octave is a single digit, so notes from octave 10
	''' upward cannot be parsed.
	''' </summary>
	Public Function NameToNote(ByVal s As String) As Integer
		If s.Length = 2 Then
			s = s(0) + " " + s(1)
		End If
		If s.Length <> 3 Then Return -1
		s = UCase(s)

		Dim h As Integer = -1
		Dim i As Integer
		For i = 0 To 11
			If notes(i) = s(0) + s(1) Then
				h = i
				Exit For
			End If
		Next
		If h = -1 Then Return -1
		Dim t As Integer
		Try
			i = Integer.Parse(s(2))
			t = i * 12 + h
		Catch ex As Exception
			t = -1
		End Try
		Return (t)
	End Function
End Module
