' Compresses each channel sample by sample. The level is measured over an RMS window, smoothed by
' an attack/release envelope, and mapped to a gain through a log-domain threshold and ratio with
' an optional soft knee. InitializeProcessing caches every coefficient and the per-channel state,
' so property changes take effect only at its next call, and ProcessBufferSections must follow it
' with the same channel count. With Stereo_Linking, all channels share the smallest gain of each
' sample.
Imports ZMaestro.AudioEffects
Namespace AudioEffects
''' <summary>
''' Represents a digital compressor.
''' </summary>
<Serializable()>
<AudioEffectAttribute("Compressor/Limiter", "Prevents clipping and reduces the dynamic range of audio.")>
Public Class Compressor
	Inherits LiveAudioEffect

	Private _rmsSamples As Double
	Private _outputGain As Double
	Private _softKnee As Double
	Private _stereoLink As Boolean = True
	Private _release As Double = 100
	Private _attack As Double = 0
	Private _ratio As Double = 4
	Private _threshold As Double = -3

	''' <summary>
	''' Length of the RMS window; 0 makes the detector return the plain absolute sample.
	''' </summary>
	<AudioEffectPropertyAttribute("Smooths the gain changes, lessening the effect of the compressor.", 100, 0, 0, "samples", 1)>
	Public Property RMS_Samples As Double
		Get
			Return _rmsSamples
		End Get
		Set(value As Double)
			_rmsSamples = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("Amplifies the output to make up for the compression.", 30, -30, 1, "dB", 1)>
	Public Property Output_Gain As Double
		Get
			Return _outputGain
		End Get
		Set(value As Double)
			_outputGain = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The softness of the compressor knee.", 6, 0, 1, "dB", 1)>
	Public Property Soft_Knee As Double
		Get
			Return _softKnee
		End Get
		Set(value As Double)
			_softKnee = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("Attenuates audio equally across channels.", 1, 0, 0)>
	Public Property Stereo_Linking As Boolean
		Get
			Return _stereoLink
		End Get
		Set(value As Boolean)
			_stereoLink = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The amount of time it takes to reach the full compression ratio.", 100, 0, 1, "ms")>
	Public Property Release As Double
		Get
			Return _release
		End Get
		Set(value As Double)
			_release = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The amount of time it takes to reach the full compression ratio.", 100, 0, 1, "ms")>
	Public Property Attack As Double
		Get
			Return _attack
		End Get
		Set(value As Double)
			_attack = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The ratio of compression.", 60, 1, 1)>
	Public Property Ratio() As Double
		Get
			Return _ratio
		End Get
		Set(value As Double)
			_ratio = value
		End Set
	End Property

	<AudioEffectPropertyAttribute("The volume level to start compressing.", 0, -20, 1, "dB", 1)>
	Public Property Threshold() As Double
		Get
			Return _threshold
		End Get
		Set(value As Double)
			_threshold = value
		End Set
	End Property

	''' <summary>
	''' Processes the audio buffer.
	''' </summary>
	''' <param name="buffer">The buffer to process.</param>
	''' <param name="start">The sample to start at.</param>
	''' <param name="len">The number of samples.</param>
	Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), start As Integer, len As Integer, Optional progress As Progress.BackgroundTaskProgress = Nothing)
		InitializeProcessing(buffer.Length)
		ProcessBufferSections(buffer, start, len)
	End Sub

	''' <summary>
	''' Copies settings only; the clone needs InitializeProcessing before processing sections.
	''' </summary>
	Public Overrides Function Clone() As Object
		Dim c As New Compressor
		c.Ratio = Ratio
		c.Threshold = Threshold
		c.Stereo_Linking = Stereo_Linking
		c.RMS_Samples = RMS_Samples
		c.Output_Gain = Output_Gain
		c.Soft_Knee = Soft_Knee
		c.Release = Release
		c.Attack = Attack
		c.SampleRate = SampleRate
		Return c
	End Function

	''' <summary>
	''' Represents a Root Mean Square algorithm.
	''' </summary>
	<Serializable()>
	Private Class RootMeanSquare
		''' <summary>
		''' Ring of squared samples with a running sum, so each Process call subtracts the oldest
		''' square and adds the newest. With size 2 and inputs 0.5 then 0.5, the sum reaches 0.5 and
		''' the result is sqrt(0.5 / 2) = 0.5.
		''' </summary>
		Private buffer As Double()
		Private currInd As Integer = 0
		Private sum As Double

		Public Sub New(size As Integer)
			ReDim buffer(size - 1)
		End Sub

		Public Function Process(newSample As Double) As Double
			If buffer.Length = 0 Then Return Math.Abs(newSample)
			currInd += 1
			If currInd >= buffer.Length Then currInd = 0
			sum -= buffer(currInd)
			buffer(currInd) = newSample * newSample
			sum += buffer(currInd)
			' Repeated adding and subtracting can leave a tiny negative rounding residue, which
			' would make Sqrt return NaN.
			If sum < 0 Then sum = 0.0
			Return Math.Sqrt(sum / buffer.Length)
		End Function

		Public Property Size() As Integer
			Get
				Return buffer.Length
			End Get
			Set(value As Integer)
				' Resizing discards the history, so the sum and index restart with the empty
				' buffer.
				sum = 0.0
				ReDim buffer(value - 1)
				currInd = 0
			End Set
		End Property
	End Class

	Public Overrides Sub InitializeProcessing(Optional channels As Integer = 1)
		ReDim chanEnv(channels - 1)
		ReDim chanRMS(channels - 1)
		For i As Integer = 0 To channels - 1
			chanRMS(i) = New RootMeanSquare(CInt(_rmsSamples))
		Next
		_thresholdLog = Math.Log(AudioVisualization.DecibelToFactor(_threshold))
		' One-pole coefficient exp(-1 / time in samples): 100 ms at 44100 Hz is 4410 samples,
		' giving about 0.99977. An attack of 0 divides -1 by 0.0, giving negative infinity and a
		' coefficient of 0, so the envelope jumps straight to the level.
		_attackDelta = Math.Exp(-1 / (_attack / 1000 * SampleRate))
		_releaseDelta = Math.Exp(-1 / (_release / 1000 * SampleRate))
		_softKneeLog = Math.Log(AudioVisualization.DecibelToFactor(_softKnee))
		' The soft knee spans lowClip to highClip around the threshold; ln(highClip) equals
		' _thresholdLog + _softKneeLog.
		highClip = AudioVisualization.DecibelToFactor(_threshold) * AudioVisualization.DecibelToFactor(_softKnee)
		lowClip = AudioVisualization.DecibelToFactor(_threshold) * AudioVisualization.DecibelToFactor(-_softKnee)
		' Log-domain slope above the knee: a ratio of 4 gives -0.75, and a ratio of 1 gives 0,
		' meaning no compression.
		r = -(1 - 1 / Ratio)
		_outputRatio = AudioVisualization.DecibelToFactor(_outputGain)
	End Sub

	Private chanEnv() As Double
	Private chanRMS() As RootMeanSquare
	Private _thresholdLog As Double
	Private _attackDelta As Double
	Private _releaseDelta As Double
	Private _softKneeLog As Double
	Private highClip As Double
	Private lowClip As Double
	Private r As Double
	Private _outputRatio As Double

	''' <summary>
	''' Processes the audio buffer.
	''' </summary>
	''' <param name="buffer">The buffer to process.</param>
	''' <param name="start">The sample to start at.</param>
	''' <param name="len">The number of samples.</param>
	Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), start As Integer, len As Integer)
		For i As Integer = start To start + len - 1
			Dim gain As Double() = New Double(buffer.Length - 1) {}
			For c As Integer = 0 To buffer.Length - 1
				'Read the input sample
				Dim x As Double = buffer(c)(i) / 32767

				'Calculate the compression factor
				Dim s As Double = chanRMS(c).Process(x)

				'Calculate attack/release coefficient
				Dim ar As Double = CDbl(IIf(s > chanEnv(c), _attackDelta, _releaseDelta))

				'Smooth the factor and avoid subnormal numbers
				chanEnv(c) = (1 - ar) * s + ar * chanEnv(c)
				If chanEnv(c) < 0 OrElse Double.IsInfinity(chanEnv(c)) Then chanEnv(c) = 0

				'Calculate the gain based on envelope detector value
				gain(c) = 1.0
				If chanEnv(c) >= highClip Then
					' Equivalent to (env / threshold)^r: at ratio 4, an envelope twice the
					' threshold gives 2^-0.75 ≈ 0.595.
					gain(c) = Math.Exp((Math.Log(chanEnv(c)) - _thresholdLog) * r)
				ElseIf chanEnv(c) >= lowClip Then
					Dim ks As Double = Math.Log(chanEnv(c)) - _thresholdLog + _softKneeLog
					' Quadratic knee in the log domain: ks is 0 (gain 1) a knee's width below the
					' threshold. At highClip, ks is 2·_softKneeLog, giving exp(_softKneeLog·r),
					' the same gain the upper branch gives there, so the curve has no step.
					gain(c) = Math.Exp(ks * ks * r / 4 / _softKneeLog)
				End If

				If Not Stereo_Linking Then
					' Unlinked channels are scaled right away by their own gain and the output
					' gain.
					buffer(c)(i) = CInt(gain(c) * buffer(c)(i) * _outputRatio)
				End If
			Next
			If Stereo_Linking Then
				' Linked: every channel gets the smallest gain of this sample, so gains of 0.5 and
				' 0.9 both become 0.5 and the stereo balance does not shift.
				Dim minGain As Double = 1.0
				For c As Integer = 0 To buffer.Length - 1
					If gain(c) < minGain Then minGain = gain(c)
				Next
				For c As Integer = 0 To buffer.Length - 1
					buffer(c)(i) = CInt(minGain * buffer(c)(i) * _outputRatio)
				Next
			End If
		Next
	End Sub

End Class
End Namespace
