' Audio effects that rewrite, in place, the samples from start to start+len-1 in every channel of
' an array of per-channel integer sample arrays. The filters, Level and StereoWiden work in two
' steps: ProcessBuffers calls InitializeProcessing with the channel count to reset per-channel
' state, then calls ProcessBufferSections. Later ProcessBufferSections calls continue from the
' state the previous section left. Where an effect works in floating point, samples are divided by
' Short.MaxValue to get roughly -1..1 and multiplied back afterwards.
Imports System.Windows.Forms
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel

Namespace AudioEffects
''' <summary>
''' First-order high-pass filter that keeps each channel's previous input and output between
''' sections, so consecutive ProcessBufferSections calls filter one continuous signal as long as
''' Frequency and SampleRate stay the same.
''' </summary>
<Serializable(), AudioEffect("High Pass Filter", "Attenuates frequencies below a certain cut-off.")> _
Public Class HighPassFilter
    Inherits LiveAudioEffect

    <AudioEffectProperty("The cut-off frequency.", 20000.0#, 10, 0, "hertz", 100.0#)> _
    Public Property Frequency() As Double
        Get
            Return m_Frequency
        End Get
        Set(ByVal value As Double)
            m_Frequency = value
        End Set
    End Property
    Private m_Frequency As Double = 10000

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        InitializeProcessing(buffer.Length)
        ProcessBufferSections(buffer, start, len)
    End Sub

    Public Overrides Function Clone() As Object
        Dim p As New HighPassFilter()
        p.m_Frequency = Me.m_Frequency
        Return p
    End Function

    Public Overrides Sub InitializeProcessing(Optional ByVal channels As Integer = 1)
        ' Column 0 holds each channel's previous output and column 1 its previous input; ReDim
        ' leaves every entry Nothing, which marks a channel's first sample.
        ReDim prevSamples(channels - 1, 1)
    End Sub

    Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer)
        For c = 0 To buffer.Length - 1
            ' At 10000 Hz and a SampleRate of 44100, RC ≈ 1.59e-5, dT ≈ 2.27e-5 and alpha ≈ 0.41;
            ' because alpha is recomputed on every call, a Frequency change applies from the next
            ' section.
            Dim RC = 1 / (2 * Math.PI * m_Frequency)
            Dim dT = 1 / SampleRate
            Dim alpha = RC / (RC + dT)
            For i = start To start + len - 1
                Dim temp = buffer(c)(i)
                ' The first sample after InitializeProcessing has no history and passes through
                ' unchanged; after that y[i] = alpha * (y[i-1] + x[i] - x[i-1]), so a constant
                ' input decays towards zero.
                If prevSamples(c, 0) IsNot Nothing Then
                    buffer(c)(i) = alpha * (prevSamples(c, 0) + buffer(c)(i) - prevSamples(c, 1))
                End If
                ' temp keeps the unfiltered input, because buffer(c)(i) already holds the rounded
                ' output that the next sample's recurrence needs in column 0.
                prevSamples(c, 0) = buffer(c)(i)
                prevSamples(c, 1) = temp
            Next
        Next
    End Sub

    Private prevSamples As Integer?(,)
End Class

''' <summary>
''' Levels audio by passing each normalised sample through a symmetric piecewise-linear curve of six
''' segments, once per pass. InitializeProcessing must run first because it builds the segment
''' offsets and sizes gFrameSum for the channel count.
''' </summary>
<Serializable(), AudioEffect("Level", "Levels out the audio to give it a more consistent volume. Useful before normalizing.")> _
Public Class Level
    Inherits LiveAudioEffect

    'Functions to level audio 
    Const LEVELER_FACTORS As Integer = 6 '//Number of factors
    ''' <summary>
    ''' Upper magnitude bound of each segment; InitializeProcessing overwrites index 1 with the
    ''' noise threshold, and that threshold is read nowhere else, so a NoiseThreshold change applies
    ''' only after the next InitializeProcessing.
    ''' </summary>
    Private gLimit() As Double = {0.0001, 0, 0.1, 0.3, 0.5, 1}
    Private gAdjLimit(5), gAddOnValue(5) As Double
    ''' <summary>
    ''' Slope per segment; for example, magnitudes between the threshold and 0.3 are scaled by 1.2,
    ''' and those above 0.5 by 0.8.
    ''' </summary>
    Private gAdjFactor() As Double = {0.8, 1, 1.2, 1.2, 1, 0.8}
    Private gFrameSum As New Collection(Of Double)

    Private mLevellerDbChoiceIndex As Integer
    Private mLevellerNumPasses As Integer = 3 'default is 3
    Private mLevellerDbSilenceThreshold As Double = Db2Signal(10)

    Private Shared Db2Signal() As Double = _
    {0.1, 0.0562, 0.0316, 0.0178, 0.01, 0.00562, 0.00316, _
      0.00178, 0.001, 0.000562, 0.000316, 0.000178, 0.0001, 0.0}

    Public Overrides Sub InitializeProcessing(Optional ByVal channels As Integer = 1)
        gFrameSum.Clear()
        For channel = 1 To channels
            gFrameSum.Add(0)
        Next

        gLimit(1) = mLevellerDbSilenceThreshold

        ' Chooses each offset so that neighbouring segments meet: offset(i) = gAdjLimit(i-1) -
        ' factor(i) * gLimit(i-1), and gAdjLimit(i) is the curve's output at gLimit(i). With the
        ' default threshold 0.000316: gAdjLimit(0) = 0.00008, gAddOnValue(1) = -0.00002,
        ' gAdjLimit(1) = 0.000296 and gAddOnValue(2) ≈ -0.0000832.
        Dim x = 0
        Dim addOnValue As Double = 0
        Dim limitBefore As Double = 0
        Dim limitAfter = gLimit(0)
        gAddOnValue(0) = addOnValue
        Dim AdjLimitBefore As Double = 0
        Dim factor = gAdjFactor(0)
        Dim AdjLimit = gLimit(0) * factor
        Dim prevAdjLimit = AdjLimit
        gAdjLimit(0) = AdjLimit

        Dim i = 1
        Do
            x = i - 1

            factor = gAdjFactor(i)

            AdjLimitBefore = gAdjLimit(x)
            limitBefore = gLimit(x)
            limitAfter = gLimit(i)
            prevAdjLimit = gAdjLimit(x)
            addOnValue = prevAdjLimit - (factor * limitBefore)
            AdjLimit = (factor * limitAfter) + addOnValue

            gAddOnValue(i) = addOnValue
            gAdjLimit(i) = (factor * limitAfter) + addOnValue
            i += 1
        Loop Until i > 5

    End Sub

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        InitializeProcessing(buffer.Length)
        ProcessBufferSections(buffer, start, len)
    End Sub

    Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer)
        ProcessBufferSections(buffer, start, len, Nothing)
    End Sub
    ''' <summary>
    ''' For each channel, each pass runs over the whole section before the next pass starts, so with
    ''' 3 passes every sample goes through LevelOneFrame three times. Progress is reported on sample
    ''' indexes that are multiples of 200.
    ''' </summary>
    Public Overloads Sub ProcessBufferSections(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, ByVal progress As Progress.IProgressReceiver)
        For channel = 0 To buffer.Length - 1
            For i = 0 To mLevellerNumPasses - 1
                For j = start To start + len - 1
                    Dim val = buffer(channel)(j) / CDbl(Short.MaxValue)
                    Dim lvledVal = LevelOneFrame(val, channel)
                    buffer(channel)(j) = lvledVal * Short.MaxValue
                    If progress IsNot Nothing AndAlso j Mod 200 = 0 Then
                        progress.SetProgress((CDbl((i * (j - start))) / len) / mLevellerNumPasses)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the first segment whose bound is at or above the magnitude. It scales the sample by
    ''' that segment's slope and adds the offset with the sample's sign, so -x maps to the negative
    ''' of x's result. Example with default settings: 0.05 falls in segment 2 and becomes 0.05 * 1.2
    ''' - 0.0000832 ≈ 0.0599.
    ''' </summary>
    Private Function LevelOneFrame(ByVal frameInBuffer As Double, ByVal channel As Integer) As Double
        Dim frame As Double = frameInBuffer
        Dim sign As Double
        If frame < 0 Then
            sign = -1
        Else
            sign = 1
        End If
        Dim absFrame = Math.Abs(frame)
        gFrameSum(channel) += absFrame

        For i = 0 To LEVELER_FACTORS - 1
            If absFrame <= gLimit(i) Then
                frame *= gAdjFactor(i)
                frame += gAddOnValue(i) * sign
                Return frame
            End If
        Next
        ' Only reached when the magnitude exceeds 1. The result is then 0.99 with the sample's sign.
        Return 0.99 * sign
    End Function

    Private _noiseThreshold As Integer = -70
    <AudioEffectProperty("The threshold for noise.", -20, -75, 0, "dB", 5)>
    Public Property NoiseThreshold() As Double
        Get
            Return _noiseThreshold
        End Get
        Set(value As Double)
            ' Example: -70 gives (70 - 20) / 5 = 10, which matches the field's default
            ' Db2Signal(10); -20 gives index 0 and -75 gives index 11. The value is stored in an
            ' Integer field, so it is rounded.
            _noiseThreshold = value
            'Remove 'value' from negative to make it positive.
            'Convert Db to DbIndex and get new value
            mLevellerDbSilenceThreshold = Db2Signal(CInt((-value - 20) / 5))
        End Set
    End Property

    <AudioEffectProperty("The number of passes to make.", 6, 1, 0, "passes")>
    Public Property Passes() As Double
        Get
            Return mLevellerNumPasses
        End Get
        Set(value As Double)
            mLevellerNumPasses = value
        End Set
    End Property

    ''' <summary>
    ''' Copies settings through the properties, so the clone's silence threshold is recomputed from
    ''' NoiseThreshold; its curve is built when InitializeProcessing runs on it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim l As New Level()
        l.NoiseThreshold = Me.NoiseThreshold
        l.Passes = Me.Passes
        l.SampleRate = Me.SampleRate
        Return l
    End Function
End Class

''' <summary>
''' First-order low-pass filter that keeps each channel's previous output across sections.
''' </summary>
<Serializable(), AudioEffect("Low Pass Filter", "Attenuates frequencies above a certain cut-off.")> _
Public Class LowPassFilter
    Inherits LiveAudioEffect

    <AudioEffectProperty("The cut-off frequency.", 20000.0#, 10, 0, "hertz", 100.0#)> _
    Public Property Frequency() As Double
        Get
            Return m_Frequency
        End Get
        Set(ByVal value As Double)
            m_Frequency = value
        End Set
    End Property
    Private m_Frequency As Double = 10000

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        InitializeProcessing(buffer.Length)
        ProcessBufferSections(buffer, start, len)
    End Sub

    Public Overrides Function Clone() As Object
        Dim p As New LowPassFilter
        p.m_Frequency = Me.m_Frequency
        Return p
    End Function

    Public Overrides Sub InitializeProcessing(Optional ByVal channels As Integer = 1)
        ReDim prevSamples(channels - 1)
    End Sub

    Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer)
        For c = 0 To buffer.Length - 1
            Dim RC = 1 / (2 * Math.PI * m_Frequency)
            Dim dT = 1 / SampleRate
            ' At 10000 Hz and 44100 samples per second, alpha ≈ 0.59; lower cut-offs give a
            ' smaller alpha and heavier smoothing.
            Dim alpha = dT / (RC + dT)
            For i = start To start + len - 1
                ' The first sample after InitializeProcessing passes through. After that, each
                ' output moves alpha of the way from the previous output towards the input: a
                ' previous output of 1000, an input of 2000 and alpha 0.5 give 1500.
                If prevSamples(c) IsNot Nothing Then
                    buffer(c)(i) = prevSamples(c) + alpha * (buffer(c)(i) - prevSamples(c))
                End If
                prevSamples(c) = buffer(c)(i)
            Next
        Next
    End Sub
    Private prevSamples As Integer?()
