' Ruler control that shows, for each channel, a decibel scale beside the waveform band and a
' frequency scale beside the spectrum band. FastPaint clears the surface and runs
' DrawDecibelChannel and DrawHertzChannel per channel, using bands of WaveformHeight / Channels
' and, from WaveformHeight + SeparatorHeight down, HertzHeight / Channels. OnMouseMove inverts the
' same layout and formulas to show the value under the cursor in a tooltip. Channels,
' WaveformHeight, Orientation and the colours repaint when set. HertzHeight, SampleRate,
' HertzLogZoom and SeparatorHeight take effect at the next repaint.
Imports GalneRia.GraphiteStyle

Public Class DecibelScale
    Inherits FastDrawControl

    ''' <summary>
    ''' Right draws ticks out from the left edge with right-aligned labels and a border at x 0; Left
    ''' mirrors this from the right edge, with the border at Width - 1.
    ''' </summary>
    Enum ScaleSide
        Left
        Right
    End Enum

    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.ForeColor = value
            FastRefresh()
        End Set
    End Property

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
            FastRefresh()
        End Set
    End Property

    Private WithEvents tips As New ToolTip

    Private _channels As Integer
    Public Property Channels() As Integer
        Get
            Return _channels
        End Get
        Set(ByVal value As Integer)
            _channels = value
            FastRefresh()
        End Set
    End Property

    Private _editorHeight As Integer
    Public Property WaveformHeight() As Integer
        Get
            Return _editorHeight
        End Get
        Set(ByVal value As Integer)
            _editorHeight = value
            FastRefresh()
        End Set
    End Property

    Private _hertzHeight As Integer
    Public Property HertzHeight() As Integer
        Get
            Return _hertzHeight
        End Get
        Set(ByVal value As Integer)
            _hertzHeight = value
        End Set
    End Property

    Private _sampleRate As Integer
    Public Property SampleRate() As Integer
        Get
            Return _sampleRate
        End Get
        Set(ByVal value As Integer)
            _sampleRate = value
        End Set
    End Property

    Private _hertzLogZoom As Double = 1
    Public Property HertzLogZoom() As Double
        Get
            Return _hertzLogZoom
        End Get
        Set(ByVal value As Double)
            _hertzLogZoom = value
        End Set
    End Property

    Private _orientation As ScaleSide
    Public Property Orientation() As ScaleSide
        Get
            Return _orientation
        End Get
        Set(ByVal value As ScaleSide)
            _orientation = value
            FastRefresh()
        End Set
    End Property

    Private _separatorHeight As Integer
    Public Property SeparatorHeight() As Integer
        Get
            Return _separatorHeight
        End Get
        Set(ByVal value As Integer)
            _separatorHeight = value
        End Set
    End Property

    ''' <summary>
    ''' The band centre stands for silence. Each level i dB below full scale, for i from 0 to 19,
    ''' gets a pair of ticks mirrored about the centre at amplitude 10^(-i/20) of the half height.
    ''' Example: y 0, height 200 and i 6 give amplitude about 0.501, an upper tick at 50 and a lower
    ''' one at 150.
    ''' </summary>
    Protected Sub DrawDecibelChannel(ByVal gr As Graphics, ByVal y As Integer, ByVal height As Integer)
        Dim i As Integer = 0
        Dim lastLabel As Integer
        ' Starts at -10 so the first tick, at y ≥ 0, never counts as crowded.
        Dim prevDecible As Integer = -10
        Dim decibel As Double, decibelInteger As Integer, decibelScreen As Integer
        Dim scaleSize As Integer
        Dim sfmt As New StringFormat
        If Orientation = ScaleSide.Right Then
            sfmt.Alignment = StringAlignment.Far
        Else
            sfmt.Alignment = StringAlignment.Near
        End If
        sfmt.LineAlignment = StringAlignment.Center
        If Orientation = ScaleSide.Right Then
            GraphiteStyle.DrawLine(gr, 0, y + height \ 2, Me.Width \ 2, y + height \ 2)
        Else
            GraphiteStyle.DrawLine(gr, Me.Width, y + height \ 2, Me.Width \ 2, y + height \ 2)
        End If
        GraphiteStyle.DrawText(gr, "-∞", Font, New Rectangle(0, y + height \ 2 - 20, Width, 40), sfmt, True, True)
        While i < 20
            decibel = Math.Pow(10, -i / 20.0)
            decibelScreen = CInt(((1 - decibel) * (height \ 2) + y))
            ' Skips a level whose upper tick lands within one pixel of the previous one, as
            ' happens when levels bunch toward the centre in short bands.
            If Math.Abs(decibelScreen - prevDecible) <= 1 Then
                prevDecible = decibelScreen
                i += 1
                Continue While
            End If
            decibelInteger = CInt((decibel * (height \ 2) + y + height \ 2))
            If (i Mod 5) = 0 Then
                scaleSize = Me.Width \ 2
            Else
                scaleSize = Me.Width \ 4
            End If
            If Orientation = ScaleSide.Right Then
                ' On the Right side the 0 dB upper tick, on the band's top edge, is left out.
                If i > 0 Then
                    GraphiteStyle.DrawLine(gr, 0, CInt(decibelScreen), CInt(scaleSize), CInt(decibelScreen))
                End If
                GraphiteStyle.DrawLine(gr, 0, CInt(decibelInteger), CInt(scaleSize), CInt(decibelInteger))
            Else
                GraphiteStyle.DrawLine(gr, Me.Width, CInt(decibelScreen), CInt(Me.Width - scaleSize), CInt(decibelScreen))
                GraphiteStyle.DrawLine(gr, Me.Width, CInt(decibelInteger), CInt(Me.Width - scaleSize), CInt(decibelInteger))
            End If
            ' A label pair needs the upper tick more than 20 px from the last label and from the
            ' centre. Since lastLabel starts at 0, a tick within 20 px of the control's top gets
            ' no label.
            If Math.Abs(decibelScreen - lastLabel) > 20 AndAlso Math.Abs(y + height \ 2 - decibelScreen) > 20 Then
                GraphiteStyle.DrawText(gr, CStr((-i)), Font, Rectangle.FromLTRB(0, CInt(decibelScreen) - 20, Width, CInt(decibelScreen) + 20), sfmt, True, True)
                GraphiteStyle.DrawText(gr, CStr((-i)), Font, Rectangle.FromLTRB(0, CInt(decibelInteger) - 20, Width, CInt(decibelInteger) + 20), sfmt, True, True)
                lastLabel = decibelScreen
            End If

            prevDecible = CInt(decibelScreen)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Walks frequencies from a round value near Nyquist (SampleRate \ 2) down to 0. Each tick's
    ''' fraction of Nyquist goes through SmoothInterpolate with HertzLogZoom and is measured up from
    ''' the band bottom.
    ''' </summary>
    Protected Sub DrawHertzChannel(ByVal gr As Graphics, ByVal y As Integer, ByVal height As Integer)
        If height <= 5 OrElse SampleRate <= 0 Then
            Return
        End If
        Dim prevDecible As Integer = y
        Dim sfmt As New StringFormat(StringFormatFlags.NoWrap)
        If Orientation = ScaleSide.Right Then
            sfmt.Alignment = StringAlignment.Far
        Else
            sfmt.Alignment = StringAlignment.Near
        End If
        sfmt.LineAlignment = StringAlignment.Center
        ' Takes the highest leading-digit multiple of a power of ten not above Nyquist. Example:
        ' SampleRate 44100 gives Nyquist 22050, power 10000 and start 20000.
        Dim decibelInteger As Integer = CInt((Math.Pow(10, CDbl(Math.Floor(Math.Log10(SampleRate \ 2))))))
        decibelInteger = CInt(decibelInteger * Math.Floor((SampleRate \ 2) / CDbl(decibelInteger)))
        Dim previousDecibelInteger As Integer = SampleRate \ 2
        Dim decibelScreen As Integer = 0
        While True
            decibelScreen = CInt((height - ZMaestro.AudioVisualization.SmoothInterpolate(decibelInteger / CDbl((SampleRate \ 2)), HertzLogZoom) * height + y))
            ' Starting from Nyquist forces the first tick. After that, spacing is tested on the
            ' linear fraction rather than the interpolated position, and a tick needs more than 2
            ' px. Example: height 100 makes 1000 Hz steps about 4.5 px, so 20000, 10000, 9000 …
            ' 1000 are drawn.
            If previousDecibelInteger = (SampleRate \ 2) OrElse previousDecibelInteger / CDbl(SampleRate \ 2) * height - decibelInteger / CDbl(SampleRate \ 2) * height > 2 Then
                If Orientation = ScaleSide.Right Then
                    GraphiteStyle.DrawLine(gr, 0, CInt(decibelScreen), CInt(Me.Width \ 8), CInt(decibelScreen))
                Else
                    GraphiteStyle.DrawLine(gr, Me.Width, CInt(decibelScreen), CInt(Me.Width * 7 \ 8), CInt(decibelScreen))
                End If
                ' prevDecible starts at the band top, so a label needs more than one font line
                ' below the previous label or that edge.
                If decibelScreen - prevDecible > Font.GetHeight() Then
                    Dim str As String
                    ' Formats 20000 as "20k", 9000 as "9.0k" and 900 as "900".
                    If decibelInteger >= 1000 Then
                        If decibelInteger / 1000.0 >= 10 Then
                            str = (decibelInteger / 1000.0).ToString("0")
                        Else
                            str = (decibelInteger / 1000.0).ToString("0.0")
                        End If
                        str += "k"
                    Else
                        str = decibelInteger.ToString("0")
                    End If
                    GraphiteStyle.DrawText(gr, str, Font, Rectangle.FromLTRB(0, CInt(decibelScreen) - 20, Width, CInt(decibelScreen) + 20), sfmt, True, True)
                    prevDecible = CInt(decibelScreen)
                End If

                previousDecibelInteger = CInt(decibelInteger)
                ' From 20000 the next value is 10000. At an exact power the step drops a decade,
                ' giving 9000 … 1000, then 900, and so on. After 10 comes 0, and 0 ends the loop.
                If decibelInteger = 10 Then
                    decibelInteger = 0
                ElseIf decibelInteger = 0 Then
                    Exit While
                Else
                    decibelInteger = CInt(((Math.Pow(10, CDbl(Math.Floor(Math.Log10(decibelInteger)))))))
                    If Math.Floor(previousDecibelInteger / CDbl(decibelInteger)) = 1 Then
                        decibelInteger = CInt((Math.Pow(10, CDbl(Math.Floor(Math.Log10(decibelInteger)) - 1))))
                    End If
                    decibelInteger = CInt((decibelInteger * (Math.Floor(previousDecibelInteger / CDbl(decibelInteger)) - 1)))
                End If
            Else
                ' Later steps are never wider, so the walk jumps to 0. In the example 900 fails,
                ' but the span from 900 to 0 is about 4.1 px, so the 0 Hz tick is drawn.
                If decibelInteger = 0 Then
                    Exit While
                End If
                previousDecibelInteger = decibelInteger
                decibelInteger = 0
            End If
        End While
    End Sub

    Protected Overrides Sub FastPaint(ByVal gr As Graphics)
        gr.Clear(BackColor)
        If Orientation = ScaleSide.Right Then
            GraphiteStyle.DrawLine(gr, 0, 0, 0, Me.Height)
        End If


        ' Example: WaveformHeight 300, 2 channels, SeparatorHeight 10 and HertzHeight 200 give
        ' decibel bands 0–150 and 150–300 and frequency bands 310–410 and 410–510.
        If Channels > 0 Then
            For channel As Integer = 0 To Channels - 1
                If WaveformHeight > 0 Then
                    DrawDecibelChannel(gr, (WaveformHeight \ Channels) * channel, WaveformHeight \ Channels)
                End If
                If HertzHeight > 0 Then
                    DrawHertzChannel(gr, WaveformHeight + SeparatorHeight + (HertzHeight \ Channels) * channel, HertzHeight \ Channels)
                End If
            Next
        End If

        If Orientation = ScaleSide.Left Then
            GraphiteStyle.DrawLine(gr, Me.Width - 1, 0, Me.Width - 1, Me.Height)
        End If
    End Sub

    ''' <summary>
    ''' The property sets in InitializeComponent draw through FastRefresh, which makes the window
    ''' before the parent has one. Mono parks such a window outside the parent while the scale is
    ''' hidden, and restacking it there on first show is an X error that crashes Mono. The window is
    ''' therefore made again on first show.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        ' Only a handle that exists before the control counts as Created is dropped, so the base
        ' call builds a fresh one.
        If value AndAlso Not Created AndAlso IsHandleCreated Then DestroyHandle()
        MyBase.SetVisibleCore(value)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Returning here also keeps the integer divisions by Channels below from dividing by zero.
        If Channels <= 0 Then
            tips.SetToolTip(Me, String.Empty)
            Return
        End If

        For channel As Integer = 0 To Channels - 1
            If WaveformHeight > 0 AndAlso e.Y >= channel * (WaveformHeight \ Channels) AndAlso e.Y < (channel + 1) * (WaveformHeight \ Channels) Then
                Dim decibel As Double = e.Y - (channel) * (WaveformHeight \ Channels)
                ' Decibels are 20·log10 of the distance from the band centre over the half height.
                ' Example: half 100 and a cursor 50 px from the centre give about -6.0; at the
                ' centre the result is negative infinity.
                decibel = Math.Abs(decibel - WaveformHeight \ Channels \ 2)
                decibel = CDbl((20 * Math.Log10(decibel / (WaveformHeight \ Channels \ 2))))
                tips.SetToolTip(Me, decibel.ToString("0.0") & " decibels")
                Return
            End If
            If HertzHeight > 0 AndAlso SampleRate > 0 AndAlso e.Y >= (WaveformHeight + SeparatorHeight + (HertzHeight \ Channels) * channel) AndAlso e.Y < (WaveformHeight + SeparatorHeight) + (HertzHeight \ Channels) * (channel + 1) Then
                Dim hertz As Double = e.Y - (WaveformHeight + SeparatorHeight + (HertzHeight \ Channels) * channel)
                ' Mirrors DrawHertzChannel: the offset becomes a fraction measured up from the
                ' band bottom, InverseSmoothInterpolate undoes the zoomed mapping, and the result
                ' is scaled by Nyquist.
                hertz = ZMaestro.AudioVisualization.InverseSmoothInterpolate(1 - hertz / (HertzHeight \ Channels), HertzLogZoom) * (SampleRate \ 2)
                tips.SetToolTip(Me, hertz.ToString("0.0") & " hertz")
                Return
            End If
        Next
        ' Reached for the separator, leftover rows from integer division, or below all bands.
        tips.SetToolTip(Me, String.Empty)
    End Sub
End Class
