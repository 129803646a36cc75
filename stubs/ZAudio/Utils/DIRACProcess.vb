' Stand-in for ZAudio's DIRACProcess, which wrapped a native time-stretch library that can't be had:
' a small time stretch (WSOLA: overlap-add of Hann-windowed frames placed where they best fit the
' previous one) followed by a linear resampling for the pitch. Output length is the input length
' times TimeFactor; pitch is multiplied by PitchFactor.
Namespace ZAudio.Utils

    Public Class DIRACProcess
        Implements IDisposable

        Public Enum Lambda
            Lambda4
            augio12
        End Enum

        Public Enum Quality
            Normal
            HI
        End Enum

        Public Event UpdateProgress(ByVal progress As Double, ByRef cancel As Boolean)

        Private ReadOnly _quality As Quality
        Private ReadOnly _sampleRate As Integer

        Public Property PitchFactor As Double = 1
        Public Property TimeFactor As Double = 1

        Public Sub New(ByVal lambda As Lambda, ByVal quality As Quality, ByVal sampleRate As Integer)
            _quality = quality
            _sampleRate = sampleRate
        End Sub

        ''' <summary>
        ''' Processes one channel of samples (-1..1) and returns the new samples.
        ''' </summary>
        Public Function ProcessData(ByVal data() As Single) As Single()
            If PitchFactor = 1 AndAlso TimeFactor = 1 Then Return DirectCast(data.Clone(), Single())
            Dim stretched = Stretch(data, TimeFactor * PitchFactor)
            If stretched Is Nothing Then Return New Single() {}
            If PitchFactor = 1 Then Return stretched
            ' Reading the stretched samples PitchFactor times as fast brings the length back to
            ' input × TimeFactor and raises the pitch by PitchFactor.
            Dim outLen = CInt(Math.Round(stretched.Length / PitchFactor))
            Dim result(outLen - 1) As Single
            For j = 0 To outLen - 1
                Dim p = j * PitchFactor
                Dim k = CInt(Math.Floor(p))
                Dim t = CSng(p - k)
                Dim a = If(k < stretched.Length, stretched(k), 0.0F)
                Dim b = If(k + 1 < stretched.Length, stretched(k + 1), 0.0F)
                result(j) = a * (1 - t) + b * t
            Next
            Return result
        End Function

        ''' <summary>
        ''' Changes the length by <paramref name="factor"/> and keeps the pitch. Returns Nothing when cancelled.
        ''' </summary>
        Private Function Stretch(ByVal x() As Single, ByVal factor As Double) As Single()
            Dim outLen = CInt(Math.Round(x.Length * factor))
            ' Frames of about 40 ms overlap by half; Hann windows at half overlap add up to 1.
            Dim hop = Math.Max(CInt(_sampleRate * 0.02), 16)
            Dim n = hop * 2
            Dim tolerance = hop \ 2
            Dim searchStep = If(_quality = Quality.HI, 1, 2)
            Dim sampleStep = If(_quality = Quality.HI, 2, 4)
            Dim win(n - 1) As Single
            For i = 0 To n - 1
                win(i) = CSng(0.5 - 0.5 * Math.Cos(2 * Math.PI * i / n))
            Next
            Dim output(outLen - 1) As Single
            Dim frames = outLen \ hop + 2
            Dim prevStart As Integer = 0
            For k = 0 To frames - 1
                ' Output frame k is centred on k × hop; its input frame on k × hop / factor.
                Dim outStart = k * hop - hop
                Dim start = CInt(Math.Round(k * hop / factor)) - hop
                If k > 0 Then
                    ' The natural continuation of the previous frame is what the new frame's
                    ' first half should look like.
                    Dim natural = prevStart + hop
                    Dim best = 0, bestScore = Double.MinValue
                    For d = -tolerance To tolerance Step searchStep
                        Dim score As Double = 0
                        For i = 0 To hop - 1 Step sampleStep
                            score += Sample(x, natural + i) * Sample(x, start + d + i)
                        Next
                        If score > bestScore Then bestScore = score : best = d
                    Next
                    start += best
                End If
                For i = 0 To n - 1
                    Dim o = outStart + i
                    If o >= 0 AndAlso o < outLen Then output(o) += win(i) * Sample(x, start + i)
                Next
                prevStart = start
                If k Mod 50 = 0 Then
                    Dim cancel As Boolean = False
                    RaiseEvent UpdateProgress(k / frames, cancel)
                    If cancel Then Return Nothing
                End If
            Next
            Dim done As Boolean = False
            RaiseEvent UpdateProgress(1, done)
            Return output
        End Function

        Private Shared Function Sample(ByVal x() As Single, ByVal i As Integer) As Single
            If i < 0 OrElse i >= x.Length Then Return 0
            Return x(i)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
