' Edits one audio part, shown as per-channel waveform lanes above a draggable splitter bar and
' per-channel spectrum lanes below, with time running left to right at MeasureSize pixels per
' second. Mouse down, move and up drive a drag state machine (time or band selection, move,
' amplify, channel checkboxes, splitter), and mouse up always clears its flags. Edits rewrite the
' part's editable channels, then refresh bitmaps, flag the part's selection and re-render unless
' the part is one-shot. Waveform bitmaps are cached and rebuilt while painting. Spectrum bitmaps
' come from a background worker whose result feeds a second, log-zoom worker, and each worker
' reruns when asked while busy.
Option Strict On

Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestro.Codecs
Imports ZMaestro.Progress
Imports ZPixel
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports GraphiteStyle = GalneRia.GraphiteStyle.GraphiteStyle

Public Class AudioEditor
    Inherits EditorBase

    ''' <summary>
    ''' Input to AmplifyWork. SampleRange limits the samples edited, FreqRange is the band in hertz,
    ''' and Channels are the selected channels' editable arrays, which are changed in place. FreqRes
    ''' is the FFT frame length.
    ''' </summary>
    Private Class AmplifyWorkArgs
        Public SampleRange As Range
        Public FreqRange As Range
        Public Amplify As Double
        Public Channels As Short()()
        Public SampleRate As Integer
        Public FreqRes As Integer
    End Class
    ''' <summary>
    ''' A span of samples or frequencies. Setting a negative Length moves Start back by that amount
    ''' and stores the magnitude, so a leftward drag stays a forward range: Start 500 with Length
    ''' -200 becomes Start 300, Length 200. Writing the public fields directly skips this
    ''' normalisation.
    ''' </summary>
    Public Structure Range

        Public _start As Integer, _length As Integer
        Public Property Start() As Integer
            Get
                Return _start
            End Get
            Set(ByVal value As Integer)
                _start = value
            End Set
        End Property
        Public Property Length() As Integer
            Get
                Return _length
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then
                    _start += value
                    _length = Math.Abs(value)
                Else
                    _length = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Start is set before Length, so a negative length is normalised against the given start.
        ''' </summary>
        Public Sub New(ByVal s As Integer, ByVal l As Integer)
            Start = s
            Length = l
        End Sub
    End Structure

    ''' <summary>
    ''' channelSelections is the editor's own array, not a copy, so a handler that keeps it sees
    ''' later changes.
    ''' </summary>
    Public Delegate Sub FinishedSelectingEventHandler(ByVal selectedSomething As Boolean, ByVal start As Integer, ByVal length As Integer, ByVal channelSelections As Boolean())

    ''' <summary>
    ''' Input to spectrumWorker: copies of the visible samples for each channel, the bitmap size to
    ''' render, and the sample index where the copy starts.
    ''' </summary>
    Private Class SpectrumWorkerArgs
        Public Samples As Short()()
        Public Height As Integer
        Public Width As Integer
        Public SamplePosition As Integer
    End Class

    ''' <summary>
    ''' Result of a spectrum render. SampleStart and SampleWidth record which samples the bitmaps
    ''' cover, so painting can place them at those samples' pixels.
    ''' </summary>
    Private Class SpectrumWorkerResult
        Public Bitmap As Bitmap()
        Public SampleStart As Integer
        Public SampleWidth As Integer
    End Class

    ''' <summary>
    ''' Input to logZoomWorker: the raw spectrum bitmaps, the zoom level, and the target size of one
    ''' lane.
    ''' </summary>
    Private Class ZoomWorkerArgs
        Public Log As Double
        Public Channels As Bitmap()
        Public Height As Integer
        Public Width As Integer
    End Class


    ''' <summary>
    ''' Set once SetUndoPoint has saved an undo step for the current part; assigning Part clears it.
    ''' </summary>
    Private hasSavedUndo As Boolean
    Private _part As AudioPart
    ''' <summary>
    ''' Assigning a part, or Nothing, resets the view. Cached bitmaps are disposed, the per-channel
    ''' arrays are re-created with one slot per channel (empty for Nothing), and selections and
    ''' channel flags are cleared. Running workers are cancelled, listeners are told nothing is
    ''' selected, and RefreshBitmaps starts new renders.
    ''' </summary>
    Public Property Part() As AudioPart
        Get
            Return _part
        End Get
        Set(ByVal value As AudioPart)
            Dim bmp As Drawing.Bitmap
            _part = value
            hasSavedUndo = False
            _selectedSamples.Length = 0
            _selectedFreqs.Length = 0
            ' ReDim below drops the old arrays, so every cached bitmap is disposed here first.
            For Each bmp In _currentSpectBitmap.Concat(_stretchedSpectBitmap).Concat(_currentWaveBitmap).Concat(_currentWaveSelBitmap)
                If bmp IsNot Nothing Then
                    bmp.Dispose()
                End If
            Next

            ' An upper bound of -1 gives an empty array when there is no part.
            ReDim _currentSpectBitmap(If(_part Is Nothing, -1, _part.Format.nChannels - 1))
            ReDim _stretchedSpectBitmap(If(_part Is Nothing, -1, _part.Format.nChannels - 1))
            ReDim _channelSelected(If(_part Is Nothing, -1, _part.Format.nChannels - 1))
            ReDim _currentWaveBitmap(If(_part Is Nothing, -1, _part.Format.nChannels - 1))
            ReDim _currentWaveSelBitmap(If(_part Is Nothing, -1, _part.Format.nChannels - 1))


            AllChannelsSelected = False
            ' A cancelled run for the old part ends without a result. RefreshBitmaps below finds
            ' the spectrum worker still busy, so it flags a rerun, which the completion handler
            ' starts.
            If spectrumWorker.IsBusy Then
                spectrumWorker.CancelAsync()
            End If
            If logZoomWorker.IsBusy Then
                logZoomWorker.CancelAsync()
            End If

            RaiseEvent WaveformSpectrumRatioChanged(Me, New EventArgs)
            RaiseEvent FinishedSelecting(False, 0, 0, _channelSelected)
            RefreshBitmaps()
        End Set
    End Property
    Public Event WaveformSpectrumRatioChanged As EventHandler
    Public Event ToolTypeChanged As EventHandler

    Public Enum ToolTypeEnum
        TimeSelect
        FrequencySelect
        RectangleFrequencySelect
        LassoFrequencySelect
    End Enum

    Private _currentTool As ToolTypeEnum
    ''' <summary>
    ''' Makes a band selection start on every channel instead of only the lane pressed in.
    ''' </summary>
    Private _currentToolBothChans As Boolean
    ''' <summary>
    ''' Changing the tool clears both selections and all channel flags, and reports an empty
    ''' selection before announcing the new tool.
    ''' </summary>
    Public Property ToolType() As ToolTypeEnum
        Get
            Return _currentTool
        End Get
        Set(ByVal value As ToolTypeEnum)
            _currentTool = value
            _selectedSamples.Length = 0
            _selectedFreqs.Length = 0
            AllChannelsSelected = False
            RaiseEvent FinishedSelecting(False, 0, 0, _channelSelected)

            RaiseEvent ToolTypeChanged(Me, New EventArgs)
            Refresh()
        End Set
    End Property
    Public Property ToolBothChannels() As Boolean
        Get
            Return _currentToolBothChans
        End Get
        Set(ByVal value As Boolean)
            _currentToolBothChans = value
            Refresh()
        End Set
    End Property

    Private _enableSpectrum As Boolean
    ''' <summary>
    ''' Only stores the flag; layout heights, painting and spectrum rendering read it on their next
    ''' use.
    ''' </summary>
    Public Property EnableSpectrum() As Boolean
        Get
            Return _enableSpectrum
        End Get
        Set(ByVal value As Boolean)
            _enableSpectrum = value
        End Set
    End Property

    Private _waveSpectRatio As Double
    ''' <summary>
    ''' Fraction of the height left after the splitter bar that goes to the waveform; the spectrum
    ''' gets the rest.
    ''' </summary>
    Public Property WaveformSpectrumRatio() As Double
        Get
            Return _waveSpectRatio
        End Get
        Set(ByVal value As Double)
            _waveSpectRatio = value
        End Set
    End Property

    Private _spectBarHeight As Integer
    Public Property SpectrumBarHeight() As Integer
        Get
            Return _spectBarHeight
        End Get
        Set(ByVal value As Integer)
            _spectBarHeight = value
        End Set
    End Property

    ''' <summary>
    ''' With the spectrum on, the waveform takes WaveformSpectrumRatio of the height left after the
    ''' splitter bar: height 400, bar 8 and ratio 0.5 give 196 pixels. The setter stores the
    ''' matching ratio.
    ''' </summary>
    Public Property WaveformHeight() As Integer
        Get
            If EnableSpectrum Then
                Return CInt((EditorHeight - SpectrumBarHeight) * WaveformSpectrumRatio)
            Else
                Return EditorHeight
            End If
        End Get
        Set(ByVal value As Integer)
            WaveformSpectrumRatio = value / (EditorHeight - SpectrumBarHeight)
        End Set
    End Property

    ''' <summary>
    ''' Gets whatever height the waveform and bar leave: height 400, bar 8 and waveform 196 leave
    ''' 196 for the spectrum. Setting it goes through WaveformHeight, so only the ratio is stored.
    ''' </summary>
    Public Property SpectrumHeight() As Integer
        Get
            If EnableSpectrum Then
                Return (EditorHeight - WaveformHeight) - SpectrumBarHeight
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            WaveformHeight = (EditorHeight - value) - SpectrumBarHeight
        End Set
    End Property

    Private _currentLog As Double
    ''' <summary>
    ''' Upper bound of the spectrum's log zoom. The lower bound is 1, both here and in the mouse
    ''' wheel handler.
    ''' </summary>
    Const MaxLogZoom As Double = 25
    Property LogarithmicZoomLevel() As Double
        Get
            Return _currentLog
        End Get
        Set(ByVal value As Double)
            _currentLog = Math.Min(MaxLogZoom, Math.Max(1, value))
        End Set
    End Property

    ''' <summary>
    ''' Sets every channel's selection flag at once and raises no event.
    ''' </summary>
    Protected WriteOnly Property AllChannelsSelected() As Boolean
        Set(ByVal value As Boolean)
            For i As Integer = 0 To _channelSelected.Length - 1
                _channelSelected(i) = value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Assigning a selection raises FinishedSelecting with the current channel flags. It neither
    ''' repaints nor changes those flags.
    ''' </summary>
    Public Property Selection() As Range
        Get
            Return _selectedSamples
        End Get
        Set(ByVal value As Range)
            _selectedSamples = value
            RaiseEvent FinishedSelecting(_selectedSamples.Length > 0, _selectedSamples.Start, _selectedSamples.Length, _channelSelected)
        End Set
    End Property

