Imports Xunit
Imports ZFFT

''' <summary>
''' The FFT (002) as the spectrogram, the band amplifier and the frequency monitor use it.
''' </summary>
Public Class FFTTests

    ''' <summary>
    ''' n = 12 (factors 2, 2, 3): Forward gives the DFT divided by n, Backward gives the input back.
    ''' </summary>
    <Fact>
    Public Sub ForwardIsTheScaledDftAndBackwardRestoresTheInput()
        Const n As Integer = 12
        Dim rnd As New Random(1)
        Dim re(n - 1) As Double, im(n - 1) As Double
        For i = 0 To n - 1
            re(i) = rnd.NextDouble() - 0.5
            im(i) = rnd.NextDouble() - 0.5
        Next
        Dim re0 = CType(re.Clone(), Double()), im0 = CType(im.Clone(), Double())
        Using fft As ComplexFFT = FFTFactory.CreateComplexFFT(n)
            fft.Forward(re, im)
            For k = 0 To n - 1
                Dim sr As Double = 0, si As Double = 0
                For j = 0 To n - 1
                    Dim a As Double = -2 * Math.PI * j * k / n
                    sr += re0(j) * Math.Cos(a) - im0(j) * Math.Sin(a)
                    si += re0(j) * Math.Sin(a) + im0(j) * Math.Cos(a)
                Next
                Assert.Equal(sr / n, re(k), 9)
                Assert.Equal(si / n, im(k), 9)
            Next
            fft.Backward(re, im)
        End Using
        For i = 0 To n - 1
            Assert.Equal(re0(i), re(i), 9)
            Assert.Equal(im0(i), im(i), 9)
        Next
    End Sub

    ''' <summary>
    ''' As FrequencyMonitor does it: 1000 samples (not a power of two) of a sine of amplitude 1 at
    ''' bin 88 peak at bin 88 with |X|/N = 0.5.
    ''' </summary>
    <Fact>
    Public Sub MagnitudeOfASinePeaksAtItsBin()
        Const n As Integer = 1000
        Dim buf(n - 1) As Double
        For i = 0 To n - 1
            buf(i) = Math.Sin(2 * Math.PI * 88 * i / n)
        Next
        Using fft As ComplexFFT = FFTFactory.CreateComplexFFT(n)
            fft.Magnitude(buf)
        End Using
        Dim best As Integer = 1
        For i = 1 To n \ 2 - 1
            If buf(i) > buf(best) Then best = i
        Next
        Assert.Equal(88, best)
        Assert.Equal(0.5, buf(88), 9)
        Assert.Equal(0.0, buf(87), 9)
    End Sub

    <Fact>
    Public Sub FactoryFallsBackToTheCpuWithoutCuda()
        FFTFactory.AllowCUDA = True
        Using fft As ComplexFFT = FFTFactory.CreateComplexFFT(64)
            Assert.IsType(Of NativeComplexFFT)(fft)
        End Using
    End Sub

    ''' <summary>
    ''' Phase gives the angle of each bin, Decibel the level of a bin and its mirror, and a short
    ''' array is refused.
    ''' </summary>
    <Fact>
    Public Sub PhaseDecibelAndBoundsFollowTheCudaConventions()
        Const n As Integer = 7
        Dim cosBuf(n - 1) As Double, sinBuf(n - 1) As Double
        For i = 0 To n - 1
            cosBuf(i) = Math.Cos(2 * Math.PI * i / n)
            sinBuf(i) = Math.Sin(2 * Math.PI * i / n)
        Next
        Using fft As ComplexFFT = FFTFactory.CreateComplexFFT(n)
            Dim dB = CType(cosBuf.Clone(), Double())
            fft.Phase(cosBuf)
            fft.Phase(sinBuf)
            fft.Decibel(dB)
            Assert.Equal(0.0, cosBuf(1), 9)
            Assert.Equal(-Math.PI / 2, sinBuf(1), 9)
            ' Bins 1 and 6 hold 0.5 each: 20 log10(sqrt(0.5) ) = -3.01 dB.
            Assert.Equal(20 * Math.Log10(Math.Sqrt(0.5)), dB(1), 9)
            Assert.Throws(Of ArgumentException)(Sub() fft.Forward(New Double(n - 2) {}, New Double(n - 1) {}, 0))
        End Using
    End Sub
End Class