End Class

''' <summary>
''' Overwrites every sample in the range with uniform random values across the Short range and
''' discards the input.
''' </summary>
<Serializable(), AudioEffect("White Noise", "Generates a white noise signal. White noise is equally loud at all frequencies.")> _
Public Class WhiteNoise
    Inherits AudioEffect

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        Dim rnd As New Random
        For Each channelData In buffer
            For i = start To start + len - 1
                'Gives random values between -1.0 and 1.0
                channelData(i) = CShort((rnd.NextDouble * 2 - 1) * Short.MaxValue)
            Next
        Next
    End Sub
End Class

''' <summary>
''' Random walk per channel, starting at 0 in each channel: every step adds a uniform value in
''' [-Variance, Variance], and the running value replaces the input, scaled by Short.MaxValue.
''' </summary>
<AudioEffect("Red Noise", "Generates a red/Brownian noise signal with the desired variance. Red noise is equally " + _
"loud at each octave, meaning the relationship between frequency and volume is logarithmic.")> _
Public Class RedNoise
    Inherits AudioEffect

    <AudioEffectProperty("The amount of deviation per sample.", 1.0, 0.0001, 4, "", 0.01)> _
    Public Property Variance() As Double
        Get
            Return m_Variance
        End Get
        Set(ByVal value As Double)
            m_Variance = value
        End Set
    End Property
    Private m_Variance As Double = 0.07

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        Dim value As Double
        For Each c In buffer
            value = 0.0
            Dim rnd As New Random
            For i = start To start + len - 1
                value += ((rnd.NextDouble * 2.0) - 1) * Variance
                ' The walk stops at the limits instead of wrapping: with Variance 0.07, 0.98 plus
                ' a step of 0.05 becomes 1.0 and is written as 32767.
                value = Math.Max(value, -1.0)
                value = Math.Min(1.0, value)
                c(i) = value * Short.MaxValue
            Next
        Next
    End Sub