#Region " Painting "
    ''' <summary>
    ''' Factor previewed while the amplify handle is dragged, from 0 up to the factor for +12 dB; it
    ''' is applied on mouse up.
    ''' </summary>
    Private _currentAmplify As Double
    ''' <summary>
    ''' Width in pixels of the audio area: the whole part at MeasureSize pixels per second. It is
    ''' overridable, so a subclass may report another length.
    ''' </summary>
    Protected Overridable Function GetDrawLength() As Integer
        Return GetWaveBitWidth()
    End Function

    ''' <summary>
    ''' Paints in content coordinates: background, grid, waveform lanes with their selected and
    ''' amplify-preview overlays, spectrum lanes with status text, selection overlays, the splitter
    ''' bar and the time indicator. The scroll indicator comes last, in control coordinates.
    ''' Painting also starts spectrum or zoom renders when the shown bitmaps no longer match the
    ''' view.
    ''' </summary>
    Protected Overrides Sub OnFullPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnFullPaint(e)
        AutoResize()
        ' AutoResize runs first so that AutoScrollMinSize, used for the widths below, matches the
        ' current part.
        e.Graphics.Clear(GraphiteStyle.GetColor(-0.1))
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)

        ' The clip rectangle is shifted by the scroll offset so later code can compare it with
        ' content coordinates. Scrolled 300 pixels right, a clip starting at control x 0 starts at
        ' content x 300.
        e = New PaintEventArgs(e.Graphics, New Rectangle(e.ClipRectangle.X - AutoScrollPosition.X, e.ClipRectangle.Y - AutoScrollPosition.Y, e.ClipRectangle.Width, e.ClipRectangle.Height))

        Dim i As Integer
        i = 0
        ' A vertical line every MeasureSize pixels across the waveform area; at this view's scale
        ' that is one line per second of audio.
        While i < Math.Max(Width, AutoScrollMinSize.Width)
            e.Graphics.DrawLine(New Pen(Color.FromArgb(128, GraphiteStyle.GetColor(0.3))), i, 0, i, WaveformHeight)
            i += MeasureSize
        End While

        If EnableSpectrum Then
            ' The spectrum area's background is the first colour of the chosen palette, visible
            ' wherever no spectrum bitmap is drawn.
            Dim backColor As Drawing.Color = SpectrumPalettes.SpectrumPalettes(My.Settings.DefaultSpectrumPalette).Colors(0)
            e.Graphics.FillRectangle(New SolidBrush(backColor), 0, EditorHeight - SpectrumHeight, Math.Max(Width, AutoScrollMinSize.Width), SpectrumHeight)
        End If

        If Not Part Is Nothing Then
            If GetDrawLength() > 0 AndAlso WaveformHeight > 0 Then
                ' Divider lines between channel lanes. Each lane is WaveformHeight \ nChannels
                ' high, so 200 pixels and 2 channels put one line at y 100.
                For i = 1 To Part.Format.nChannels - 1
                    e.Graphics.DrawLine(New Pen(Color.FromArgb(128, GraphiteStyle.GetColor(0.3))), e.ClipRectangle.X, i * (WaveformHeight \ Part.Format.nChannels), e.ClipRectangle.Right, i * (WaveformHeight \ Part.Format.nChannels))
                Next

                e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                e.Graphics.FillRectangle(New SolidBrush(Drawing.Color.FromArgb(100, GraphiteStyle.TextColor)), New Rectangle(0, 0, GetDrawLength(), WaveformHeight))
                e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default
            End If

            e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality

            DrawSelectionLayerBottom(e.Graphics)
            Dim clip As Drawing.Region = e.Graphics.Clip

            ' During an amplify drag the selection is clipped out, so the unscaled waveform does
            ' not show beneath the preview. The saved clip is restored after the preview.
            If _currentTool = ToolTypeEnum.TimeSelect AndAlso _isAmplifying Then
                e.Graphics.SetClip(GetSelectedRect(AudioEditorArea.Waveform), Drawing.Drawing2D.CombineMode.Exclude)
            End If

            Dim waveColor As Drawing.Color = GraphiteStyle.TextColor

            ' Wave bitmap cache. When the whole part is at least as wide as the view, each bitmap
            ' covers only the clip's width and samples and is drawn at the clip's x. Otherwise it
            ' covers the whole part and is drawn at x 0. A bitmap is rebuilt when flagged stale,
            ' when missing, or when its width is wrong for the current mode.
            For i = 0 To _currentWaveBitmap.Length - 1
                If _needsWaveRefresh OrElse _currentWaveBitmap(i) Is Nothing OrElse _currentWaveBitmap(i).Width <> If(GetWaveBitWidth() >= Math.Max(Width, AutoScrollMinSize.Width), e.ClipRectangle.Width, GetWaveBitWidth()) Then
                    If GetWaveBitWidth() >= Math.Max(Width, AutoScrollMinSize.Width) Then
                        _currentWaveBitmap(i) = AudioVisualization.GetWaveBitmap(Part.ReadOnlyChannel(i), New Pen(Color.FromArgb(100, 0, 0, 255)), e.ClipRectangle.Width, WaveformHeight \ Part.Format.nChannels, PixelToSample(e.ClipRectangle.Left), PixelToSample(e.ClipRectangle.Right) - PixelToSample(e.ClipRectangle.Left))
                    Else
                        _currentWaveBitmap(i) = AudioVisualization.GetWaveBitmap(Part.ReadOnlyChannel(i), New Pen(Color.FromArgb(100, 0, 0, 255)), GetWaveBitWidth(), WaveformHeight \ Part.Format.nChannels, 0, Part.ReadOnlyChannel(i).Count)
                    End If

                    ' The selected look is a recoloured copy. In the standard 5 by 5 colour-matrix
                    ' layout, these rows drop the source colour, double its alpha and add the text
                    ' colour, so a wave pixel of alpha 100 becomes the text colour at alpha 200.
                    _currentWaveSelBitmap(i) = GraphicsUtils.ApplyColorMatrix(_currentWaveBitmap(i), New Single()() _
                    {New Single() {0, 0, 0, 0, 0}, New Single() {0, 0, 0, 0, 0}, _
                     New Single() {0, 0, 0, 0, 0}, New Single() {0, 0, 0, 2, 0}, _
                     New Single() {CSng(waveColor.R / 255), CSng(waveColor.G / 255), CSng(waveColor.B / 255), 0, 1}}, Drawing.Imaging.PixelFormat.Format32bppPArgb)
                    ' The stale flag is cleared only after the last channel, so every channel is
                    ' rebuilt in the same pass.
                    If i = _currentWaveBitmap.Length - 1 Then _needsWaveRefresh = False
                End If
            Next

            For c As Integer = 0 To _currentWaveBitmap.Length - 1
                ' Bilinear scaling is used only when the cached bitmap's height no longer fits the
                ' lane. This happens while the splitter is dragged, because the rebuild is flagged
                ' only on mouse up.
                e.Graphics.InterpolationMode = If(WaveformHeight \ Part.Format.nChannels <> _currentWaveBitmap(c).Height, Drawing.Drawing2D.InterpolationMode.Bilinear, Drawing.Drawing2D.InterpolationMode.NearestNeighbor)
                Dim selectedClip As Drawing.Region = e.Graphics.Clip

                ' For a selected channel, the selected span is drawn from the recoloured bitmap
                ' and then clipped out, so the plain waveform is drawn only around it. The source
                ' x subtracts the bitmap's own left edge, which is the clip's x in the wide mode
                ' and 0 otherwise.
                If ToolType = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length > 0 AndAlso _channelSelected(c) AndAlso Not _isAmplifying Then
                    Dim selRect As New Rectangle(SampleToPixel(_selectedSamples.Start), c * (WaveformHeight \ Part.Format.nChannels), SampleToPixel(_selectedSamples.Length), WaveformHeight \ Part.Format.nChannels)
                    e.Graphics.SetClip(selRect, Drawing.Drawing2D.CombineMode.Intersect)
                    Dim destRect As New Rectangle(If(GetWaveBitWidth() >= Math.Max(Width, AutoScrollMinSize.Width), e.ClipRectangle.X, 0), CInt(WaveformHeight / Part.Format.nChannels * c), _currentWaveBitmap(c).Width, WaveformHeight \ Part.Format.nChannels)
                    e.Graphics.DrawImage(_currentWaveSelBitmap(c), selRect, New Rectangle(selRect.X - destRect.X, 0, selRect.Width, _currentWaveBitmap(c).Height), GraphicsUnit.Pixel)
                    e.Graphics.SetClip(selectedClip, Drawing.Drawing2D.CombineMode.Replace)

                    e.Graphics.SetClip(selRect, Drawing.Drawing2D.CombineMode.Exclude)
                End If

                'Draw waveform
                e.Graphics.DrawImage(_currentWaveBitmap(c), New Rectangle(If(GetWaveBitWidth() >= Math.Max(Width, AutoScrollMinSize.Width), e.ClipRectangle.X, 0), CInt(WaveformHeight / Part.Format.nChannels * c), _currentWaveBitmap(c).Width, WaveformHeight \ Part.Format.nChannels))
                ' Restores the clip saved for this lane, so the next lane is not clipped by this
                ' lane's selection.
                e.Graphics.SetClip(selectedClip, Drawing.Drawing2D.CombineMode.Replace)
            Next

            'Draw amplification
            If _currentTool = ToolTypeEnum.TimeSelect AndAlso _isAmplifying Then
                e.Graphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.Bilinear
                Dim amplifyRect As Rectangle = GetSelectedRect(AudioEditorArea.Waveform)
                ' Centres the scaled lane vertically. A 100-pixel lane and factor 1.5 give a top
                ' of (100 - 150) \ 2 = -25 and a 150-pixel image clipped to the lane; factor 0.5
                ' gives a top of 25 and a height of 50.
                Dim top As Integer = CInt(WaveformHeight \ Part.Format.nChannels - _currentAmplify * (WaveformHeight \ Part.Format.nChannels))
                top \= 2
                For i = 0 To _channelSelected.Length - 1
                    If _channelSelected(i) Then
                        ' The clip is the selection's span intersected with this channel's lane,
                        ' so a loud preview cannot spill into the next lane.
                        e.Graphics.SetClip(amplifyRect, Drawing.Drawing2D.CombineMode.Replace)
                        e.Graphics.SetClip(New Rectangle(0, CInt(i * (WaveformHeight / Part.Format.nChannels)), Math.Max(Width, AutoScrollMinSize.Width), WaveformHeight \ Part.Format.nChannels), Drawing.Drawing2D.CombineMode.Intersect)
                        e.Graphics.DrawImage(_currentWaveSelBitmap(i), New RectangleF(CSng(amplifyRect.X), CSng(top + i * (WaveformHeight / Part.Format.nChannels)), CSng(amplifyRect.Width), CSng(_currentAmplify * (WaveformHeight \ Part.Format.nChannels))), New Rectangle(amplifyRect.X - e.ClipRectangle.X, 0, amplifyRect.Width, WaveformHeight \ Part.Format.nChannels), GraphicsUnit.Pixel)
                    End If
                Next
                e.Graphics.Clip = clip
            End If

            If EnableSpectrum Then
                e.Graphics.InterpolationMode = My.Settings.SpectrumQuality
                If SpectrumHeight > 0 Then

                    ' Counts missing raw spectra, and stretched spectra that are missing or sized
                    ' for another lane height; these counts decide between a new render and only a
                    ' new zoom.
                    Dim specBitmapCount As Integer = 0, specStretchedCount As Integer = 0
                    For i = 0 To _currentSpectBitmap.Length - 1
                        If _currentSpectBitmap(i) Is Nothing Then specBitmapCount += 1
                        If _stretchedSpectBitmap(i) Is Nothing OrElse _stretchedSpectBitmap(i).Height <> Math.Max(1, SpectrumHeight \ _stretchedSpectBitmap.Length) Then specStretchedCount += 1
                    Next

                    ' A new spectrum is rendered when the view has scrolled away from the sample
                    ' the current one starts at, or when the visible width changed and no usable
                    ' raw bitmap exists. Otherwise, if every raw bitmap exists but a stretched one
                    ' is missing or the wrong height, only the zoom is redone. Called while busy,
                    ' each cancels its worker and flags a rerun.
                    If _currentSpectPosition <> PixelToSample(Math.Abs(AutoScrollPosition.X)) OrElse (_currentSpectSamples <> PixelToSample(Width) AndAlso (_currentSpectBitmap.Length = 0 OrElse _currentSpectBitmap(0) Is Nothing OrElse _currentSpectBitmap(0).Width < 2)) Then
                        RefreshSpectrums()
                    ElseIf specBitmapCount = 0 AndAlso specStretchedCount > 0 Then
                        RefreshZoom()
                    End If

                    ' Lane i starts at WaveformHeight + SpectrumBarHeight + i * (SpectrumHeight \
                    ' lanes).
                    For i = 0 To _stretchedSpectBitmap.Length - 1
                        If _stretchedSpectBitmap(i) IsNot Nothing Then _
                            DrawSpectrumView(_stretchedSpectBitmap(i), e.Graphics, e.ClipRectangle, WaveformHeight + SpectrumBarHeight + i * (SpectrumHeight \ _stretchedSpectBitmap.Length))

                        Dim msg As String = Nothing

                        ' Status text, first match wins: rendering (or no raw bitmap yet), then
                        ' zooming, then a failed render.
                        If _currentSpectBitmap(i) Is Nothing OrElse spectrumWorker.IsBusy Then
                            msg = "Generating spectrum...   "
                        ElseIf logZoomWorker.IsBusy Then
                            msg = "Zooming..."
                        ElseIf _wasSpectrumError Then
                            msg = "Error generating spectrum"
                        End If

                        If msg IsNot Nothing Then
                            e.Graphics.DrawString(msg, Font, Brushes.White, New Rectangle(Math.Abs(AutoScrollPosition.X), WaveformHeight + SpectrumBarHeight + i * (SpectrumHeight \ _stretchedSpectBitmap.Length), Math.Max(Width, AutoScrollMinSize.Width), SpectrumHeight))
                        End If
                    Next
                End If
            End If

            DrawSelectionLayerTop(e.Graphics)
        End If

        If EnableSpectrum Then
            ' The bar starts one pixel left of the content and is one pixel wider, so the left
            ' edge of its outline falls outside the view.
            Dim cubeRect As Rectangle = New Rectangle(-1, WaveformHeight, Math.Max(Width, AutoScrollMinSize.Width) + 1, SpectrumBarHeight)
            e.Graphics.FillRectangle(New SolidBrush(GraphiteStyle.GetColor(If(_isDraggingSpectrumBar, -0.1, 0))), cubeRect)
            e.Graphics.DrawRectangle(New Pen(GraphiteStyle.LineColor), cubeRect)
        End If

        ' The time indicator is skipped while playing. ResetTransform comes before the scroll
        ' indicator, so that indicator is drawn in control coordinates.
        If Not UIEvents.IsPlaying Then DrawTimeIndicator(e.Graphics)
        e.Graphics.ResetTransform()
        DrawScrollIndicator(e.Graphics)
    End Sub

    ''' <summary>
    ''' Places a spectrum bitmap over the pixels of the samples it was rendered from, so after a
    ''' scroll the old image stays under its audio until the new render arrives. The bitmap is drawn
    ''' unscaled when it already matches that span and the lane height, and stretched otherwise. A
    ''' span of zero pixels draws nothing.
    ''' </summary>
    Private Sub DrawSpectrumView(ByVal b As Bitmap, ByVal gr As Graphics, ByVal clip As Rectangle, ByVal y As Integer)
        Dim x As Integer = SampleToPixel(_currentSpectPosition)
        Dim w As Integer = SampleToPixel(_currentSpectSamples)
        Dim h As Integer = SpectrumHeight \ _stretchedSpectBitmap.Length
        If w > 0 Then
            If b.Width = w AndAlso b.Height = h Then
                gr.DrawImageUnscaled(b, x, y)
            Else
                gr.DrawImage(b, New Rectangle(x, y, w, h))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shades the selected time span in every waveform lane before the waveforms are drawn over it:
    ''' alpha 100 for selected channels, 50 for the rest.
    ''' </summary>
    Private Sub DrawSelectionLayerBottom(ByVal gr As Graphics)
        If GetDrawLength() > 0 AndAlso _currentTool = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length > 0 Then
            Dim x As Integer = SampleToPixel(_selectedSamples.Start)
            Dim w As Integer = SampleToPixel(_selectedSamples.Length)
            Dim h As Integer = WaveformHeight \ Part.Format.nChannels

            If WaveformHeight > 0 Then
                gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                For i = 0 To Part.Format.nChannels - 1
                    gr.FillRectangle(New SolidBrush(Color.FromArgb(If(_channelSelected(i), 100, 50), GraphiteStyle.TextShadow)), New Rectangle(x, i * h, w, h))
                Next
                gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws the overlays above the audio. For a time selection these are spectrum shading, channel
    ''' checkboxes, move and amplify handles, and a readout for the active drag. For a band they are
    ''' the band in each spectrum lane, checkboxes and the amplify handle. checkBoxSize is measured
    ''' here, and the mouse handlers hit-test with it, so a box becomes clickable only after one
    ''' paint.
    ''' </summary>
    Private Sub DrawSelectionLayerTop(ByVal gr As Graphics)
        If GetDrawLength() > 0 Then
            If _currentTool = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length > 0 Then
                checkBoxSize = CheckBoxRenderer.GetGlyphSize(gr, Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal)

                If EnableSpectrum Then
                    Dim h As Integer = SpectrumHeight \ Part.Format.nChannels
                    Dim x As Integer = SampleToPixel(_selectedSamples.Start)
                    Dim w As Integer = SampleToPixel(_selectedSamples.Length)
                    ' Height equals EditorHeight, so y is the top of the spectrum area.
                    Dim y As Integer = Height - SpectrumHeight

                    For i = 0 To Part.Format.nChannels - 1
                        Dim brushAlpha As Integer = If(_channelSelected(i), 150, 50)
                        gr.FillRectangle(New SolidBrush(Color.FromArgb(brushAlpha, GraphiteStyle.TextShadow)), New Rectangle(x, y + i * h, w, h))
                        gr.DrawRectangle(New Pen(GraphiteStyle.TextShadow), New Rectangle(x, y + i * h, w, h))
                    Next
                End If

                Dim selectedRect As Rectangle = GetSelectedRect(AudioEditorArea.Auto)

                ' Checkboxes and handles need a selection at least 40 pixels tall (70 for the
                ' amplify handle). They are hidden while a selection or move drag runs, and when
                ' the editor is read-only.
                If selectedRect.Height >= 40 AndAlso Not [ReadOnly] AndAlso Not _isMoving AndAlso Not _isSelecting Then
                    For i = 0 To Part.Format.nChannels - 1
                        Dim cstate As Windows.Forms.VisualStyles.CheckBoxState = CType(If(_channelSelected(i), Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal, Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal), Windows.Forms.VisualStyles.CheckBoxState)
                        ' CheckBoxState numbers Normal, Hot and Pressed consecutively, so adding 2
                        ' turns CheckedNormal or UncheckedNormal into the matching Pressed state
                        ' while a box is held.
                        If _isChecking AndAlso _checkChan = i Then cstate = CType(cstate + 2, Windows.Forms.VisualStyles.CheckBoxState)
                        Dim r As Rectangle = GetChanCheck(checkBoxSize, i)
                        CheckBoxRenderer.DrawCheckBox(gr, r.Location, cstate)
                    Next

                    ' Handle positions match the hit tests in OnMouseDown and GetAmplifyHandle:
                    ' the move box sits at (10, 10) and the amplify box at (10, 40) from the
                    ' selection's corner. The dark variant is used when the selection starts in
                    ' the waveform area.
                    DrawMoveHandle(gr, selectedRect.Location + New Size(10, 10), True, True, selectedRect.Y < WaveformHeight)
                    If selectedRect.Height >= 70 Then DrawAmplifyHandle(gr, selectedRect.Location + New Size(10, 40), selectedRect.Y < WaveformHeight)
                End If

                Dim selectedBrush As New SolidBrush(If(selectedRect.Y < WaveformHeight, GraphiteStyle.LineColor, GraphiteStyle.TextColor))

                If _isSelecting Then
                    ' Readout while selecting: start and length in seconds, to one decimal. At
                    ' 44100 Hz, a start at sample 88200 reads 2.0 Seconds.
                    gr.DrawString((PixelToSample(selectedRect.X) / Part.Format.nSamplesPerSec).ToString("N01") & " Seconds" & vbNewLine & (CDbl(PixelToSample(selectedRect.Right) - PixelToSample(selectedRect.X)) / Part.Format.nSamplesPerSec).ToString("N01") & " Seconds Long", SystemFonts.DefaultFont, selectedBrush, selectedRect.X + 10, selectedRect.Y + 10)
                ElseIf _isMoving Then
                    ' While moving, outlines the drop position and shows its start time and its
                    ' offset from the current selection, both in seconds.
                    gr.DrawPath(Pens.White, GraphicsUtils.GetRoundedRect(GetMoveRect, 5))
                    gr.DrawString((CDbl(PixelToSample(GetMoveRect.X)) / Part.Format.nSamplesPerSec).ToString("N01") & " Seconds" & vbNewLine & (CDbl(PixelToSample(GetMoveRect.X) - PixelToSample(selectedRect.X)) / Part.Format.nSamplesPerSec).ToString("N01") & " Seconds Difference", SystemFonts.DefaultFont, selectedBrush, GetMoveRect.X + 10, GetMoveRect.Y + 10)
                ElseIf _isAmplifying Then
                    ' While amplifying, shows the factor in decibels and as a percent; the %
                    ' format multiplies by 100, so factor 2 reads 200.0%.
                    gr.DrawString(AudioVisualization.FactorToDecibel(_currentAmplify).ToString("0.0") & " dB (" & _currentAmplify.ToString("0.0%)"), Font, selectedBrush, selectedRect.X + 40, selectedRect.Y + 40)
                End If
            End If

            ' AndAlso binds tighter than OrElse here: FrequencySelect always enters, and
            ' RectangleFrequencySelect enters only with a sample span.
            If _currentTool = ToolTypeEnum.FrequencySelect OrElse _currentTool = ToolTypeEnum.RectangleFrequencySelect AndAlso _selectedSamples.Length > 0 Then
                If _selectedFreqs.Length > 0 Then
                    ' FrequencyToY measures from the top of one lane, so the band's y is offset by
                    ' the spectrum top and, for each channel, by whole lanes.
                    Dim freqY1 As Integer = FrequencyToY(_selectedFreqs.Start)
                    Dim freqY2 As Integer = FrequencyToY(_selectedFreqs.Start + _selectedFreqs.Length)

                    Dim y As Integer = EditorHeight - SpectrumHeight
                    freqY1 += y
                    freqY2 += y

                    Dim x1 As Integer = 0, x2 As Integer = Math.Max(Width, AutoScrollMinSize.Width)
                    ' A rectangle selection spans only its samples; a plain band selection spans
                    ' the whole width.
                    If _currentTool = ToolTypeEnum.RectangleFrequencySelect Then
                        x1 = SampleToPixel(_selectedSamples.Start)
                        x2 = SampleToPixel(_selectedSamples.Start + _selectedSamples.Length)
                    End If

                    checkBoxSize = CheckBoxRenderer.GetGlyphSize(gr, Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal)
                    For i = 0 To Part.Format.nChannels - 1
                        Dim specRect As Rectangle = New Rectangle(x1, Math.Min(freqY1, freqY2) + i * (SpectrumHeight \ Part.Format.nChannels), x2 - x1, Math.Abs(freqY2 - freqY1))
                        gr.FillRectangle(New SolidBrush(Color.FromArgb(If(_channelSelected(i), 100, 50), GraphiteStyle.TextShadow)), specRect)
                        gr.DrawRectangle(New Pen(Color.FromArgb(200, GraphiteStyle.TextShadow)), specRect)
                        ' The channel the drag started in gets no checkbox; the other channels get
                        ' one to add or remove them.
                        If _selectStartChannel <> i Then
                            Dim cstate As Windows.Forms.VisualStyles.CheckBoxState = CType(If(_channelSelected(i), Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal, Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal), Windows.Forms.VisualStyles.CheckBoxState)
                            If _isChecking AndAlso _checkChan = i Then cstate = CType(cstate + 2, Windows.Forms.VisualStyles.CheckBoxState)
                            Dim r As Rectangle = GetChanCheck(checkBoxSize, i)
                            CheckBoxRenderer.DrawCheckBox(gr, r.Location, cstate)
                        End If

                    Next
                    Dim amplifyPoint As Point
                    ' amplifyPoint stays empty when read-only, but an amplify drag cannot start
                    ' then, so the readout below never uses it unset.
                    If Not [ReadOnly] Then
                        amplifyPoint = GetAmplifyHandle.Location
                        DrawAmplifyHandle(gr, amplifyPoint, False)
                    End If
                    If _isAmplifying Then
                        Dim text As String = AudioVisualization.FactorToDecibel(_currentAmplify).ToString("0.0") & " dB (" & _currentAmplify.ToString("0.0%)")
                        Dim format As New StringFormat
                        format.LineAlignment = StringAlignment.Center
                        ' The readout sits 30 pixels right of the handle, vertically centred on
                        ' its 20-pixel height.
                        GraphiteStyle.DrawText(gr, text, Font, New Rectangle(amplifyPoint.X + 30, amplifyPoint.Y, 0, 20), format, True, True)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Draws the 21 by 21 rounded move handle at p, with arrowed lines through its centre, vertical
    ''' and horizontal as requested.
    ''' </summary>
    Private Sub DrawMoveHandle(ByVal gr As Graphics, ByVal p As Point, ByVal drawHoriz As Boolean, ByVal drawVert As Boolean, ByVal dark As Boolean)
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        Dim selectedPen As New Pen(If(dark, GraphiteStyle.TextColor, GraphiteStyle.TextShadow), 1.0F)
        selectedPen.StartCap = Drawing2D.LineCap.ArrowAnchor
        selectedPen.EndCap = Drawing2D.LineCap.ArrowAnchor

        gr.FillPath(New SolidBrush(Drawing.Color.FromArgb(100, If(dark, GraphiteStyle.TextShadow, GraphiteStyle.TextColor))), GraphicsUtils.GetRoundedRect(New Rectangle(p, New Size(21, 21)), 2))
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default

        If drawVert Then gr.DrawLine(selectedPen, p.X + 10, p.Y, p.X + 10, p.Y + 20)
        If drawHoriz Then gr.DrawLine(selectedPen, p.X, p.Y + 10, p.X + 20, p.Y + 10)
    End Sub

    ''' <summary>
    ''' Draws the 20 by 20 rounded amplify handle, with the Amplify icon tinted and inset 2 pixels.
    ''' </summary>
    Private Sub DrawAmplifyHandle(ByVal gr As Graphics, ByVal p As Point, ByVal dark As Boolean)
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        gr.FillPath(New SolidBrush(Drawing.Color.FromArgb(100, If(dark, GraphiteStyle.TextShadow, GraphiteStyle.TextColor))), GraphicsUtils.GetRoundedRect(New Rectangle(p, New Size(20, 20)), 2))
        gr.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        gr.DrawImageColorized(My.Resources.Amplify, If(dark, GraphiteStyle.TextColor, GraphiteStyle.TextShadow), New Rectangle(p + New Size(2, 2), My.Resources.Amplify.Size), New Rectangle(Point.Empty, My.Resources.Amplify.Size), GraphicsUnit.Pixel)
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default

    End Sub

#End Region

#Region " Actions "

    ''' <summary>
    ''' Starts the gesture under a press. A left press on the splitter bar starts resizing. On a
    ''' time selection's move box, or on the amplify handle, it saves an undo step and starts that
    ''' drag. With a frequency tool in the spectrum, it starts a band or a checkbox press; otherwise
    ''' it starts a time selection. A right press opens a context menu.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A click gives the editor the focus, so the Edit menu acts on it.
        Focus()
        ' Shifts the point by the scroll offset so every test below works in content coordinates,
        ' the same as painting.
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)
        ' Only a point strictly between the waveform's bottom and the spectrum's top counts as the
        ' bar.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso _
           e.Y > WaveformHeight AndAlso e.Y < WaveformHeight + SpectrumBarHeight _
        Then
            _isDraggingSpectrumBar = True
            Refresh()
        Else
            If Not Part Is Nothing Then

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    _startPoint = e.Location

                    Dim selectedRect As Rectangle
                    If Not [ReadOnly] AndAlso _currentTool = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length > 0 Then
                        selectedRect = GetSelectedRect(AudioEditorArea.Auto)
                        ' This 20 by 20 box at (10, 10) from the selection's corner is where
                        ' DrawSelectionLayerTop draws the move handle.
                        If New Rectangle(selectedRect.Location + New Size(10, 10), New Size(20, 20)).Contains(e.Location) Then
                            ' The undo step is saved when the drag starts, so the whole move
                            ' undoes in one step.
                            UndoRedo.SaveUndo(MainForm.Project, "Move Audio")
                            _isMoving = True
                            _currentPoint = _startPoint
                            Refresh()
                            Return
                        End If
                    End If

                    If Not [ReadOnly] AndAlso GetAmplifyHandle.Contains(e.Location) Then
                        UndoRedo.SaveUndo(MainForm.Project, "Amplify Audio")
                        _isAmplifying = True
                        ' The preview starts at factor 1, meaning no change, until the mouse
                        ' moves.
                        _currentAmplify = 1.0
                        Refresh()
                        Return
                    End If

                    If GetWaveBitWidth() > 0 Then
                        ' Frequency tools in the spectrum area: a press on a channel checkbox of
                        ' an existing band starts a checkbox press, and any other press starts a
                        ' new band.
                        If (_currentTool = ToolTypeEnum.FrequencySelect OrElse _
                           _currentTool = ToolTypeEnum.RectangleFrequencySelect) _
                          AndAlso EnableSpectrum AndAlso e.Y >= (EditorHeight - SpectrumHeight) Then
                            If _selectedSamples.Length > 0 AndAlso _selectedFreqs.Length > 0 Then
                                Dim check As Integer = IsOnChanCheck(checkBoxSize, e.Location)
                                If check >= 0 Then
                                    _checkChan = check
                                    _isChecking = True
                                End If
                            End If
                            If Not _isChecking Then
                                ' Lane index from the y offset into the spectrum: with
                                ' SpectrumHeight 200 and 2 channels, y 150 into the area is lane
                                ' 1.
                                _selectStartChannel = (e.Y - (EditorHeight - SpectrumHeight)) \ (SpectrumHeight \ Part.Format.nChannels)
                                ' The y offset within the lane becomes a fraction measured from
                                ' the lane's bottom. InverseSmoothInterpolate maps that fraction
                                ' through the zoom level to a fraction of half the sample rate; 25
                                ' pixels into a 100-pixel lane passes 0.75.
                                _selectedFreqs.Start = (e.Y - EditorHeight + SpectrumHeight - _selectStartChannel * (SpectrumHeight \ Part.Format.nChannels))
                                _selectedFreqs.Start = CInt(AudioVisualization.InverseSmoothInterpolate(((1 - (_selectedFreqs.Start / (SpectrumHeight \ Part.Format.nChannels)))), _currentLog) * (Part.Format.nSamplesPerSec \ 2))
                                _selectedFreqs.Length = 0
                                _startFreq = _selectedFreqs.Start
                                ' Sample under the press, from its fraction of the whole part's
                                ' width capped at 1.
                                _selectedSamples.Start = CInt(Math.Min(1, (CDbl(e.X) / GetWaveBitWidth)) * (Part.ReadOnlyChannel(0).Count))
                                _selectedSamples.Length = 0
                                _isSelecting = True
                                For i = 0 To _channelSelected.Length - 1
                                    ' Only the lane pressed in is selected, or every channel when
                                    ' ToolBothChannels is on.
                                    _channelSelected(i) = ((i = _selectStartChannel) Or _currentToolBothChans)
                                Next
                            End If
                            Refresh()
                            Return
                        End If
                    End If

                    ' Reached by the time tool anywhere, and by frequency tools in the waveform
                    ' area. Switching ToolType to the time tool clears any selection first.
                    If GetWaveBitWidth() > 0 AndAlso _
                       (_currentTool = ToolTypeEnum.TimeSelect OrElse _
                       e.Y <= WaveformHeight) Then
                        If _selectedSamples.Length > 0 Then
                            ' With a time selection present, a press on a channel checkbox only
                            ' starts a checkbox press; the toggle happens on mouse up.
                            Dim check As Integer = IsOnChanCheck(checkBoxSize, e.Location)
                            If check >= 0 Then
                                _checkChan = check
                                _isChecking = True
                            End If
                        End If
                        If Not _isChecking Then


                            If _currentTool <> ToolTypeEnum.TimeSelect Then
                                ToolType = ToolTypeEnum.TimeSelect
                            End If
                            _isSelecting = True
                            ' Start sample from the fraction of the part's width, capped at the
                            ' last sample: with 441 pixels for 44100 samples, x 441 gives 44100
                            ' and is capped to 44099.
                            _selectedSamples.Start = CInt(Math.Min(1, (CDbl(e.X) / GetWaveBitWidth)) * (Part.ReadOnlyChannel(0).Count))
                            If _selectedSamples.Start >= Part.ReadOnlyChannel(0).Count Then
                                _selectedSamples.Start = Part.ReadOnlyChannel(0).Count - 1
                            End If
                            _selectedSpectrum = ((EditorHeight - e.Y)) <= SpectrumHeight
                            AllChannelsSelected = False
                            ' The press selects only the channel lane under it: with
                            ' WaveformHeight 200 and 2 channels, y 130 is lane floor(130 / 100) =
                            ' 1.
                            If e.Y < WaveformHeight Then
                                _selectedSpectrum = False
                                _channelSelected(CInt(Math.Floor((e.Y) / ((WaveformHeight) / Part.Format.nChannels)))) = True
                            Else
                                _selectedSpectrum = True
                                ' Rows below the last whole lane belong to the last channel.
                                _channelSelected(Math.Min(Part.Format.nChannels - 1, ((e.Y) - (EditorHeight - SpectrumHeight)) \ (SpectrumHeight \ Part.Format.nChannels))) = True
                            End If
                            _selectedSamples.Length = 0
                        End If
                    End If
                    Refresh()
                ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                    ' Menu items are enabled on each right press to match the current selection,
                    ' tool and read-only state.
                    CopyToolStripMenuItem.Enabled = CanCopy()
                    CutToolStripMenuItem.Enabled = CanCut() AndAlso Not [ReadOnly]
                    SilenceToolStripMenuItem.Enabled = Not [ReadOnly]
                    DeleteToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso ToolType = ToolTypeEnum.TimeSelect
                    TrimToSelectionToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso ToolType = ToolTypeEnum.TimeSelect
                    PasteToolStripMenuItem.Enabled = Not [ReadOnly] AndAlso CanPaste()

                    ' Inside the selection, in either area, the selection menu opens; the point is
                    ' shifted back to control coordinates for Show.
                    If GetSelectedRect(AudioEditorArea.Spectrum).Contains(e.Location) OrElse _
                        GetSelectedRect(AudioEditorArea.Waveform).Contains(e.Location) Then
                        mnuSelection.Show(Me, e.Location + New Size(AutoScrollPosition))
                    Else
                        ' Elsewhere the selection collapses to a caret at the pressed sample,
                        ' which is where Paste inserts.
                        _selectedSamples.Length = 0
                        _selectedSamples.Start = CInt(If(Part.ReadOnlyChannel(0).Count > 0, e.X / GetWaveBitWidth * Part.ReadOnlyChannel(0).Count, 0))
                        mnuPart.Show(Me, e.Location + New Size(AutoScrollPosition))
                    End If


                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Changes the level of one frequency band by short-time FFT. Each frame of FreqRes samples is
    ''' windowed, transformed, has the band's bins and their mirror bins scaled, and is transformed
    ''' back. Only the frame's central slice is written, and frames advance by that slice's width,
    ''' so the slices tile SampleRange. It always returns Nothing; the output is the changed
    ''' Channels arrays. A cancellation stops it after the current step, leaving channels partly
    ''' changed.
    ''' </summary>
    Private Function AmplifyWork(ByVal obj As Object, ByVal bw As BackgroundWorker) As Object
        Dim args As AmplifyWorkArgs = CType(obj, AmplifyWorkArgs)
        Dim real(args.FreqRes - 1) As Double, imag(args.FreqRes - 1) As Double

        Dim fft As ZFFT.ComplexFFT = ZFFT.FFTFactory.CreateComplexFFT(real.Length)
        Dim p As New TaskProgress
        p.StartEvenFractionedTask(args.Channels.Length)
        If Not bw Is Nothing Then
            Dim bwp As New BackgroundWorkerProgress(bw, p)
        End If

        ' Frames step by 8% of the frame length, the same width as the written central slice. A
        ' frame of 4096 gives a step of 328, and the first offset, -0.46 * 4096 = -1884, lines
        ' slice index 1884 up with the range's first sample.
        Dim overlapPercent As Double = 0.08
        Dim overlapAmount As Integer = CInt(args.FreqRes * overlapPercent)

        For channel As Integer = 0 To args.Channels.Length - 1
            ' Frames overlap, so they read the channel as it was, not the bands already written.
            Dim source As Short() = CType(args.Channels(channel).Clone(), Short())
            ' One progress step for each frame, counting the offsets the loop below visits: a
            ' range of 10000 samples gives floor((10000 + 1884.16) / 328) + 1 = 37.
            p.StartEvenFractionedTask(CInt(Math.Floor((args.SampleRange.Length - (-(0.5 - overlapPercent / 2) * real.Length)) / overlapAmount) + 1))
            For offset As Integer = CInt(-(0.5 - overlapPercent / 2) * real.Length) To args.SampleRange.Length Step overlapAmount

                Dim samps As Integer
                samps = Math.Min(args.FreqRes, args.SampleRange.Length - offset)
                For i As Integer = 0 To real.Length - 1
                    ' Samples before the start or past the end of the channel are read as silence,
                    ' so a frame may hang over either edge.
                    If args.SampleRange.Start + i + offset >= args.Channels(channel).Length OrElse args.SampleRange.Start + i + offset < 0 Then
                        real(i) = 0
                    Else
                        ' Scaled to -1..1 and weighted by the Blackman-Harris window.
                        real(i) = source(args.SampleRange.Start + i + offset) / Short.MaxValue * ZFFT.WindowFunctions.BlackmanHarris(real.Length, i)
                    End If
                    imag(i) = 0
                Next
                If Not bw Is Nothing Then
                    p.SetProgress(0.2)
                    If bw.CancellationPending Then Return Nothing
                End If
                fft.Forward(real, imag)
                If Not bw Is Nothing Then
                    p.SetProgress(0.4)
                    If bw.CancellationPending Then Return Nothing
                End If
                ' The band's lower and upper frequencies become bin indices: each is taken as a
                ' fraction of half the sample rate, times half the frame. At 44100 Hz and 4096,
                ' 1000 to 3000 Hz is bins 93 to 279. Scaling bin N - i as well keeps the spectrum
                ' symmetric, so the inverse stays real; bin 0 has no mirror.
                For i As Integer = CInt(Math.Min(real.Length - 1, args.FreqRange.Start / (args.SampleRate \ 2) * (real.Length \ 2))) To CInt(((args.FreqRange.Start + args.FreqRange.Length) / (args.SampleRate \ 2)) * (real.Length \ 2))
                    real(i) *= args.Amplify
                    imag(i) *= args.Amplify
                    If i > 0 Then
                        real(real.Length - i) *= args.Amplify
                        imag(imag.Length - i) *= args.Amplify
                    End If
                Next
                If Not bw Is Nothing Then
                    p.SetProgress(0.6)
                    If bw.CancellationPending Then Return Nothing
                End If
                fft.Backward(real, imag)
                If Not bw Is Nothing Then
                    p.SetProgress(0.8)
                    If bw.CancellationPending Then Return Nothing
                End If
                ' Writes only the central slice, indices 1884 to 2211 for a frame of 4096, and
                ' stops short at the range's end. Each value is clamped to -1..1 before being
                ' scaled back to 16 bits.
                For i As Integer = CInt(real.Length * (0.5 - overlapPercent / 2)) To CInt(Math.Min(real.Length * (0.5 + overlapPercent / 2), args.SampleRange.Length - offset) - 1)
                    args.Channels(channel)(args.SampleRange.Start + i + offset) = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Math.Min(1, Math.Max(-1, real(i) + imag(i))) * Short.MaxValue)))
                Next
                If Not bw Is Nothing Then
                    ' NextTask is skipped after the last frame, and the channel-level NextTask is
                    ' skipped after the last channel, so progress steps match the task counts.
                    If offset + overlapAmount < args.SampleRange.Length Then p.NextTask()
                    If bw.CancellationPending Then Return Nothing
                End If
            Next
            If channel < args.Channels.Length - 1 Then p.NextTask()
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Multiplies the selection of the selected channels by factor, clipping at full scale: the
    ''' selected samples of a time selection, or only the selected frequency band (over the whole
    ''' part, or over the selected samples of a rectangle) through AmplifyWork. The caller saves
    ''' the undo step.
    ''' </summary>
    Public Sub AmplifySelection(ByVal factor As Double)
        If Part Is Nothing Then Exit Sub
        Dim chans As New List(Of Short())
        ' Collects the editable arrays of the selected channels; they are changed in place.
        For c As Integer = 0 To Part.Format.nChannels - 1
            If _channelSelected(c) Then chans.Add(Part.EditableChannel(c))
        Next
        If _currentTool = ToolTypeEnum.TimeSelect Then
            For Each ch As Short() In chans
                ' Time selection: each sample is multiplied and clamped, so factor 2 turns 20000
                ' into 32767, and factor 0 silences. The upper bound stops at the channel's end.
                For i As Integer = _selectedSamples.Start To Math.Min(ch.Length, _selectedSamples.Start + _selectedSamples.Length) - 1
                    ch(i) = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, ch(i) * factor)))
                Next
            Next
        ElseIf _selectedFreqs.Length > 0 Then
            Dim args As New AmplifyWorkArgs
            ' A rectangle selection limits the band change to its samples; a plain band selection
            ' applies to the whole part.
            args.SampleRange = If(_currentTool = ToolTypeEnum.RectangleFrequencySelect, _selectedSamples, New Range(0, Part.ReadOnlyChannel(0).Count))
            args.FreqRange = _selectedFreqs
            args.Amplify = factor
            args.Channels = chans.ToArray()
            args.SampleRate = Part.Format.nSamplesPerSec
            ' Frame length for AmplifyWork; at 44100 Hz each bin is 44100 / 4096, about 10.8 Hz,
            ' wide.
            args.FreqRes = 4096
            ProgressForm.DoWork("Amplifying Audio", New ProgressForm.DoWorkWithProgress(AddressOf AmplifyWork), args, True, FindForm())
        Else
            ' With neither kind of selection nothing changes and nothing is refreshed.
            Exit Sub
        End If
        RefreshBitmaps()
        Part.Selection.NeedsRefresh = True
        If Not Part.OneShot Then Part.ReRenderAudio()
    End Sub

    ''' <summary>
    ''' Drag-state flags. OnMouseDown sets the flag for the gesture it starts, OnMouseMove updates
    ''' that gesture, and OnMouseUp applies it and clears them all. Escape clears the move and
    ''' amplify flags, so the following mouse up applies neither.
    ''' </summary>
    Private _isMoving, _isSelecting, _isDraggingSpectrumBar, _isAmplifying, _isChecking As Boolean
    ''' <summary>
    ''' Channel whose checkbox was pressed; the toggle applies only if the release is on the same
    ''' box.
    ''' </summary>
    Private _checkChan As Integer
    Private _freqSelectCurs As Cursor
    ''' <summary>
    ''' Press point and latest point of a drag, in content coordinates; their x difference shifts
    ''' the move target.
    ''' </summary>
    Private _startPoint, _currentPoint As Point
    Private lastDelta As Integer
    ''' <summary>
    ''' Area a selection rectangle is computed for; Auto picks whichever of waveform and spectrum is
    ''' taller.
    ''' </summary>
    Private Enum AudioEditorArea
        Waveform
        Spectrum
        Auto
    End Enum

    ''' <summary>
    ''' Updates the tooltip only when the text changes, since OnMouseMove calls this on every move.
    ''' </summary>
    Protected Sub SetTip(ByVal tip As String)
        If tips.GetToolTip(Me) <> tip Then
            tips.SetToolTip(Me, tip)
        End If
    End Sub

    ''' <summary>
    ''' Updates the active drag, then sets the cursor and tooltip for what lies under the pointer.
    ''' Drag updates run only while the left button is held, and each one repaints at once.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)
        If e.Button = MouseButtons.Left Then

            If _isMoving Then
                _currentPoint = e.Location
                Refresh()
            ElseIf _isAmplifying Then
                If e.Y = _startPoint.Y Then
                    _currentAmplify = 1
                Else
                    ' Every 15 pixels above the press is 1 dB, capped at +12 dB (180 pixels): 45
                    ' pixels up gives 3 dB. At 300 or more pixels down the value reaches -20 dB,
                    ' which mutes to factor 0.
                    Dim db As Double = Math.Min(12, (_startPoint.Y - e.Y) / 15)
                    If db > -20 Then
                        _currentAmplify = AudioVisualization.DecibelToFactor(db)
                    Else
                        _currentAmplify = 0
                    End If
                End If
                Refresh()
            ElseIf _isSelecting Then
                If _currentTool = ToolTypeEnum.TimeSelect Then
                    ' The start is recomputed from the press point on each move, clamped to the
                    ' part and to its last sample, because the Length setter below may have moved
                    ' Start on the previous move.
                    _selectedSamples.Start = CInt(Math.Max(0, Math.Min(1, _startPoint.X / GetWaveBitWidth)) * (Part.ReadOnlyChannel(0).Count))
                    If _selectedSamples.Start >= Part.ReadOnlyChannel(0).Count Then
                        _selectedSamples.Start = Part.ReadOnlyChannel(0).Count - 1
                    End If
                    ' Length is the drag distance in samples, negative when dragging left but
                    ' never below -Start, and the Range setter then moves Start left. With 441
                    ' pixels for 44100 samples, a press at x 200 dragged to 150 gives Start 20000
                    ' and Length -5000, stored as Start 15000, Length 5000.
                    _selectedSamples.Length = CInt(Math.Max(-_selectedSamples.Start, (CDbl(e.Location.X) - Math.Min(_startPoint.X, GetWaveBitWidth())) / GetWaveBitWidth * (Part.ReadOnlyChannel(0).Count)))
                    ' Selects every channel whose lane, in the area the drag began in, touches the
                    ' dragged rectangle.
                    If _selectedSpectrum Then
                        For i = 0 To Part.Format.nChannels - 1
                            _channelSelected(i) = New Rectangle(0, CInt(WaveformHeight + SpectrumBarHeight + (i * ((SpectrumHeight) / Part.Format.nChannels))), GetWaveBitWidth, CInt((SpectrumHeight) / Part.Format.nChannels)).IntersectsWith(PointRect(e.Location, _startPoint))
                        Next
                    Else
                        For i = 0 To Part.Format.nChannels - 1
                            _channelSelected(i) = New Rectangle(0, CInt(i * ((WaveformHeight) / Part.Format.nChannels)), GetWaveBitWidth, CInt((WaveformHeight) / Part.Format.nChannels)).IntersectsWith(PointRect(e.Location, _startPoint))
                        Next
                    End If
                    ' A span running past the part's end is shortened to Count - 1 - Start
                    ' samples.
                    If _selectedSamples.Start + _selectedSamples.Length > Part.ReadOnlyChannel(0).Count Then _
                        _selectedSamples.Length = Part.ReadOnlyChannel(0).Count - 1 - _selectedSamples.Start

                    Refresh()
                ElseIf _currentTool = ToolTypeEnum.FrequencySelect OrElse _
                       _currentTool = ToolTypeEnum.RectangleFrequencySelect Then
                    ' y is measured from the top of the lane the band started in, so moving into
                    ' another lane still measures against the starting lane.
                    Dim y As Integer = e.Y - (EditorHeight - SpectrumHeight) - (_selectStartChannel * (SpectrumHeight \ Part.Format.nChannels))
                    y = YToFrequency(y)
                    ' The band starts at the lower of the two frequencies, and its length is their
                    ' distance.
                    _selectedFreqs.Length = Math.Abs(_startFreq - y)
                    _selectedFreqs.Start = Math.Min(y, _startFreq)
                    _selectedSamples.Start = PixelToSample(_startPoint.X)
                    ' The sample span follows the pointer too; a leftward drag gives a negative
                    ' length, which the Range setter flips.
                    _selectedSamples.Length = PixelToSample(e.X) - (_selectedSamples.Start)
                    Refresh()
                End If

            ElseIf _isDraggingSpectrumBar Then
                ' The ratio is the pointer's y as a fraction of the whole height, clamped to 0..1;
                ' WaveformHeight then applies it to the height without the bar.
                WaveformSpectrumRatio = Math.Max(0, Math.Min(1, e.Y / EditorHeight))
                Refresh()
                RaiseEvent WaveformSpectrumRatioChanged(Me, New EventArgs)

            End If
        End If

        ' Cursor and tooltip, first match wins: move handle or active move, then amplify handle or
        ' active amplify, then splitter bar, then a checkbox press, then hovering a checkbox.
        ' After those comes the tool's own cursor in the spectrum area or during a selection, and
        ' finally the I-beam.
        Dim checkChan As Integer = IsOnChanCheck(checkBoxSize, e.Location)
        If Not [ReadOnly] AndAlso Not _isSelecting AndAlso Not _isAmplifying AndAlso (_isMoving OrElse (_selectedSamples.Length > 0 AndAlso New Rectangle(GetSelectedRect(AudioEditorArea.Auto).Location + New Size(10, 10), New Size(20, 20)).Contains(e.Location))) Then
            Cursor = Cursors.SizeAll
            SetTip("Move Audio")
        ElseIf Not [ReadOnly] AndAlso (_isAmplifying OrElse GetAmplifyHandle.Contains(e.Location)) AndAlso Not _isSelecting Then
            Cursor = Cursors.SizeNS
            SetTip("Amplify Audio")
        ElseIf _isDraggingSpectrumBar OrElse e.Y > WaveformHeight AndAlso e.Y < WaveformHeight + SpectrumBarHeight Then
            Cursor = Cursors.HSplit
            SetTip("Spectrum View")
        ElseIf _isChecking Then
            Cursor = Cursors.Default
            SetTip(String.Empty)
        ElseIf checkChan >= 0 AndAlso Not _isSelecting Then
            Cursor = Cursors.Default
            SetTip("Select/Deselect Channel")
        Else
            ' Frequency tools show their cursor only in the spectrum area or while selecting.
            ' Elsewhere the I-beam shows, since a press there starts a time selection.
            If _currentTool = ToolTypeEnum.FrequencySelect Then
                If e.Y > WaveformHeight + SpectrumBarHeight OrElse _isSelecting Then
                    Cursor = _freqSelectCurs
                    SetTip(String.Empty)
                    Return
                End If
            End If
            If _currentTool = ToolTypeEnum.RectangleFrequencySelect OrElse _
                _currentTool = ToolTypeEnum.LassoFrequencySelect Then
                If e.Y > WaveformHeight + SpectrumBarHeight OrElse _isSelecting Then
                    Cursor = Cursors.Cross
                    SetTip(String.Empty)
                    Return
                End If
            End If
            Cursor = Cursors.IBeam
            SetTip(String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Applies the finished gesture, then clears every drag flag and repaints.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        e = New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)
        ' A move is applied only when the drop position differs from the selection's own
        ' rectangle; a move dropped in place changes no samples.
        If _isMoving AndAlso GetSelectedRect(AudioEditorArea.Auto) <> GetMoveRect() Then
            _isMoving = False
            Dim channels As Short()() = GetEditableSelectedChannels()
            ' For each channel: copy out the selected block, build the channel without it, then
            ' write the shortened channel back with the block inserted at the drop sample. With 10
            ' samples, a block at 2 of length 3 and a drop at 5, the result is s0 s1 s5 s6 s7 s2
            ' s3 s4 s8 s9, and the length is unchanged.
            For Each channel In channels
                Dim toCut(channel.Length - _selectedSamples.Length - 1) As Short
                Dim cutData(_selectedSamples.Length - 1) As Short
                Array.Copy(channel, _selectedSamples.Start, cutData, 0, _selectedSamples.Length)
                Array.Copy(channel, toCut, _selectedSamples.Start)
                Array.Copy(channel, _selectedSamples.Start + _selectedSamples.Length, toCut, _selectedSamples.Start, channel.Length - (_selectedSamples.Length + _selectedSamples.Start))
                Array.Copy(toCut, channel, PixelToSample(GetMoveRect.X))
                Array.Copy(cutData, 0, channel, PixelToSample(GetMoveRect.X), cutData.Length)
                Array.Copy(toCut, PixelToSample(GetMoveRect.X), channel, PixelToSample(GetMoveRect.X) + _selectedSamples.Length, toCut.Length - PixelToSample(GetMoveRect.X))

            Next
            ' The selection follows the block to its new place.
            _selectedSamples.Start = PixelToSample(GetMoveRect.X)
            _selectedSamples.Length = PixelToSample(GetMoveRect.Width)
            RefreshBitmaps()
            Part.Selection.NeedsRefresh = True
            If Not Part.OneShot Then Part.ReRenderAudio()
        ElseIf _isSelecting Then
            ' Only a time selection with nonzero length is reported as selected; a band is
            ' reported as no time selection.
            If _currentTool = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length <> 0 Then
                RaiseEvent FinishedSelecting(True, _selectedSamples.Start, _selectedSamples.Length, _channelSelected)
            Else
                RaiseEvent FinishedSelecting(False, 0, 0, _channelSelected)
            End If
        ElseIf _isAmplifying Then
            _isAmplifying = False
            AmplifySelection(_currentAmplify)
        ElseIf _isDraggingSpectrumBar Then
            ' Lane heights changed during the drag, so the wave bitmaps are rebuilt at the new
            ' size.
            _needsWaveRefresh = True
        ElseIf _isChecking Then
            Dim checkChan As Integer = IsOnChanCheck(checkBoxSize, e.Location)
            ' The toggle applies only when released on the same checkbox that was pressed.
            ' Clearing the last selected channel also clears the time span.
            If checkChan = _checkChan Then
                _channelSelected(_checkChan) = Not _channelSelected(_checkChan)
                Dim anySelected As Boolean = False
                For i As Integer = 0 To Part.Format.nChannels - 1
                    If _channelSelected(i) Then
                        anySelected = True
                        Exit For
                    End If
                Next
                If Not anySelected Then
                    UnSelectAll()
                End If
                RaiseEvent FinishedSelecting(anySelected, _selectedSamples.Start, _selectedSamples.Length, _channelSelected)
            End If
        End If

        _isMoving = False
        _isSelecting = False
        _isAmplifying = False
        _isDraggingSpectrumBar = False
        _isChecking = False
        Refresh()
    End Sub


    ''' <summary>
    ''' Over the spectrum with no modifier keys, the wheel changes the log zoom by one step within
    ''' 1..MaxLogZoom, raises WaveformSpectrumRatioChanged and does not scroll; at a limit it does
    ''' nothing. Elsewhere the base class handles the wheel.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim specerEventArgs As New MouseEventArgs(e.Button, e.Clicks, e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y, e.Delta)
        If Control.ModifierKeys = Keys.None AndAlso EnableSpectrum Then
            If New Rectangle(0, EditorHeight - SpectrumHeight, Math.Max(Width, AutoScrollMinSize.Width), SpectrumHeight).Contains(specerEventArgs.Location) Then
                Dim z As Double = _currentLog + If(e.Delta > 0, 1, -1)
                z = Math.Min(MaxLogZoom, Math.Max(1, z))
                If z = _currentLog Then Exit Sub
                _currentLog = z
                RefreshZoom()
                Refresh()
                RaiseEvent WaveformSpectrumRatioChanged(Me, New System.EventArgs)
                Exit Sub
            End If
        End If

        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        MyBase.OnScroll(se)
        ' Scrolling shows other samples, and in the wide mode the cached wave bitmaps hold only
        ' the span that was visible when they were built.
        _needsWaveRefresh = True
    End Sub

    Protected Overrides Sub OnMove(ByVal e As System.EventArgs)
        MyBase.OnMove(e)
        _needsWaveRefresh = True
        Refresh()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Delete removes the time selection. Escape drops an amplify or move drag, so the coming
        ' mouse up applies nothing; the undo step saved at the press stays.
        If Not [ReadOnly] AndAlso e.KeyCode = Keys.Delete AndAlso ToolType = ToolTypeEnum.TimeSelect Then
            DeleteSelection()
        ElseIf e.KeyCode = Keys.Escape Then
            Me._isAmplifying = False
            Me._isMoving = False
            Me.Refresh()
        End If
    End Sub



    ''' <summary>
    ''' Saves at most one Edit Part undo step for each assigned part; the Part setter re-arms it.
    ''' </summary>
    Protected Sub SetUndoPoint()
        If Part IsNot Nothing AndAlso Not hasSavedUndo Then
            UndoRedo.SaveUndo(MainForm.Project, "Edit Part")
            hasSavedUndo = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Publishes which kind of editor has focus, taken from GetControlType so that subclasses can
    ''' report their own kind.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        UIEvents.FocusedControl = GetControlType()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.None
    End Sub

    ''' <summary>
    ''' Resizing changes both the scroll width and the lane heights, so the scroll range is
    ''' recomputed and the wave bitmaps are flagged before repainting.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        AutoResize()
        _needsWaveRefresh = True
        Refresh()
    End Sub

    Public Overridable Function GetControlType() As UIEvents.ControlFocusedEnum
        Return UIEvents.ControlFocusedEnum.AudioEditor
    End Function

    Public Event FinishedSelecting As FinishedSelectingEventHandler

    ''' <summary>
    ''' Maps a frequency to a y from the top of one spectrum lane. Its fraction of half the sample
    ''' rate goes through SmoothInterpolate with the zoom level and is then flipped, so high
    ''' frequencies sit near the top.
    ''' </summary>
    Private Function FrequencyToY(ByVal freq As Integer) As Integer
        Return CInt((1 - AudioVisualization.SmoothInterpolate(freq / (Part.Format.nSamplesPerSec \ 2), _currentLog)) * (SpectrumHeight \ Part.Format.nChannels))
    End Function

    ''' <summary>
    ''' Inverse of FrequencyToY for a y measured from a lane's top, clamped to 0..half the sample
    ''' rate.
    ''' </summary>
    Private Function YToFrequency(ByVal y As Integer) As Integer
        Return CInt(Math.Min(Part.Format.nSamplesPerSec \ 2, Math.Max(0, AudioVisualization.InverseSmoothInterpolate(1 - y / (SpectrumHeight \ Part.Format.nChannels), _currentLog) * (Part.Format.nSamplesPerSec \ 2))))
    End Function

    ''' <summary>
    ''' Hit box of the amplify handle, empty when there is nothing to amplify. For a time selection
    ''' it is the 20 by 20 box at (10, 40) from the selection's corner. For a band it is centred on
    ''' the band in the lane the drag started in; horizontally it sits at the middle of the sample
    ''' span for rectangles, or of the visible view for plain bands. For the lasso tool the function
    ''' ends without Return and yields an empty Rectangle.
    ''' </summary>
    Private Function GetAmplifyHandle() As Rectangle
        If Part Is Nothing Then Return Rectangle.Empty
        If _currentTool = ToolTypeEnum.TimeSelect Then
            If _selectedSamples.Length <= 0 Then Return Rectangle.Empty
            Dim selectedRect As Rectangle = GetSelectedRect(AudioEditorArea.Auto)
            Return New Rectangle(selectedRect.Location + New Size(10, 40), New Size(20, 20))
        ElseIf _currentTool = ToolTypeEnum.FrequencySelect OrElse _
            _currentTool = ToolTypeEnum.RectangleFrequencySelect Then
            If _selectedFreqs.Length <= 0 Then Return Rectangle.Empty
            Dim freqY1 As Integer = FrequencyToY(_selectedFreqs.Start)
            Dim freqY2 As Integer = FrequencyToY(_selectedFreqs.Start + _selectedFreqs.Length)
            Dim y As Integer = CInt((EditorHeight - SpectrumHeight) + (_selectStartChannel * SpectrumHeight) / Part.Format.nChannels)
            freqY1 += y
            freqY2 += y
            Dim selectedRect As New Rectangle(0, CInt(Math.Min(freqY1, freqY2) + (Math.Abs(freqY1 - freqY2) / 2) - 10), 20, 20)
            If _currentTool = ToolTypeEnum.FrequencySelect Then
                If GetWaveBitWidth() > Width Then
                    ' When the part is wider than the view, this is the middle of the visible
                    ' part; AutoScrollPosition.X is negative, so subtracting it adds the scroll
                    ' offset.
                    selectedRect.X = CInt(Width / 2 - 10 - AutoScrollPosition.X)
                Else
                    selectedRect.X = CInt(GetWaveBitWidth() / 2 - 10)
                End If
            Else
                selectedRect.X = CInt(SampleToPixel(CInt(_selectedSamples.Start + (_selectedSamples.Length / 2))) - 10)
            End If
            Return selectedRect
        End If
    End Function
    ''' <summary>
    ''' Returns the channel whose checkbox contains the point, or -1. Box c is box 0 moved down c
    ''' lane heights. The lane height is the waveform's for a time selection when the waveform is
    ''' taller, and the spectrum's otherwise, matching where GetChanCheck places the boxes.
    ''' </summary>
    Private Function IsOnChanCheck(ByVal size As Size, ByVal location As Point) As Integer
        If Part Is Nothing OrElse Part.Format.nChannels < 1 Then Return -1
        Dim r As Rectangle = GetChanCheck(size, 0)
        For c As Integer = 0 To Part.Format.nChannels - 1
            If r.Contains(location) Then Return c
            r.Offset(0, (If(ToolType = ToolTypeEnum.TimeSelect AndAlso WaveformHeight > SpectrumHeight, WaveformHeight, SpectrumHeight) \ Part.Format.nChannels))
        Next
        Return -1

    End Function
    ''' <summary>
    ''' Checkbox rectangle for one channel, or empty when the current tool has no selection. For a
    ''' time selection it is centred in that channel's lane of the taller area and on the
    ''' selection's middle sample. For a band it is centred on the band within that channel's
    ''' spectrum lane.
    ''' </summary>
    Private Function GetChanCheck(ByVal size As Size, ByVal chan As Integer) As Rectangle
        If Part Is Nothing Then Return Rectangle.Empty
        If ToolType <> ToolTypeEnum.TimeSelect AndAlso _selectedFreqs.Length <= 0 Then Return Rectangle.Empty
        If ToolType = ToolTypeEnum.TimeSelect AndAlso _selectedSamples.Length <= 0 Then Return Rectangle.Empty
        If ToolType = ToolTypeEnum.TimeSelect Then
            Dim selectedY As Integer = 0, selectedH As Integer = CInt((If(SpectrumHeight > WaveformHeight, SpectrumHeight, WaveformHeight)) / Part.Format.nChannels)
            Dim selectedGlob As Integer = CInt((If(WaveformHeight > SpectrumHeight, 0, EditorHeight - SpectrumHeight)) + (chan * selectedH))
            selectedY += selectedGlob
            selectedH += selectedGlob


            ' Example: a waveform 200 pixels tall and taller than the spectrum, 2 channels, a box
            ' 13 high. Channel 1's lane spans 100 to 200, so the box top is 100 + 50 - 6 = 144.
            Dim selectedRect As New Rectangle(0, CInt(Math.Min(selectedY, selectedH) + Math.Abs(selectedY - selectedH) / 2 - size.Height \ 2), size.Width, size.Height)

            If _currentTool = ToolTypeEnum.FrequencySelect Then
                If GetWaveBitWidth() > Width Then
                    selectedRect.X = CInt(Width \ 2 - size.Width \ 2 - AutoScrollPosition.X)
                Else
                    selectedRect.X = CInt(GetWaveBitWidth() \ 2 - size.Width \ 2)
                End If
            Else
                selectedRect.X = SampleToPixel(CInt(_selectedSamples.Start + (_selectedSamples.Length \ 2))) - size.Width \ 2
            End If

            Return selectedRect

        Else


            Dim freqY1 As Integer = FrequencyToY(_selectedFreqs.Start)
            Dim freqY2 As Integer = FrequencyToY(_selectedFreqs.Start + _selectedFreqs.Length)
            Dim y As Integer = CInt((EditorHeight - SpectrumHeight) + ((chan * SpectrumHeight) / Part.Format.nChannels))
            freqY1 += y
            freqY2 += y
            Dim selectedRect As New Rectangle(0, CInt(Math.Min(freqY1, freqY2) + (Math.Abs(freqY1 - freqY2) / 2) - size.Height \ 2), size.Width, size.Height)
            If _currentTool = ToolTypeEnum.FrequencySelect Then
                If GetWaveBitWidth() > Width Then
                    selectedRect.X = CInt(Width \ 2 - size.Width \ 2 - AutoScrollPosition.X)
                Else
                    selectedRect.X = CInt(GetWaveBitWidth() \ 2 - size.Width \ 2)
                End If
            Else
                selectedRect.X = SampleToPixel(_selectedSamples.Start + (_selectedSamples.Length \ 2)) - size.Width \ 2
            End If

            Return selectedRect

        End If

    End Function

    ''' <summary>
    ''' One flag per channel of the part; selections and edits act only on flagged channels. The
    ''' array is re-created on every Part assignment.
    ''' </summary>
    Private _channelSelected As Boolean()
    ''' <summary>
    ''' Spectrum lane a band selection started in; the band's y and the amplify handle are measured
    ''' in this lane.
    ''' </summary>
    Private _selectStartChannel As Integer
    ''' <summary>
    ''' _selectedSamples is the time span in samples and also the caret for Paste; _selectedFreqs is
    ''' the band in hertz.
    ''' </summary>
    Private _selectedSamples, _selectedFreqs As Range
    Private _selectedSpectrum As Boolean
    ''' <summary>
    ''' Frequency at the press of a band selection, which stays the fixed end of the band while
    ''' dragging.
    ''' </summary>
    Private _startFreq As Integer

    ''' <summary>
    ''' Glyph size measured during painting and reused by the mouse handlers' hit tests; it is empty
    ''' until the first paint with a selection.
    ''' </summary>
    Private checkBoxSize As Size

    ''' <summary>
    ''' Read-only views of the selected channels, in channel order. With no part it returns one
    ''' empty channel; with no channel selected, an empty array.
    ''' </summary>
    Public Function GetReadonlySelectedChannels() As ReadOnlyArray(Of ReadOnlyArray(Of Short))
        If Part Is Nothing Then Return (New Short() {}).ToReadOnly().ToSingleArray().ToReadOnly()
        Dim c As Integer, selChannels As Integer = 0
        For c = 0 To Part.Format.nChannels - 1
            If _channelSelected(c) Then selChannels += 1
        Next
        c = 0
        Dim channels As ReadOnlyArray(Of Short)() = New ReadOnlyArray(Of Short)(selChannels - 1) {}
        For cC As Integer = 0 To Part.Format.nChannels - 1
            If _channelSelected(cC) Then
                channels(c) = Part.ReadOnlyChannel(cC)
                c += 1
            End If
        Next
        Return channels.ToReadOnly()
    End Function

    ''' <summary>
    ''' Editable arrays of the selected channels, in channel order; writing to them changes the
    ''' part. Empty with no part or no selected channel.
    ''' </summary>
    Public Function GetEditableSelectedChannels() As Short()()
        If Part Is Nothing Then Return New Short()() {}
        Dim c As Integer, selChannels As Integer = 0
        For c = 0 To Part.Format.nChannels - 1
            If _channelSelected(c) Then selChannels += 1
        Next
        c = 0
        Dim channels As Short()() = New Short(selChannels - 1)() {}
        For cC As Integer = 0 To Part.Format.nChannels - 1
            If _channelSelected(cC) Then
                channels(c) = Part.EditableChannel(cC)
                c += 1
            End If
        Next
        Return channels
    End Function

    ''' <summary>
    ''' Selection rectangle in content coordinates. x and width come from the time span at
    ''' MeasureSize pixels per second. The height covers every lane from the first to the last
    ''' selected channel, including unselected lanes between: with 4 channels and 1 and 3 selected,
    ''' it starts one lane down and is three lanes tall. With none selected it is the first lane. A
    ''' zero sample rate counts as 1.
    ''' </summary>
    Private Function GetSelectedRect(ByVal type As AudioEditorArea) As Rectangle
        If Part Is Nothing Then Return Nothing
        Dim selectedRect As New Rectangle()
        selectedRect.X = CInt(MeasureSize * (_selectedSamples.Start / If(Part.Format.nSamplesPerSec = 0, 1, Part.Format.nSamplesPerSec)))
        selectedRect.Width = CInt(MeasureSize * (_selectedSamples.Length / If(Part.Format.nSamplesPerSec = 0, 1, Part.Format.nSamplesPerSec)))

        If type = AudioEditorArea.Auto Then
            If WaveformHeight > SpectrumHeight Then
                type = AudioEditorArea.Waveform
            Else
                type = AudioEditorArea.Spectrum
            End If
        End If

        Dim selStart As Integer?, selEnd As Integer
        For y = 0 To Part.Format.nChannels - 1
            If _channelSelected(y) Then
                If selStart Is Nothing Then selStart = y
                selEnd = y
            End If
        Next
        If selStart Is Nothing Then selStart = 0
        If type = AudioEditorArea.Spectrum Then
            Dim selY As Integer = EditorHeight - SpectrumHeight, chanheight As Integer = SpectrumHeight \ Part.Format.nChannels
            selectedRect.Y = CInt(selY + selStart * chanheight)
            selY = 1
            chanheight = SpectrumHeight \ Part.Format.nChannels
            selectedRect.Height = CInt((selEnd - selStart + selY) * (SpectrumHeight \ Part.Format.nChannels))

        ElseIf type = AudioEditorArea.Waveform Then
            Dim chanheight As Integer = WaveformHeight \ Part.Format.nChannels
            selectedRect.Y = CInt(selStart * chanheight)
            Dim selY As Integer = 1
            chanheight = WaveformHeight \ Part.Format.nChannels
            selectedRect.Height = CInt((selEnd - selStart + selY) * chanheight)

        End If
        Return selectedRect
    End Function

