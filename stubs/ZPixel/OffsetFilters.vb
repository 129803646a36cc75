' Stand-in for the maker's imaging library ZPixel (which can't be had): the spectrogram filter that
' the core library's AudioVisualization.LogarithmicImageRoll calls.
Namespace ZPixel
    Public Class OffsetFilters

        ''' <summary>
        ''' Resamples img (a spectrogram, lowest frequency in the bottom row) to height rows on a
        ''' logarithmic frequency scale: output row y, at the fraction d = 1 - y / height from the
        ''' bottom, shows the frequency fraction (log ^ d - 1) / (log - 1), the inverse of
        ''' AudioVisualization.SmoothInterpolate. Low frequencies are spread out, high ones pressed
        ''' together. Returns Nothing when bw asks for cancellation. img is consumed (disposed).
        ''' </summary>
        Public Shared Function LogarithmicRollFilter(ByVal img As Bitmap, ByVal height As Integer, ByVal log As Double, ByVal bw As BackgroundWorker) As Bitmap
            Dim w As Integer = img.Width, srcH As Integer = img.Height
            height = Math.Max(1, height)
            Dim src(w * srcH - 1) As Integer, dst(w * height - 1) As Integer
            Dim data As BitmapData = img.LockBits(New Rectangle(0, 0, w, srcH), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            For y As Integer = 0 To srcH - 1
                Marshal.Copy(data.Scan0 + y * data.Stride, src, y * w, w)
            Next
            img.UnlockBits(data)
            img.Dispose()

            For y As Integer = 0 To height - 1
                If bw IsNot Nothing AndAlso bw.CancellationPending Then Return Nothing
                Dim d As Double = 1 - (y + 0.5) / height
                Dim f As Double = If(log > 1, (Math.Pow(log, d) - 1) / (log - 1), d)
                ' Row centres: source row r covers the fraction 1 - (r + 0.5) / srcH.
                Dim sy As Double = Math.Max(0, Math.Min(srcH - 1, (1 - f) * srcH - 0.5))
                Dim y0 As Integer = CInt(Math.Floor(sy)), y1 As Integer = Math.Min(srcH - 1, y0 + 1)
                Dim t As Double = sy - y0
                For x As Integer = 0 To w - 1
                    dst(y * w + x) = Blend(src(y0 * w + x), src(y1 * w + x), t)
                Next
            Next

            Dim ret As New Bitmap(w, height, PixelFormat.Format32bppArgb)
            data = ret.LockBits(New Rectangle(0, 0, w, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            For y As Integer = 0 To height - 1
                Marshal.Copy(dst, y * w, data.Scan0 + y * data.Stride, w)
            Next
            ret.UnlockBits(data)
            Return ret
        End Function

        ''' <summary>
        ''' Mixes two ARGB values channel by channel, t = 0 giving a and t = 1 giving b.
        ''' </summary>
        Private Shared Function Blend(ByVal a As Integer, ByVal b As Integer, ByVal t As Double) As Integer
            If t = 0 OrElse a = b Then Return a
            Dim ret As Integer = 0
            For shift As Integer = 0 To 24 Step 8
                Dim ca As Integer = (a >> shift) And &HFF, cb As Integer = (b >> shift) And &HFF
                ret = ret Or (CInt(ca + (cb - ca) * t) << shift)
            Next
            Return ret
        End Function

    End Class
End Namespace
