''' <summary>
''' Captures mono 16-bit audio and estimates the dominant pitch of each captured buffer. It runs an
''' FFT magnitude over the samples and takes the strongest bin below a cutoff. The constructor picks
''' WASAPI capture when the OS major version is above 6 and the wave-in API otherwise.
''' StartMonitoring and StopMonitoring toggle capture behind a flag, so repeated calls are ignored.
''' Each DataAvailable call advances the byte count behind Position, updates MaxFreq and then raises
''' FrequencyUpdated, even when the FFT library throws one of its CUDA exceptions, in which case
''' MaxFreq keeps its previous value.
''' </summary>
Public Class FrequencyMonitor
	Implements IDisposable

	Public Event FrequencyUpdated As EventHandler

	Private fft As ZFFT.ComplexFFT
	Private fftLength As Integer
	Private _maxFreq As Double

	Private WithEvents _waveIn As ZAudio.Wave.IWaveIn

	Private CaptureBufferSize As Integer = 0
	Private NextCaptureOffset As Integer = 0
	Private inputFormat As ZAudio.Wave.WaveFormat
	Private pos As Integer = 0

	Private Const MaxDetectFreq As Double = 1300
	Private Const MinDetectFreq As Double = 60

	Public Sub New(ByVal format As ZAudio.Wave.WaveFormat)
		inputFormat = format
		' Mono is required because DataAvailable treats every two bytes as one sample.
		If format.Channels <> 1 Then
			Throw New NotSupportedException("Frequency can only be monitored on mono devices.")
		End If
		If Environment.OSVersion.Version.Major > 6 Then
			_waveIn = New ZAudio.CoreAudioApi.WasapiCapture()
		Else
			_waveIn = New ZAudio.Wave.WaveIn(ZAudio.Wave.WaveCallbackInfo.FunctionCallback)
			DirectCast(_waveIn, ZAudio.Wave.WaveIn).BufferMillisconds = 200
		End If
		_waveIn.WaveFormat = format
	End Sub

	Private Sub waveIn_DataAvailable(ByVal sender As Object, ByVal e As ZAudio.Wave.WaveInEventArgs) Handles _waveIn.DataAvailable
		If e.BytesRecorded <= 0 Then Exit Sub
		pos += e.BytesRecorded
		Using stm As New IO.MemoryStream(e.Buffer)
			Try
				' The FFT is rebuilt only when the sample count changes, so a run of equal-sized
				' buffers reuses one instance.
				If fft Is Nothing OrElse fftLength <> e.BytesRecorded \ 2 Then
					If fft IsNot Nothing Then fft.Dispose()
					fftLength = e.BytesRecorded \ 2
					fft = ZFFT.FFTFactory.CreateComplexFFT(e.BytesRecorded \ 2)
				End If
				' For example, 8820 recorded bytes give 4410 samples.
				Dim sampleBuf() As Double = New Double(e.BytesRecorded \ 2 - 1) {}

				Using reader As New IO.BinaryReader(stm)
					For i As Integer = 0 To sampleBuf.Length - 1
						' Dividing by Short.MaxValue scales samples to roughly -1 to 1.
						sampleBuf(i) = reader.ReadInt16 / Short.MaxValue
					Next
				End Using
				' From here on, sampleBuf is read as the magnitude spectrum.
				fft.Magnitude(sampleBuf)

				' Bin i stands for i times SampleRate divided by the sample count, so this is the
				' bin just past MaxDetectFreq, capped at the buffer length. For example, 4410
				' samples at 44100 Hz gives 1300*4410/44100+1 = 131, so bins 1 to 130 are searched
				' at 10 Hz each.
				Dim indexEnd As Integer = CInt(Math.Min(sampleBuf.Length, (MaxDetectFreq * sampleBuf.Length) / Format.SampleRate + 1))
				Dim maxO As Double = 0.0
				Dim maxI As Double = 0.0
				' Bin 0 holds the DC term and is skipped.
				For i As Integer = 1 To indexEnd - 1
					If Math.Abs(sampleBuf(i)) > maxI Then
						maxI = sampleBuf(i)
						maxO = i
					End If
				Next

				' A peak below 0.01 counts as silence and reports -1. This also happens when no
				' bin rose above zero and maxO stayed 0.
				If sampleBuf(CInt(maxO)) < 0.01 Then
					_maxFreq = -1
					Exit Try
				End If

				' For example, bin 44 of 4410 samples at 44100 Hz gives 44/4410*44100 = 440 Hz.
				_maxFreq = (maxO / sampleBuf.Length) * Format.SampleRate

				' Peaks under 60 Hz are also reported as -1, so -1 always means no pitch was
				' detected.
				If _maxFreq < MinDetectFreq Then
					_maxFreq = -1
				End If
			Catch ex As ZFFT.CudaException
			Catch ex As ZFFT.CudaFFTException
			End Try
		End Using
		RaiseEvent FrequencyUpdated(Me, New EventArgs())
	End Sub

	Public ReadOnly Property Format() As ZAudio.Wave.WaveFormat
		Get
			Return _waveIn.WaveFormat
		End Get
	End Property

	Public Sub StartMonitoring()
		If RecordingStarted Then Exit Sub
		_recordingStarted = True
		_waveIn.StartRecording()
	End Sub

	Public Sub StopMonitoring()
		If RecordingStarted = False Then Exit Sub
		_recordingStarted = False
		_waveIn.StopRecording()
	End Sub

	Public ReadOnly Property RecordingStarted() As Boolean
		Get
			Return _recordingStarted
		End Get
	End Property

	Public ReadOnly Property Position() As Double
		Get
			' pos counts bytes, so dividing by BlockAlign gives frames and dividing again by
			' SampleRate gives seconds. For example, 88200 bytes of 16-bit mono at 44100 Hz is 1
			' second.
			Return (pos / Format.BlockAlign) / Format.SampleRate
		End Get
	End Property

	Public ReadOnly Property MaxFreq() As Double
		Get
			Return _maxFreq
		End Get
	End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

	Private _recordingStarted As Boolean

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' Capture is stopped before the capture device is disposed.
				If RecordingStarted Then
					StopMonitoring()
				End If
				If _waveIn IsNot Nothing Then
					_waveIn.Dispose()
					_waveIn = Nothing
				End If
				If fft IsNot Nothing Then
					fft.Dispose()
					fft = Nothing
				End If
			End If
		End If
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region
#End Region

End Class
