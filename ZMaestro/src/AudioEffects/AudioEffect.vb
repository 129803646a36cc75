Imports System.ComponentModel
Namespace AudioEffects
''' <summary>
''' Represents an audio effect.
''' </summary>
<Serializable()>
Public MustInherit Class AudioEffect
	Implements INotifyPropertyChanged

	''' <summary>
	''' Processes the audio buffer.
	''' </summary>
	''' <param name="buffer">The buffer to process.</param>
	''' <param name="start">The sample to start at.</param>
	''' <param name="len">The number of samples.</param>
	Public MustOverride Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)

	''' <summary>
	''' Processes the audio buffer.
	''' </summary>
	''' <param name="buffer">The buffer to process.</param>
	''' <param name="start">The sample to start at.</param>
	''' <param name="len">The number of samples.</param>
	Public Overridable Sub ProcessBuffers(ByRef buffer As Short()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		' Works on Integer copies of every channel so an effect can push samples past the 16-bit
		' range without wrapping before the result is clamped.
		Dim intBuff(buffer.Length - 1)() As Integer
		For i As Integer = 0 To buffer.Length - 1
			Dim chan(buffer(i).Length - 1) As Integer
			Array.Copy(buffer(i), chan, chan.Length)
			intBuff(i) = chan
		Next
		ProcessBuffers(intBuff, start, len, progress)
		For i As Integer = 0 To buffer.Length - 1
			' Only start..start+len-1 is clamped and written back; samples outside the section
			' keep their old values. Example: 40000 becomes 32767 and -40000 becomes -32768.
			For j As Integer = start To start + len - 1
				If intBuff(i)(j) < Short.MinValue Then intBuff(i)(j) = Short.MinValue
				If intBuff(i)(j) > Short.MaxValue Then intBuff(i)(j) = Short.MaxValue
				buffer(i)(j) = CShort(intBuff(i)(j))
			Next
		Next
	End Sub

	Private _sampleRate As Integer

	''' <summary>
	''' The samples per second.
	''' </summary>
	Public Overridable Property SampleRate() As Integer
		Get
			Return _sampleRate
		End Get
		Set(value As Integer)
			_sampleRate = value
		End Set
	End Property

	''' <summary>
	''' Occurs when a property is changed.
	''' </summary>
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
End Namespace