#Region " Get Bitmaps "
    ''' <summary>
    ''' Cached wave bitmaps for each channel and their recoloured selected copies, rebuilt by
    ''' OnFullPaint.
    ''' </summary>
    Private _currentWaveBitmap As Bitmap() = {}, _currentWaveSelBitmap As Bitmap() = {}
    Private _needsWaveRefresh As Boolean

    ''' <summary>
    ''' Raw spectrum bitmaps from spectrumWorker; _currentSpectPosition and _currentSpectSamples
    ''' record the sample span they were rendered from.
    ''' </summary>
    Private _currentSpectBitmap As Bitmap() = {}
    Private _currentSpectPosition, _currentSpectSamples As Integer
    ''' <summary>
    ''' Set when RefreshSpectrums could not start a render; the next spectrum completion retries.
    ''' </summary>
    Private _needsSpectRefresh As Boolean
    ''' <summary>
    ''' Zoomed spectrum bitmaps, one per lane; these are the ones painted.
    ''' </summary>
    Private _stretchedSpectBitmap As Bitmap() = {}
    Private _wasSpectrumError As Boolean
    ''' <summary>
    ''' Recomputes the scroll width, starts a new spectrum render, and flags the wave bitmaps for
    ''' rebuilding on the next paint.
    ''' </summary>
    Public Sub RefreshBitmaps()
        AutoResize()
        RefreshSpectrums()
        _needsWaveRefresh = True
        Refresh()
    End Sub

    ''' <summary>
    ''' Selection rectangle shifted by the drag distance and kept inside the part: never left of 0,
    ''' and with its right edge at least one pixel before the part's end.
    ''' </summary>
    Private Function GetMoveRect() As Rectangle
        Dim r As Rectangle = GetSelectedRect(AudioEditorArea.Auto)
        r.X += _currentPoint.X - _startPoint.X
        If r.X < 0 Then r.X = 0
        If r.X + r.Width > GetWaveBitWidth() Then
            r.X = GetWaveBitWidth() - r.Width - 1
        End If
        Return r
    End Function

    ''' <summary>
    ''' Pixel width of a sample count at MeasureSize pixels per second: 88200 samples at 44100 Hz
    ''' with MeasureSize 100 is 200 pixels. A sample rate of 0 or less counts as 1.
    ''' </summary>
    Private Function GetWaveBitWidth(ByVal samples As Integer) As Integer
        If Not Part Is Nothing Then
            Return CInt(MeasureSize * (samples / If(Part.Format.nSamplesPerSec <= 0, 1, Part.Format.nSamplesPerSec)))
        Else
            Return 0
        End If
    End Function

    Private Function GetWaveBitWidth() As Integer
        If Not Part Is Nothing Then
            Return GetWaveBitWidth(Part.ReadOnlyChannel(0).Count)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Converts a pixel x to a sample index by proportion, clamped to 0..Count - 1: with 441 pixels
    ''' for 44100 samples, x 100 is sample 10000 and x 500 is 44099.
    ''' </summary>
    Private Function PixelToSample(ByVal x As Integer) As Integer
        If GetWaveBitWidth() = 0 Then Return 0

        Dim sample As Integer = CInt((CDbl(x) / GetWaveBitWidth()) * Part.ReadOnlyChannel(0).Count)
        If sample > Part.ReadOnlyChannel(0).Count - 1 Then
            Return Part.ReadOnlyChannel(0).Count - 1
        ElseIf sample < 0 Then
            Return 0
        Else
            Return sample
        End If
    End Function

    ''' <summary>
    ''' Converts a sample index or count to pixels by proportion, without clamping, so it also turns
    ''' lengths into widths; an empty part gives 0. It reads Part without a null check, so callers
    ''' need a part.
    ''' </summary>
    Private Function SampleToPixel(ByVal x As Integer) As Integer
        If Part.ReadOnlyChannel(0).Count > 0 Then
            Return CInt(CDbl(x / Part.ReadOnlyChannel(0).Count) * GetWaveBitWidth)
        Else
            Return 0
        End If
    End Function


    Private Function PointMax(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        Return New Point(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y))
    End Function

    Private Function PointMin(ByVal pt1 As Point, ByVal pt2 As Point) As Point
        Return New Point(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y))
    End Function

    ''' <summary>
    ''' Normalised rectangle spanning two points given in any order; either size may be 0.
    ''' </summary>
    Private Function PointRect(ByVal pt1 As Point, ByVal pt2 As Point) As Rectangle
        Return New Rectangle(PointMin(pt1, pt2), CType(PointMax(pt1, pt2) - CType(PointMin(pt1, pt2), Size), Size))
    End Function

    ''' <summary>
    ''' The scroll width is the part's pixel width but at least Width - 1; a height of 0 asks for no
    ''' vertical scroll range.
    ''' </summary>
    Protected Overrides Sub AutoResize()
        If Part IsNot Nothing Then
            AutoScrollMinSize = New Size(Math.Max(SampleToPixel(Part.ReadOnlyChannel(0).Count), Width - 1), 0)
        Else
            AutoScrollMinSize = Size.Empty
        End If
    End Sub