End Class

''' <summary>
''' Pitch-shifts each channel separately with its own DIRACProcess set to TimeFactor 1. The pitch is
''' scaled by 2^(Semitones/12): 12 gives 2, -12 gives 0.5 and 7 about 1.498.
''' </summary>
<Serializable(), AudioEffect("Pitch Shift", "Changes the pitch of the audio without changing timing.")> _
Public Class PitchShift
    Inherits AudioEffect

    <AudioEffectProperty("The number of half-notes to change the pitch by.", 12.0, -12.0, 2, "semitones", 1.0)> _
    Public Property Semitones() As Double
        Get
            Return m_Semitones
        End Get
        Set(ByVal value As Double)
            m_Semitones = value
        End Set
    End Property
    Private m_Semitones As Double

    ''' <summary>
    ''' Set only while ProcessBuffers runs, so that the progress handler can reach it.
    ''' </summary>
    <NonSerialized()> _
    Private m_ProgressChange As Progress.BackgroundTaskProgress

    ''' <summary>
    ''' Passes the processor's progress on, clamped to 1, and turns a pending cancellation into
    ''' cancel; does nothing when no progress object was given.
    ''' </summary>
    Private Sub ReportDIRACProgress(ByVal progress As Double, ByRef cancel As Boolean)
        If m_ProgressChange IsNot Nothing Then
            m_ProgressChange.SetProgress(Math.Min(1, progress))
            cancel = m_ProgressChange.IsCancelPending()
        End If
    End Sub
    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        m_ProgressChange = progress

        For Each c In buffer
            Dim d As New ZAudio.Utils.DIRACProcess(ZAudio.Utils.DIRACProcess.Lambda.augio12, ZAudio.Utils.DIRACProcess.Quality.HI, SampleRate)
            d.PitchFactor = Math.Pow(2, Me.Semitones / 12)
            d.TimeFactor = 1

            AddHandler d.UpdateProgress, AddressOf ReportDIRACProgress

            Dim dataOrig(len - 1) As Single
            'Copy to float
            For i = start To start + len - 1
                ' Converts to Single in [-1, 1], clamping any value beyond the Short range.
                dataOrig(i - start) = Math.Max(-1.0F, Math.Min(1.0F, c(i) / Short.MaxValue))
            Next

            Dim dataProcessed() As Single = d.ProcessData(dataOrig)
            RemoveHandler d.UpdateProgress, AddressOf ReportDIRACProgress
            d.Dispose()

            ' Copies back at most len samples: if the output is shorter, the remaining original
            ' samples stay in place; if it is longer, it is cut off.
            For i = 0 To Math.Min(dataProcessed.Length, len) - 1
                c(i + start) = Math.Round(dataProcessed(i) * Short.MaxValue)
            Next
        Next
        m_ProgressChange = Nothing
    End Sub
End Class

''' <summary>
''' Mid/side widening: mid is the average of the pair, side is half the difference, and side is
''' scaled by Amount. Amount 1 leaves the pair about unchanged and 0 makes both channels equal.
''' Example: L 1000, R 200 and Amount 1.5 give M 600 and S 400, so L becomes 1200 and R becomes 0.
''' </summary>
<AudioEffect("Stereo Widen", "Gives the effect of a wider speaker configuration.")> _
Public Class StereoWiden
    Inherits LiveAudioEffect

    Public Overrides Function Clone() As Object
        Dim w As New StereoWiden
        w.Amount = Me.Amount
        Return w
    End Function

    <AudioEffectProperty("The amount of widening.", 2.0, 0.0, 2)> _
    Public Property Amount() As Double
        Get
            Return _amount
        End Get
        Set(ByVal value As Double)
            _amount = value
        End Set
    End Property
    Private _amount As Double = 1.5

    ''' <summary>
    ''' ProcessBufferSections reads buffer(0) and buffer(1) directly and relies on this check having
    ''' passed.
    ''' </summary>
    Public Overrides Sub InitializeProcessing(Optional ByVal channels As Integer = 1)
        If channels <> 2 Then
            Throw New ArgumentException("Stereo widening only works with two channels.", "channels")
        End If
    End Sub

    Public Overrides Sub ProcessBuffers(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer, Optional ByVal progress As Progress.BackgroundTaskProgress = Nothing)
        InitializeProcessing(buffer.Length)
        ProcessBufferSections(buffer, start, len)
    End Sub

    Public Overrides Sub ProcessBufferSections(ByRef buffer As Integer()(), ByVal start As Integer, ByVal len As Integer)
        For i = start To start + len - 1
            ' Division gives a Double that is rounded to Integer, so an odd sum loses up to half a
            ' unit.
            Dim M As Integer = (buffer(0)(i) + buffer(1)(i)) / 2
            Dim S As Integer = (buffer(0)(i) - buffer(1)(i)) / 2
            buffer(0)(i) = M + S * _amount
            buffer(1)(i) = M - S * _amount
        Next
    End Sub
End Class
End Namespace
