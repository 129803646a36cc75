Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports ZPixel
Imports ZSpeed

''' <summary>
''' Vishualization of an AudioPart
''' </summary>
Public Class AudioVisualization
    Public Shared Function GetWaveBitmap(ByVal ap As DOM.AudioPart, ByVal p As Pen, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Return GetWaveBitmap(ap.ReadOnlyChannelArray, p, width, height)
    End Function

    ''' <summary>
    ''' Gets a vishual representation of the specified buffer.
    ''' </summary>
    ''' <param name="list">The buffer to view.</param>
    ''' <param name="p">The color to draw with, if drawing is to be done.</param>
    ''' <param name="width">Width, in pixels, of the image.</param>
    ''' <param name="height">Height, in pixels, of the image.</param>
    ''' <returns>A Bitmap representing the buffer.</returns>
    Public Shared Function GetWaveBitmap(ByVal list As IList(Of Short), ByVal p As Pen, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Return GetWaveBitmap(New ListBuffer(list), p, width, height, 0, list.Count)
    End Function

    ''' <summary>
    ''' Gets a vishual representation of the specified buffer.
    ''' </summary>
    ''' <param name="list">The buffer to view.</param>
    ''' <param name="p">The color to draw with, if drawing is to be done.</param>
    ''' <param name="width">Width, in pixels, of the image.</param>
    ''' <param name="height">Height, in pixels, of the image.</param>
    ''' <returns>A Bitmap representing the buffer.</returns>
    Public Shared Function GetWaveBitmap(ByVal list As IList(Of Short), ByVal p As Pen, ByVal width As Integer, ByVal height As Integer, ByVal start As Integer, ByVal length As Integer) As Bitmap
        Return GetWaveBitmap(New ListBuffer(list), p, width, height, start, length)
    End Function

    ''' <summary>
    ''' Each channel gets its own strip of height \ buffers.Count rows, stacked top to bottom.
    ''' Leftover rows stay empty: height 100 with 3 channels gives three 33-row strips and one blank
    ''' row. With no channels the blank bitmap is returned.
    ''' </summary>
    Public Shared Function GetWaveBitmap(ByVal buffers As ReadOnlyArray(Of ReadOnlyArray(Of Short)), ByVal p As Pen, ByVal width As Integer, ByVal height As Integer) As Bitmap
        ' Math.Max keeps the Bitmap constructor from getting a zero or negative size.
        Dim bmp As New Bitmap(Math.Max(1, width), Math.Max(1, height), PixelFormat.Format32bppPArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' Strips are copied pixel for pixel, and nearest-neighbour keeps any scaling from blending
        ' neighbouring pixels.
        g.InterpolationMode = InterpolationMode.NearestNeighbor
        For x As Integer = 0 To buffers.Count - 1
            Using strip As Bitmap = GetWaveBitmap(buffers(x), p, width, height \ buffers.Count, 0, buffers(x).Count)
                g.DrawImage(strip, New Point(0, x * (height \ buffers.Count)))
            End Using
        Next
        g.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Gets a vishual representation of the specified buffer.
    ''' </summary>
    ''' <param name="buffer">The buffer of channels interleaved at 16bit.</param>
    ''' <param name="p">The color to draw with, if drawing is to be done.</param>
    ''' <param name="width">Width, in pixels, of the image.</param>
    ''' <param name="height">Height, in pixels, of the image.</param>
    ''' <returns>A Bitmap representing the buffer.</returns>
    Public Shared Function GetWaveBitmap(ByVal buffer As Short(), ByVal p As Pen, ByVal width As Integer, ByVal height As Integer, ByVal start As Integer, ByVal length As Integer, ByVal chans As Integer, ByVal chan As Integer) As Bitmap
        Return GetWaveBitmap(New InterleavedArrayBuffer(buffer, chans, chan), p, width, height, start, length)
    End Function

    ''' <summary>
    ''' Gets a vishual representation of the specified buffer.
    ''' </summary>
    ''' <param name="buffer">The buffer of channels interleaved at 16bit.</param>
    ''' <param name="p">The color to draw with, if drawing is to be done.</param>
    ''' <param name="width">Width, in pixels, of the image.</param>
    ''' <param name="height">Height, in pixels, of the image.</param>
    ''' <param name="chans">The number of channels.</param>
    ''' <returns>A Bitmap representing the buffer.</returns>
    Public Shared Function GetWaveBitmap(ByVal buffer As Stream, ByVal p As Pen, ByVal width As Integer, ByVal height As Integer, ByVal start As Integer, ByVal length As Integer, ByVal chans As Integer) As Bitmap
        Dim bmp As New Bitmap(Math.Max(1, width), Math.Max(1, height), PixelFormat.Format32bppPArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.InterpolationMode = InterpolationMode.NearestNeighbor
        ' Same stacking as the channel-array overload. Start and length count frames, and each
        ' strip reads only its own channel from the interleaved stream. With chans 0 the loop is
        ' skipped and a blank bitmap results.
        For x As Integer = 0 To chans - 1
            Using strip As Bitmap = GetWaveBitmap(buffer, p, width, height \ chans, start, length, chans, x)
                g.DrawImage(strip, New Point(0, x * (height \ chans)))
            End Using
        Next
        g.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Gets a vishual representation of the specified buffer.
    ''' </summary>
    ''' <param name="buffer">The buffer of interleaved channels at 16bit.</param>
    ''' <param name="p">The color to draw with, if drawing is to be done.</param>
    ''' <param name="width">Width, in pixels, of the image.</param>
    ''' <param name="height">Height, in pixels, of the image.</param>
    ''' <param name="chans">The number of channels.</param>
    ''' <param name="chan">The channel.</param>
    ''' <returns>A Bitmap representing the buffer.</returns>
    Public Shared Function GetWaveBitmap(ByVal buffer As Stream, ByVal p As Pen, ByVal width As Integer, ByVal height As Integer, ByVal start As Integer, ByVal length As Integer, ByVal chans As Integer, ByVal chan As Integer) As Bitmap
        Return GetWaveBitmap(New InterleavedStreamBuffer(buffer, chans, chan), p, width, height, start, length)
    End Function

    ''' <summary>
    ''' Draws one vertical bar per pixel column, from the smallest to the largest sample in that
    ''' column, over a centre line at zero.
    ''' </summary>
    Private Shared Function GetWaveBitmap(ByVal buffer As SampleBuffer, ByVal p As Pen, ByVal width As Integer, ByVal height As Integer, ByVal start As Integer, ByVal length As Integer) As Bitmap
        If width <= 0 Or height <= 0 Then Return New Bitmap(1, 1)
        Dim vbmp As Bitmap = New Bitmap(width, height, PixelFormat.Format32bppPArgb)
        Dim g As Graphics = Graphics.FromImage(vbmp)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Drawn pixels replace what lies under them, alpha included, instead of blending with it.
        g.CompositingMode = CompositingMode.SourceCopy
        g.DrawLine(p, 0, height \ 2, width, height \ 2)
        ' Samples per pixel column, e.g. 44100 samples across 441 pixels gives 100.
        Dim PixelSamples As Double = length / width
        Dim IterX As Integer = 0
        Dim x As Integer = 0
        Dim PrevY As Single = 0
        Dim SampleIndex As Integer = start
        Dim SampleEndIndex As Integer = start + length
        ' A zero or negative length leaves only the centre line.
        If PixelSamples > 0.00000000001 Then
            While SampleIndex < SampleEndIndex
                ' Both bounds start at zero, so every bar reaches the centre line even when a
                ' column holds only positive or only negative samples.
                Dim MaxSample As Short = 0
                Dim MinSample As Short = 0
                For i As Integer = 0 To Math.Max(1, CInt(Math.Floor(PixelSamples))) - 1
                    MaxSample = Math.Max(MaxSample, buffer(i + SampleIndex))
                    MinSample = Math.Min(MinSample, buffer(i + SampleIndex))
                Next
                ' Maps -32767..32767 onto 0..height. The Short widens to Integer before the
                ' addition, so -32768 gives -1 without overflow. With height 100, sample 0 lands
                ' near 50 and 16384 near 75. Larger samples give larger y, which is lower in the
                ' image.
                Dim min As Single = CSng((MinSample + 32767) * height / 65536.0)
                Dim max As Single = CSng((MaxSample + 32767) * height / 65536.0)
                ' Equal bounds only occur when every sample read was zero. Instead of a
                ' zero-length bar, a line joins the previous column's point to this one. PrevY is
                ' 0 before the first column, so nothing is joined there.
                If min = max Then
                    If Not PrevY = 0 Then g.DrawLine(p, CSng(IterX), PrevY, x, max)
                Else
                    g.DrawLine(p, x, min, x, max)
                End If
                IterX = x
                PrevY = max
                x += 1
                ' Recomputed from x rather than adding PixelSamples each time, so rounding never
                ' accumulates. CInt rounds halves to even: with 2.5 samples per pixel and start 0,
                ' columns begin at 0, 2, 5, 8, 10.
                SampleIndex = CInt(x * PixelSamples + start)
            End While
        End If
        g.Dispose()
        Return vbmp
    End Function

    ''' <summary>
    ''' Returns one column per analysis block and one row per frequency bin, lowest frequency at the
    ''' bottom, or Nothing when bw asks for cancellation. Non-positive sizes or length give a 1 by 1
    ''' bitmap.
    ''' </summary>
    Public Shared Function GetSpectrum(ByVal buffer As IList(Of Short), ByVal start As Integer, ByVal length As Integer, ByVal width As Integer, ByVal height As Integer, ByVal blend As ColorBlend, ByVal type As SpectrumType, Optional ByVal bw As BackgroundWorker = Nothing) As Bitmap
        If length <= 0 OrElse width <= 0 OrElse height <= 0 Then Return New Bitmap(1, 1)
        Dim palette As New ColorPalette

        palette.Blend = blend
        ' Block length is the next power of two at or above the larger of height and 2 * length /
        ' width, which keeps the block count at about width or less at half overlap. Height 300,
        ' length 100000, width 500 gives max(300, 400) = 400, so 512.
        Dim blocklen As Integer = 1 << CInt(Math.Ceiling(Math.Log(Math.Max(height, CDbl(2 * length) / width), 2)))
        ' A block may not exceed the data, so it falls back to the largest power of two not above
        ' length, at least 2; length 300 gives 256.
        If blocklen > length Then blocklen = Math.Max(2, 1 << CInt(Math.Floor(Math.Log(length, 2))))
        Dim overlap As Double = 0.5
        ' Blocks overlap by half: a 512-sample block advances 256 samples per step.
        Dim stepLen As Integer = Math.Max(1, CInt(blocklen * (1 - overlap)))
        Dim blockCount As Integer = length \ stepLen
        Dim fft As ZFFT.ComplexFFT = ZFFT.FFTFactory.CreateComplexFFT(blocklen)
        ' Drops blocks whose end would pass the data. Length 1000, block 512, step 256: 1000 \ 256
        ' = 3, but the third block would end at 1024, so 2 blocks remain.
        While (blockCount - 1) * stepLen + blocklen > length
            blockCount -= 1
        End While
        ' input is refilled for every block, and the results of Magnitude or Phase are read back
        ' from it below, one value per bin.
        Dim input(blocklen - 1) As Double
        ' Only the lower half of the bins is kept; for real input the upper half mirrors it.
        Dim output(blocklen \ 2 - 1, blockCount - 1) As Byte
        For block As Integer = 0 To blockCount - 1
            For sample As Integer = 0 To blocklen - 1
                ' Scales samples to about -1..1 (VB / always divides as Double) and applies a
                ' Hanning window to reduce leakage at block edges.
                input(sample) = buffer(start + block * stepLen + sample) / 32767 * ZFFT.WindowFunctions.Hanning(blocklen, sample)
            Next
            If type = SpectrumType.Magnitude Then
                fft.Magnitude(input)
            Else
                fft.Phase(input)
            End If
            For freq As Integer = 0 To blocklen \ 2 - 1
                If type = SpectrumType.Magnitude Then
                    ' Doubling restores the energy of the discarded mirrored half; the level is
                    ' then mapped over a 100 dB range onto 0..255.
                    output(freq, block) = MagnitudeToPixelIndex(input(freq) * 2, 100, 255)
                Else
                    output(freq, block) = PhaseToPixelIndex(input(freq), 255)
                End If
            Next
            ' Checked after each block so a long analysis can stop early; callers must accept
            ' Nothing.
            If Not bw Is Nothing AndAlso bw.CancellationPending Then
                fft.Dispose()
                Return Nothing
            End If
        Next
        fft.Dispose()
        Dim ret As New Bitmap(output.GetUpperBound(1) + 1, output.GetUpperBound(0) + 1, PixelFormat.Format32bppPArgb)
        ' UnlockBits in the Finally writes the buffer back into the bitmap and releases the lock
        ' even if a write throws.
        Dim data As BitmapData = ret.LockBits(New Rectangle(0, 0, ret.Width, ret.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppPArgb)
        Try
            Dim bdata As New FastBufferInt32(data.Scan0)
            For y As Integer = 0 To output.GetUpperBound(0)
                For x As Integer = 0 To output.GetUpperBound(1)
                    ' Stride is in bytes, 4 per pixel, so Stride / 4 is the pixel offset of a row.
                    ' Rows are flipped so bin 0 lands at the bottom.
                    bdata(CInt(y * data.Stride / 4 + x)) = palette.GetInt(output(output.GetUpperBound(0) - y, x))
                Next
            Next

        Finally
            ret.UnlockBits(data)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Converts a linear magnitude to a palette index. The dB level is folded to zero or below:
    ''' -RangedB or lower maps to 0, and 0 dB maps to rangeIndex. Magnitude 0.1 is -20 dB and gives
    ''' round(255 * 80 / 100) = 204.
    ''' </summary>
    Private Shared Function MagnitudeToPixelIndex(ByVal mag As Double, ByVal RangedB As Double, ByVal rangeIndex As Long) As Byte
        ' Log10 of zero would be negative infinity.
        If mag = 0 Then Return 0
        Dim ddb As Double = -Math.Abs(20 * Math.Log10(mag))
        If ddb <= -RangedB Then Return 0
        Return CByte(Math.Round(rangeIndex * ((ddb + RangedB) / RangedB)))
    End Function

    ''' <summary>
    ''' Clamps phase to -π/2..π/2 and maps it linearly onto 0..rangeIndex. -π/2 gives 0, 0 gives 128
    ''' (127.5 rounded to even), and π/2 gives 255.
    ''' </summary>
    Private Shared Function PhaseToPixelIndex(ByVal phase As Double, ByVal rangeIndex As Integer) As Byte
        phase = Math.Max(-Math.PI / 2, Math.Min(Math.PI / 2, phase))
        Return CByte(Math.Round((phase + Math.PI / 2) / Math.PI * rangeIndex))
    End Function


    ''' <summary>
    ''' Transform an evenly linear value into a smooth logarithmic curve.
    ''' </summary>
    ''' <param name="value">The value. This must be between 0 and 1.</param>
    ''' <param name="log">The logarithm steepness. This must be larger than 1.</param>
    ''' <returns>The smoothed value. Useful for easing sound modifications.</returns>
    Public Shared Function SmoothInterpolate(ByVal value As Double, ByVal log As Double) As Double
        If log < 1 Then Throw New ArgumentException("'log' must be greater than or equal to one.", "log")
        ' Handled apart because a base-1 logarithm is undefined. Otherwise the ends stay fixed (0
        ' gives 0, 1 gives 1); with log 10, 0.5 becomes log10(5.5), about 0.740.
        If log = 1 Then Return value
        Return Math.Log(value * (log - 1) + 1, log)
    End Function

    ''' <summary>
    ''' Transform a smooth logarithmic value into an evenly linear one.
    ''' </summary>
    ''' <param name="inter">The smoothed value. This must be between 0 and 1.</param>
    ''' <param name="log">The logarithm steepness. This must be larger than 1.</param>
    ''' <returns>The orignal smoothed value.</returns>
    Public Shared Function InverseSmoothInterpolate(ByVal inter As Double, ByVal log As Double) As Double
        If log < 1 Then Throw New ArgumentException("'log' must be greater than or equal to one.", "log")
        If log = 1 Then Return inter
        ' Inverse of SmoothInterpolate: with log 10, 0.740 gives (5.5 - 1) / 9 = 0.5.
        Return (Math.Pow(log, inter) - 1) / (log - 1)
    End Function

    Public Shared Function LogarithmicImageRoll(ByVal img As Bitmap, ByVal log As Double, ByVal height As Integer, Optional ByVal bw As BackgroundWorker = Nothing) As Bitmap
        ' With no steepness only a vertical rescale to height is done.
        If log <= 1 Then Return ZPixel.GraphicsUtils.Scale(img, img.Width, height)
        ' The filter is given a clone rather than img itself.
        Return OffsetFilters.LogarithmicRollFilter(img.Clone, height, log, bw)
    End Function

    Public Shared Function DecibelToFactor(ByVal decibel As Double) As Double
        ' Amplitude decibels: -6 dB gives about 0.501, 0 dB gives 1, +20 dB gives 10.
        Return Math.Pow(10, decibel / 20)
    End Function

    Public Shared Function FactorToDecibel(ByVal factor As Double) As Double
        ' The sign is dropped, so -0.5 and 0.5 both give about -6.02 dB; a factor of 0 gives
        ' negative infinity.
        Return 20 * Math.Log10(Math.Abs(factor))
    End Function

#Region "SampleBuffer definition"
    ''' <summary>
    ''' Read-only indexed view of one channel's samples, so the drawing code does not depend on how
    ''' they are stored.
    ''' </summary>
    Private MustInherit Class SampleBuffer
        Default Public MustOverride ReadOnly Property Item(ByVal i As Integer) As Short
    End Class

    Private Class ArrayBuffer
        Inherits SampleBuffer
        Private Array As Short()

        Public Sub New(ByVal arr As Short())
            Me.Array = arr
        End Sub
        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Short
            Get
                Return Me.Array(i)
            End Get
        End Property
    End Class

    Private Class InterleavedArrayBuffer
        Inherits SampleBuffer
        Private array As Short()
        Private chans As Integer, chan As Integer
        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Short
            Get
                ' Sample i of channel chan in interleaved data; stereo, channel 1, sample 10 reads
                ' element 21.
                Return array(i * chans + chan)
            End Get
        End Property

        Public Sub New(ByVal arr As Short(), ByVal chans As Integer, ByVal chan As Integer)
            array = arr
            Me.chans = chans
            Me.chan = chan
        End Sub
    End Class

    Private Class ListBuffer
        Inherits SampleBuffer
        Private list As IList(Of Short)

        Public Sub New(ByVal list As IList(Of Short))
            Me.list = list
        End Sub

        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Short
            Get
                Return list(i)
            End Get
        End Property
    End Class


    Private Class InterleavedStreamBuffer
        Inherits SampleBuffer
        Implements IDisposable
        Private Buffer As Stream
        Private Reader As BinaryReader
        Private Channels As Integer = 1
        Private Channel As Integer = 0
        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Short
            Get
                ' Seeks before every read, so the stream must be seekable, and offsets count from
                ' the start of the stream. For 16-bit stereo, channel 1, sample 10 is at byte 42.
                ' BinaryReader reads Int16 little-endian.
                Buffer.Position = i * 2 * Channels + 2 * Channel
                Return Reader.ReadInt16
            End Get
        End Property

        Public Sub New(ByVal str As Stream, ByVal chans As Integer, ByVal chan As Integer)
            Buffer = str
            Reader = New BinaryReader(str)
            Channels = chans
            Channel = chan
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Disposing this wrapper also disposes the stream it was given.
                    If Buffer IsNot Nothing Then
                        Buffer.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class
#End Region

    Public Enum SpectrumType
        Magnitude
        Phase
    End Enum

    ''' <summary>
    ''' 256-entry colour lookup built from Blend on first use.
    ''' </summary>
    Public Class ColorPalette
        Private array As Byte()
        Private didMake As Boolean = False
        Public Blend As ColorBlend

        Public Sub New()

        End Sub

        Public Sub MakePalette()
            Dim vbmp As New Bitmap(256, 1, PixelFormat.Format32bppPArgb)
            Dim g As Graphics = Graphics.FromImage(vbmp)
            ' A 256-pixel gradient gives one colour per index 0..255; the Transparent end colours
            ' are replaced by InterpolationColors.
            Dim lg As New LinearGradientBrush(New Point(0, 0), New Point(256, 0), Color.Transparent, Color.Transparent)
            ' Blend must be set before the first GetColor or GetInt, and GDI+ requires its
            ' positions to start at 0 and end at 1.
            lg.InterpolationColors = Blend
            g.FillRectangle(lg, 0, 0, 256, 1)
            lg.Dispose()
            g.Dispose()

            ' 32bpp pixels lie in memory as blue, green, red, alpha bytes, which GetColor reads
            ' back in that order.
            Dim data As BitmapData = vbmp.LockBits(New Rectangle(0, 0, vbmp.Width, vbmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppPArgb)
            array = New Byte(data.Width * 4) {}
            Marshal.Copy(data.Scan0, array, 0, data.Width * 4)
            vbmp.UnlockBits(data)
            vbmp.Dispose()
            didMake = True
        End Sub

        Public Function GetColor(ByVal pos As Byte) As Color
            ' The palette is built once; changing Blend after the first lookup has no effect.
            If Not didMake Then MakePalette()
            Return Color.FromArgb(array(pos * 4 + 3), array(pos * 4 + 2), array(pos * 4 + 1), array(pos * 4))
        End Function

        Public Function GetInt(ByVal pos As Byte) As Integer
            If Not didMake Then MakePalette()
            ' Reads the four bytes as one little-endian Int32, the layout a 32bpp pixel uses, so
            ' the value can be written straight into bitmap memory.
            Return BitConverter.ToInt32(array, pos * 4)
        End Function
    End Class

End Class