#End Region

    Protected ReadOnly Property EditorHeight() As Integer
        Get
            Return Height
        End Get
    End Property
    ''' <summary>
    ''' Selects every sample of every channel with the time tool, and needs a part. Setting ToolType
    ''' first clears the old selection and raises its own empty FinishedSelecting.
    ''' </summary>
    Public Sub SelectAll()
        ToolType = ToolTypeEnum.TimeSelect
        AllChannelsSelected = True
        _selectedSamples.Start = 0
        _selectedSamples.Length = Part.ReadOnlyChannel(0).Count
        Refresh()
        RaiseEvent FinishedSelecting(True, 0, _selectedSamples.Length, _channelSelected)
    End Sub
    ''' <summary>
    ''' Clears only the time span; channel flags stay and no event is raised.
    ''' </summary>
    Public Sub UnSelectAll()
        _selectedSamples.Length = 0
        Refresh()
    End Sub

    Public Function GetSelectedChannelCount() As Integer
        Dim selectedChannels As Integer = 0
        For i = 0 To Part.Format.nChannels - 1
            If _channelSelected(i) Then selectedChannels += 1
        Next
        Return selectedChannels
    End Function

    ''' <summary>
    ''' Cut needs every channel selected because it deletes, and DeleteSelection removes samples
    ''' only from all channels at once.
    ''' </summary>
    Public Function CanCut() As Boolean
        If Part Is Nothing Then Return False
        If GetSelectedChannelCount() <> Part.Format.nChannels OrElse Not CanCopy() OrElse [ReadOnly] Then Return False
        Return True
    End Function
    Public Function CanCopy() As Boolean
        If _selectedSamples.Length <= 0 OrElse ToolType <> ToolTypeEnum.TimeSelect Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Puts the selected span of the selected channels on the clipboard as 16-bit WAV bytes.
    ''' WaveWriter is given the format and a data size of frames times nBlockAlign, and the samples
    ''' are then written interleaved, frame by frame, in channel order. With standard 16-bit
    ''' alignment, two channels and 1000 frames declare 4000 bytes.
    ''' </summary>
    Public Sub Copy()
        If CanCopy() Then
            Dim f As New WaveFormat(Part.Format.nSamplesPerSec, 16, GetSelectedChannelCount)
            Dim m As New IO.MemoryStream

            Dim w As New Codecs.WAV.WaveWriter(m, f, CUInt(_selectedSamples.Length * f.nBlockAlign))

            Dim writer As New BinaryWriter(m)
            For i = _selectedSamples.Start To _selectedSamples.Start + _selectedSamples.Length - 1
                For y = 0 To Part.Format.nChannels - 1
                    If _channelSelected(y) Then
                        writer.Write(Part.ReadOnlyChannel(y)(i))
                    End If
                Next
            Next
            writer.Flush()
            ' The stream is rewound and read whole, so whatever the writer put before the samples
            ' is included.
            m.Position = 0
            Dim bytes As Byte() = New BinaryReader(m).ReadBytes(CInt(m.Length))
            Clipboard.SetAudio(bytes)
            w.Close()
        End If
    End Sub
    ''' <summary>
    ''' Cut copies first, so the clipboard holds the audio even if the delete is then refused.
    ''' </summary>
    Public Sub Cut()
        If CanCut() Then
            Copy()
            DeleteSelection()
        End If

    End Sub
    Public Function CanPaste() As Boolean
        Return Clipboard.ContainsAudio()
    End Function
    ''' <summary>
    ''' Removes the time span from every channel. It refuses, with a message and no undo step, when
    ''' not all channels are selected or when nothing would remain. Otherwise it saves an undo step,
    ''' builds each shorter channel from the samples before and after the span, and swaps them in:
    ''' 10 samples, start 2 and length 3 give s0 s1 s5 s6 s7 s8 s9.
    ''' </summary>
    Public Sub DeleteSelection()
        If GetSelectedChannelCount() = Part.Format.nChannels Then

            Dim toCut(Part.Format.nChannels - 1)() As Short
            Dim abortCut As Boolean = False
            For cC As Integer = 0 To toCut.Length - 1
                toCut(cC) = New Short(Part.EditableChannel(cC).Length - _selectedSamples.Length - 1) {}
                ' Any channel that would end up empty blocks the whole delete.
                If toCut(cC).Length = 0 Then abortCut = True
            Next
            If abortCut Then
                MessageBox.Show("You can't delete all of the audio in the part. However, you can delete the part from the timeline.", "Can't Delete All")
                Exit Sub
            End If

            UndoRedo.SaveUndo(MainForm.Project, "Delete/Cut Audio")
            ' The head copy is skipped when the span starts at 0, and the tail copy when the span
            ' reaches the end.
            If _selectedSamples.Start <> 0 Then
                For cC As Integer = 0 To toCut.Length - 1
                    Array.Copy(Part.EditableChannel(cC), toCut(cC), _selectedSamples.Start)
                Next
            End If
            If _selectedSamples.Start + _selectedSamples.Length < Part.EditableChannel(0).Length Then
                For cC As Integer = 0 To toCut.Length - 1
                    Array.Copy(Part.EditableChannel(cC), _selectedSamples.Start + _selectedSamples.Length, toCut(cC), _selectedSamples.Start, Part.EditableChannel(cC).Length - (_selectedSamples.Start + _selectedSamples.Length))
                Next
            End If

            For cC As Integer = 0 To toCut.Length - 1
                Part.EditableChannel(cC) = toCut(cC)
            Next

            _selectedSamples.Length = 0
            AllChannelsSelected = False
            RaiseEvent FinishedSelecting(False, 0, 0, _channelSelected)
            RefreshBitmaps()
            Part.Selection.NeedsRefresh = True
            If Not Part.OneShot Then Part.ReRenderAudio()
        Else
            MessageBox.Show("You must select both the left and right audio channels in order to delete the selection.", "Can't Delete", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteSelection()
    End Sub
    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click, SelectAllToolStripMenuItem1.Click
        SelectAll()
    End Sub

    ''' <summary>
    ''' Saves an undo step, then keeps only the selected channels, each cut down to the time span,
    ''' packed into channel slots from 0 upward in their order. With 3 channels and channels 0 and 2
    ''' selected, channel 2's slice becomes channel 1 and the part has 2 channels.
    ''' </summary>
    Private Sub TrimToSelectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrimToSelectionToolStripMenuItem.Click
        If GetSelectedChannelCount() > 0 Then
            UndoRedo.SaveUndo(MainForm.Project, "Trim Audio to Selection")
            Dim curSel As Integer = 0
            Dim nChans As Integer = _channelSelected.Aggregate(0, Function(currVal As Integer, newVal As Boolean) If(newVal, currVal + 1, currVal))
            curSel = 0
            For cC As Integer = 0 To Part.Format.nChannels - 1
                If _channelSelected(cC) Then
                    Dim tmp(_selectedSamples.Length - 1) As Short
                    Array.Copy(Part.EditableChannel(cC), _selectedSamples.Start, tmp, 0, _selectedSamples.Length)
                    ' curSel never passes cC, so a slot is written only after its own channel has
                    ' been read.
                    Part.EditableChannel(curSel) = tmp
                    curSel += 1
                End If
            Next
            ' The channel count is reduced after the copy loop, which runs over the channels as
            ' they were.
            Part.Format.nChannels = CShort(nChans)
            Part.UpdateToFormat()

            AllChannelsSelected = False

            Part.Selection.NeedsRefresh = True
            ' Reassigning the same part through Nothing re-runs the setter, which disposes the
            ' bitmaps and re-sizes the per-channel arrays to the new channel count.
            Dim pt As AudioPart = Part
            Part = Nothing
            Part = pt

            _selectedSamples.Length = 0
            RaiseEvent FinishedSelecting(False, 0, 0, _channelSelected)
            RefreshBitmaps()
            Part.Selection.NeedsRefresh = True
            If Not Part.OneShot Then Part.ReRenderAudio()
        Else
            MessageBox.Show("You must select at least one channel to trim the audio part.", "Can't Trim", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Cut()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Copy()
    End Sub

    ''' <summary>
    ''' Inserts the clipboard audio at the selection start in every channel, resampled to the part's
    ''' rate, then selects the pasted span on all channels. Samples from the start onward move right
    ''' by the clip's length; a selected span is kept, not replaced. Any failure is shown in a
    ''' message box.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        If CanPaste() Then
            UndoRedo.SaveUndo(MainForm.Project, "Paste Audio")

            Dim s As AudioPart
            Dim c As Integer

            Try
                s = AudioPart.FromAudioFile(New ZMaestro.Codecs.WAV.WaveStream(Clipboard.GetAudioStream))
                If s.Format.nSamplesPerSec <> Part.Format.nSamplesPerSec Then s.Resample(Part.Format.nSamplesPerSec)
                For c = 0 To Part.Format.nChannels - 1
                    Dim t As Short()
                    ' A clip with fewer channels (one channel copied) repeats its last channel.
                    Dim sc As Integer = Math.Min(c, s.Format.nChannels - 1)
                    ' Each channel grows by the clip's length: a 10-sample channel with the caret
                    ' at 4 and a 3-sample clip becomes p0 to p3, then the clip, then p4 to p9.
                    ReDim t(Part.EditableChannel(c).Length + s.EditableChannel(sc).Length - 1)
                    If _selectedSamples.Start <> 0 Then
                        Array.Copy(Part.EditableChannel(c), t, _selectedSamples.Start)
                    End If
                    If _selectedSamples.Start < Part.EditableChannel(c).Length Then
                        Array.Copy(Part.EditableChannel(c), _selectedSamples.Start, t, _selectedSamples.Start + s.EditableChannel(sc).Length, Part.EditableChannel(c).Length - _selectedSamples.Start)
                    End If
                    Array.Copy(s.EditableChannel(sc), 0, t, _selectedSamples.Start, s.EditableChannel(sc).Length)
                    Part.EditableChannel(c) = t
                Next
                ' The selection length comes from the clip's first channel.
                _selectedSamples.Length = s.EditableChannel(0).Length
                AllChannelsSelected = True
                RaiseEvent FinishedSelecting(True, _selectedSamples.Start, _selectedSamples.Length, _channelSelected)
                RefreshBitmaps()
                Part.Selection.NeedsRefresh = True
                If Not Part.OneShot Then Part.ReRenderAudio()
            Catch ex As Exception
                MessageBox.Show("Error pasting audio. " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Silencing is amplifying by 0, for a time span or a band alike.
    ''' </summary>
    Private Sub SilenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SilenceToolStripMenuItem.Click
        UndoRedo.SaveUndo(MainForm.Project, "Silence Selection")
        AmplifySelection(0)
    End Sub

    Private Sub RefreshSpectrumToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshSpectrumToolStripMenuItem.Click
        RefreshSpectrums()
        Refresh()
    End Sub

    ''' <summary>
    ''' Starts rendering spectra for the visible samples. If the worker is busy, or there is no
    ''' part, no spectrum, or no more than two samples, it flags a rerun and cancels any running
    ''' render instead; the completion handler then starts the rerun. Any running zoom is cancelled,
    ''' since its source bitmaps are about to change.
    ''' </summary>
    Public Sub RefreshSpectrums()
        If Not spectrumWorker.IsBusy AndAlso Part IsNot Nothing AndAlso EnableSpectrum AndAlso Part.ReadOnlyChannel(0).Count > 2 Then
            Dim start As Integer = PixelToSample(Math.Abs(AutoScrollPosition.X))
            ' Visible span: from the sample at the scroll offset to the sample at the view's right
            ' edge, capped at the part's end.
            Dim length As Integer = Math.Min(Part.ReadOnlyChannel(0).Count, PixelToSample(Width + Math.Abs(AutoScrollPosition.X))) - start
            If length < 0 Then Exit Sub
            Dim args As New SpectrumWorkerArgs
            ' The rendered height is at least 256 pixels whatever the lane height; the zoom later
            ' scales it to the lane.
            args.Height = Math.Max(256, SpectrumHeight)
            args.Width = Width
            args.SamplePosition = start
            ReDim args.Samples(Part.Format.nChannels - 1)
            ' Samples are copied into the arguments, so the worker reads only these arrays, never
            ' the part.
            For c As Integer = 0 To args.Samples.Length - 1
                ReDim args.Samples(c)(length - 1)
                Part.CopyChannelToArray(c, start, args.Samples(c), 0, length)
            Next
            _needsSpectRefresh = False
            spectrumWorker.WorkerSupportsCancellation = True
            spectrumWorker.RunWorkerAsync(args)
        Else
            _needsSpectRefresh = True
            spectrumWorker.CancelAsync()
        End If
        If logZoomWorker.IsBusy Then logZoomWorker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Renders one spectrum bitmap per channel. On cancellation it returns without a result, which
    ''' the completion handler ignores.
    ''' </summary>
    Private Sub spectrumWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles spectrumWorker.DoWork
        ' A pooled thread keeps the name a run before gave it, and a name can be set only once.
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "Z-Maestro Spectrum Generator"
        Dim args As SpectrumWorkerArgs = CType(e.Argument, SpectrumWorkerArgs)
        Dim workRes As New SpectrumWorkerResult
        workRes.SampleStart = args.SamplePosition
        workRes.SampleWidth = args.Samples(0).Length
        ReDim workRes.Bitmap(args.Samples.GetUpperBound(0))

        For c As Integer = 0 To args.Samples.Length - 1
            workRes.Bitmap(c) = AudioVisualization.GetSpectrum(args.Samples(c), 0, args.Samples(c).Length, args.Width, args.Height, SpectrumPalettes.SpectrumPalettes(My.Settings.DefaultSpectrumPalette).ToColorBlend(), AudioVisualization.SpectrumType.Magnitude, CType(sender, System.ComponentModel.BackgroundWorker))
            If spectrumWorker.CancellationPending Then Exit Sub

        Next
        e.Result = workRes
    End Sub

    Private Sub spectrumWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles spectrumWorker.RunWorkerCompleted
        ' A result is used only when its channel count matches the current part, so a render for a
        ' previous part is dropped. A used result clears the error state, records its sample span
        ' and starts the zoom. A pending request then starts a new render.
        If e IsNot Nothing AndAlso e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            Dim res As SpectrumWorkerResult = CType(e.Result, SpectrumWorkerResult)

            If res.Bitmap.Length = _currentSpectBitmap.Length Then
                _wasSpectrumError = False
                For i = 0 To res.Bitmap.Length - 1
                    _currentSpectBitmap(i) = res.Bitmap(i)
                Next
                _currentSpectPosition = res.SampleStart
                _currentSpectSamples = res.SampleWidth

                RefreshZoom()
                Refresh()
            End If
        ElseIf e.Error IsNot Nothing Then
            _wasSpectrumError = True
            Refresh()
        End If
        If _needsSpectRefresh Then
            RefreshSpectrums()
        End If
    End Sub

#Region " Waveform "

    ''' <summary>
    ''' Starts log-zooming the raw spectra to the lane size, but only once every channel has a raw
    ''' bitmap. Otherwise, or while a zoom runs, it flags a rerun and cancels any running zoom; a
    ''' later zoom or spectrum completion retries. Without a part it does nothing.
    ''' </summary>
    Public Sub RefreshZoom()
        If Part IsNot Nothing Then

            Dim bitmapNull As Boolean = False
            For c As Integer = 0 To Part.Format.nChannels - 1
                If _currentSpectBitmap(c) Is Nothing Then
                    bitmapNull = True
                    Exit For
                End If
            Next
            If Not logZoomWorker.IsBusy AndAlso Part IsNot Nothing AndAlso EnableSpectrum AndAlso Part.ReadOnlyChannel(0).Count > 2 AndAlso Not bitmapNull Then
                Dim args As New ZoomWorkerArgs
                args.Log = _currentLog
                ReDim args.Channels(Part.Format.nChannels - 1)
                For c As Integer = 0 To args.Channels.Length - 1
                    args.Channels(c) = _currentSpectBitmap(c)
                Next
                ' The lane height is at least 1 pixel, so a collapsed spectrum still gives a valid
                ' bitmap size.
                args.Height = Math.Max(1, SpectrumHeight \ _currentSpectBitmap.Length)
                args.Width = Width
                _needsZoomRefresh = False
                logZoomWorker.WorkerSupportsCancellation = True
                logZoomWorker.RunWorkerAsync(args)
            Else
                _needsZoomRefresh = True
                logZoomWorker.CancelAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zooms each raw bitmap and scales it to the view width and lane height. A channel whose zoom
    ''' returns Nothing is left empty, and a cancellation ends the work without a result.
    ''' </summary>
    Private Sub logZoomWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles logZoomWorker.DoWork
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "Z-Maestro Spectrum Zooming"
        Dim args As ZoomWorkerArgs = CType(e.Argument, ZoomWorkerArgs)
        Dim newChans As Bitmap() = New Bitmap(args.Channels.Length - 1) {}

        For i = 0 To newChans.Length - 1
            Dim b As Bitmap, tmp As Bitmap = AudioVisualization.LogarithmicImageRoll(args.Channels(i), args.Log, args.Height, CType(sender, System.ComponentModel.BackgroundWorker))
            If tmp IsNot Nothing Then
                b = GraphicsUtils.Scale(tmp, args.Width, args.Height)
                newChans(i) = b
            End If
            If logZoomWorker.CancellationPending Then Exit Sub
        Next
        e.Result = newChans
    End Sub
    ''' <summary>
    ''' Swaps in the new stretched bitmaps, disposing the old ones, only when the channel count
    ''' still matches the part.
    ''' </summary>
    Private Sub logZoomWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles logZoomWorker.RunWorkerCompleted
        If e IsNot Nothing AndAlso e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            Dim newChans As Bitmap() = CType(e.Result, Bitmap())

            If newChans.Length = _stretchedSpectBitmap.Length Then
                For i = 0 To _stretchedSpectBitmap.Length - 1
                    If _stretchedSpectBitmap(i) IsNot Nothing Then _stretchedSpectBitmap(i).Dispose()
                    _stretchedSpectBitmap(i) = newChans(i)
                Next
                Refresh()
            End If
        Else
            ' A cancelled zoom repaints too, so its "Zooming..." note does not stay.
            Refresh()
        End If
        If _needsZoomRefresh Then
            RefreshZoom()
        End If
    End Sub

    Private _needsZoomRefresh As Boolean

    ''' <summary>
    ''' Converts a song position in measures to an x within this part, or -1 outside the part's
    ''' span. Positions wrap every Part.Length measures. Measures become seconds at tempo / 60 / 4
    ''' measures per second, then pixels at MeasureSize per second: tempo 120, part start 4, length
    ''' 2 and position 5.5 give 1.5 / 0.5 = 3 seconds, or 300 pixels with MeasureSize 100. One-shot
    ''' parts use the project tempo, others the part's recorded tempo.
    ''' </summary>
    Public Overrides Function TransformCursor(ByVal measures As Double) As Integer
        If Not Part Is Nothing AndAlso measures >= Part.Start AndAlso measures <= Part.Start + Part.Length + Part.Repeats Then
            Dim tempo As Double = If(Part.OneShot, MainForm.Project.Tempo, Part.RecordedTempo)
            Return CInt(((measures - Part.Start) Mod Part.Length) / (tempo / 60 / 4) * MeasureSize)
        Else
            Return -1
        End If
    End Function

#End Region
End Class
