' Draws a transport strip with the project tempo, a time readout in measures or seconds, two level
' meters and a global volume slider. UpdateBackground renders the static parts into a cached
' bitmap. FastPaint copies that bitmap and draws the live parts over it, storing tmpRect, timRect
' and VolumeSlider, which OnMouseDown hit-tests. Volume is shared with VolumeManager: changes made
' here carry a fixed Guid so their echo is ignored, and changes from elsewhere arrive through
' UpdateGlobalVolume. Tempo edits come from numTempo, which saves an undo entry first, or from the
' TempoForm popup.
Imports System.Drawing.Drawing2D
Imports GalneRia.GraphiteStyle.GraphiteStyle
Imports ZMaestro.DOM
Imports ZMaestro.Playback

Public Class TempoControl
    Inherits FastDrawControl

    Dim _proj As Project
    Dim VolumeSlider As Rectangle
    Private _volume As Single
    Dim _bpm As Bitmap = My.Resources.BPM
    Dim _amplify As Bitmap = My.Resources.Amplify
    ''' <summary>
    ''' Current levels for channels 0 and 1, drawn by the two meters.
    ''' </summary>
    Private _level() As Double = {0, 0}
    Private _visLevel As Double
    Dim dragVol As Boolean
    Public Event GlobalVolumeChanged(ByVal sender As Object, ByVal volume As Byte)
    Private WithEvents tltTips As System.Windows.Forms.ToolTip

    Private _val As Double

    Protected Overrides Sub OnBackColorChanged(ByVal e As System.EventArgs)
        UpdateBackground()
        MyBase.OnBackColorChanged(e)
    End Sub

    Public Enum TimeDisplayMode
        Measures
        Seconds
    End Enum

    ''' <summary>
    ''' Values above 1 become 1; other values are kept as given. Each set announces the volume to
    ''' VolumeManager under this control's Guid and saves it to settings. It does not redraw, so
    ''' callers refresh.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public Property GlobalVolume() As Single
        Get
            Return _volume
        End Get
        Set(ByVal value As Single)
            If value > 1 Then
                _volume = 1
            Else
                _volume = value
            End If

            VolumeManager.SetUIVolume(_volume, New Guid("C045AA4B-1129-4046-979B-04FE09190ED0"))
            My.Settings.GlobalVolume = _volume
        End Set
    End Property

    ''' <summary>
    ''' Takes a volume changed elsewhere without announcing it again, so the change does not loop
    ''' back through VolumeManager.
    ''' </summary>
    Public Sub UpdateGlobalVolume(ByVal newVolume As Single)
        If newVolume > 1 Then
            _volume = 1
        Else
            _volume = newVolume
        End If
        UpdateBackground()
        My.Settings.GlobalVolume = _volume
    End Sub
    Public Sub New()
        InitializeComponent()
        ' The slider starts at the stored volume and follows volume changes made elsewhere.
        _volume = My.Settings.GlobalVolume
        AddHandler VolumeManager.UIVolumeChanged, AddressOf VolumeManager_UIVolumeChanged
    End Sub

    Private Sub VolumeManager_UIVolumeChanged(ByVal sender As Object, ByVal e As VolumeChangedEventArgs)

        If e.EventContext <> New Guid("C045AA4B-1129-4046-979B-04FE09190ED0") Then 'Ignore our own event
            ' BeginInvoke queues the update on the control's UI thread, whatever thread raised the
            ' event.
            BeginInvoke(New Action(Of Single)(AddressOf UpdateGlobalVolume), e.NewVolume)
        End If
    End Sub

    Default Public Property Level(ByVal chan As Integer) As Double
        Get
            Return _level(chan)
        End Get
        Set(ByVal value As Double)
            ' Meters rise at once, fall by at most 0.1 per set, and are capped at 1. With 0.8
            ' stored, setting 0.2 stores max(0.2, 0.7) = 0.7.
            _level(chan) = Math.Max(Math.Min(1, value), _level(chan) - 0.1)
        End Set
    End Property

    Public Property Project() As Project
        Get
            Return _proj
        End Get
        Set(ByVal value As Project)
            UpdateBackground()
            ' The project is assigned after numTempo.Value, so that showing its tempo is no edit
            ' for the ValueChanged handler: it saves no undo entry.
            _proj = Nothing

            ' NumericUpDown rejects values outside Minimum..Maximum, so a tempo below 50 or above
            ' 300 is not copied.
            If Not value Is Nothing AndAlso (value.Tempo >= numTempo.Minimum) AndAlso value.Tempo <= numTempo.Maximum Then
                numTempo.Value = value.Tempo
            End If
            _proj = value

        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso VolumeSlider.Contains(e.Location) Then
            ' Volume is the fraction of the slider's width. With the slider at x 230 and 90 wide,
            ' a click at x 275 gives 45 / 90 = 0.5. The drag then continues in OnMouseMove.
            GlobalVolume = (CDbl(e.Location.X - VolumeSlider.X)) / VolumeSlider.Width
            dragVol = True
        ElseIf Not MainForm.ReadOnly AndAlso tmpRect.Contains(e.Location) Then
            ' The popup's bottom-left corner is placed at the tempo area's right edge, with the
            ' bottoms aligned.
            TempoForm.Location = PointToScreen(New Point(tmpRect.Right, tmpRect.Bottom - TempoForm.Height))
            TempoForm.Tempo = Project.Tempo
            AddHandler TempoForm.TempoChanged, AddressOf TempoFormTempoChanged

            TempoForm.Show()

            TempoForm.TrackBar1.Focus()
            ' Capturing the mouse on the popup's track bar lets the same press go on dragging it.
            TempoForm.TrackBar1.Capture = True
        ElseIf timRect.Contains(e.Location) Then
            If Mode = TimeDisplayMode.Measures Then
                Mode = TimeDisplayMode.Seconds
            Else : Mode = TimeDisplayMode.Measures
            End If
        Else
            numTempo.Visible = False
        End If
        FastRefresh()
    End Sub

    Private Sub TempoFormTempoChanged()
        Project.Tempo = TempoForm.Tempo
        FastRefresh()
    End Sub
    Private Sub SetToolTip(ByVal text As String)
        If tltTips.GetToolTip(Me) <> text Then
            tltTips.SetToolTip(Me, text)

        End If
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If dragVol Then
            ' While dragging, the volume follows the pointer and is held at 0 or above;
            ' GlobalVolume caps it at 1. The redraw below runs on every move, drag or not.
            GlobalVolume = Math.Max(0, Math.Min(100, CDbl(e.Location.X - VolumeSlider.X) / VolumeSlider.Width()))
        End If
        FastRefresh()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        dragVol = False

    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        FastRefresh()
    End Sub
    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        ' Refuses any drop onto the control.
        drgevent.Effect = DragDropEffects.None
    End Sub
    Private Sub TempoControl_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not Project Is Nothing Then


            ' Clamps the project's tempo into numTempo's range and writes the result back to the
            ' project before showing it.
            If Project.Tempo < numTempo.Minimum Then
                Project.Tempo = CType(numTempo.Minimum, Integer)
            ElseIf Project.Tempo > numTempo.Maximum Then
                Project.Tempo = CType(numTempo.Maximum, Integer)

            End If
            numTempo.Value = Project.Tempo
        End If
        UpdateBackground()
    End Sub

    Private Sub numTempo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTempo.LostFocus
    End Sub

    Private Sub numTempo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTempo.ValueChanged
        If Not Project Is Nothing Then
            ' The snapshot is taken before the tempo is written, so undo restores the earlier
            ' tempo. Nothing happens while no project is assigned.
            UndoRedo.SaveUndo(Project, "Tempo Change")
            Project.Tempo = CType(numTempo.Value, Integer)
        End If

    End Sub

    Dim _mode As TimeDisplayMode
    Public Property Value() As Double
        Get
            Return _val
        End Get
        Set(ByVal value As Double)
            _val = value
            FastRefresh()
        End Set
    End Property

    Public Property Mode() As TimeDisplayMode
        Get
            Return _mode
        End Get
        Set(ByVal value As TimeDisplayMode)
            _mode = value
            UpdateBackground()
            FastRefresh()
        End Set
    End Property

    Dim timRect As Rectangle
    Dim tmpRect As Rectangle
    Public ReadOnly Property TimeText() As String
        Get

            Select Case Mode
                Case TimeDisplayMode.Seconds
                    ' Value is in measures, with four beats per measure. At tempo 120, Value 2
                    ' gives 2 × 4 / 120 × 60 = 4 s, shown as "04.0000". The tempo is read from
                    ' MainForm.Project.
                    Dim secs As Single = Value * 4 / MainForm.Project.Tempo * 60

                    ' From 100 up, the integer part gets three digits and the fraction one fewer,
                    ' so the text stays seven characters.
                    If Math.Abs(secs) >= 100 Then
                        Return secs.ToString("000.000")
                    End If

                    Return secs.ToString("00.0000")


                Case Else
                    ' Measures are counted from 1, so Value 0 reads "01.0000".
                    If Math.Abs(Value + 1) >= 100 Then
                        Return (Value + 1).ToString("000.000")
                    End If

                    Return (Value + 1).ToString("00.0000")


            End Select
        End Get
    End Property

    Private Sub DrawLevel(ByVal gr As Graphics, ByVal r As Rectangle, ByVal level As Single)
        Dim barb As Brush
        gr.SmoothingMode = SmoothingMode.None
        ' Bars are 2 px wide at a 3 px pitch, so a 100 px meter has 100 \ 3 − 1 = 32 bars.
        Dim barcount As Integer = (r.Width \ 3) - 1

        Dim emptyBlend As New LinearGradientBrush(New Point(r.X, 0), New Point(r.X + barcount * 3, 0), _
                                                  Color.FromArgb(100, Color.Green), Color.FromArgb(100, Color.Yellow))
        Dim fullBlend As New LinearGradientBrush(New Point(r.X, 0), New Point(r.X + barcount * 3, 0), _
                                                  Color.Green, Color.Yellow)

        For i As Integer = 0 To barcount - 1
            Dim r1 As New Rectangle((i * 3) + 3 + r.X, r.Y + 1, 2, r.Height - 2)
            ' Bar i lights when level ≥ i / (barcount − 1). With 32 bars and level 0.5, bars 0 to
            ' 15 light. Level 0 still lights bar 0, and the red end bar lights only at level 1.
            If level >= i / (barcount - 1) Then
                If i = barcount - 1 Then
                    barb = Brushes.Red
                Else
                    barb = fullBlend
                End If

            Else
                barb = emptyBlend
            End If
            ' Bar barcount − 2 is never drawn, which leaves a gap before the red bar.
            If i <> barcount - 2 Then
                gr.FillRectangle(barb, r1)
            End If
        Next
    End Sub

    Dim background As Bitmap
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The cached background is rebuilt before every full paint.
        UpdateBackground()
        MyBase.OnPaint(e)
    End Sub
    ''' <summary>
    ''' Lays the live parts over the background: the tempo and the time in transistor digits,
    ''' the two level meters and the volume slider. The rectangles set here are the ones the
    ''' mouse handlers test.
    ''' </summary>
    Protected Overrides Sub FastPaint(ByVal gr As Graphics)
        ' Builds the cache if no paint has made it yet.
        If background Is Nothing Then UpdateBackground()
        gr.DrawImageUnscaled(background, 0, 0)
        gr.SmoothingMode = SmoothingMode.HighQuality

        tmpRect = New Rectangle(8, 16, 72, Height - 18)
        If Project IsNot Nothing Then
            ' DisplayNumber's result is used as the digits' width, so the BPM icon sits right
            ' after the tempo digits.
            Dim w As Single = DisplayNumber(gr, Project.Tempo.ToString, New RectangleF(10, 20, 60, 16))
            DrawImage(gr, _bpm, New Rectangle(CInt(10 + w), 20, 16, 16), True, True)
        End If

        timRect = New Rectangle(93, 0, 105, Height)
        DisplayNumber(gr, TimeText, New RectangleF(97, 20, 100, 16))

        DrawLevel(gr, New Rectangle(226, 5, 100, 10), CSng(Level(0)))
        DrawLevel(gr, New Rectangle(226, 15, 100, 10), CSng(Level(1)))

        VolumeSlider = New Rectangle(230, Height \ 2 + 2, 90, 16)
        DrawSlider(gr, VolumeSlider, GlobalVolume, True)
    End Sub

    Public Sub UpdateBackground()

        ' A bitmap cannot have zero size, so a 1×1 bitmap is used and FastPaint still has an image
        ' to draw.
        If Width <= 0 OrElse Height <= 0 Then
            background = New Bitmap(1, 1)
            Return
        End If
        Dim newBitmap As New Bitmap(Width, Height)
        Dim gr As Graphics = Graphics.FromImage(newBitmap)
        gr.SmoothingMode = SmoothingMode.HighQuality

        ' The parent background comes first so the control blends with its parent. The strip's
        ' colour lies under it for where DrawParentBackground paints nothing (Mono).
        gr.Clear(GetColor(0))
        ButtonRenderer.DrawParentBackground(gr, New Rectangle(0, 0, Width, Height), Me)

        ' A flat panel spans x 0 to 200 behind the tempo and time, and a pushed panel at x 224
        ' frames the meters and slider.
        DrawButton(gr, New Rectangle(0, 0, 200, Height), Windows.Forms.ButtonState.Flat)

        DrawButton(gr, New Rectangle(128 + 96, 3, 104, 24), Windows.Forms.ButtonState.Pushed)

        DrawImage(gr, _amplify, New Rectangle(128 + 78, Height / 2 + 2, 16, 16), True, True)
        gr.DrawString("TEMPO", New Font(System.Drawing.SystemFonts.CaptionFont.Name, 10, FontStyle.Italic, GraphicsUnit.Pixel), New SolidBrush(TextColor), New RectangleF(10, 3, 100, 20))
        ' The mode name is part of the cached background, which is why Mode's setter rebuilds it.
        gr.DrawString(If(Mode = TimeDisplayMode.Measures, "MEASURES", "SECONDS"), New Font(System.Drawing.SystemFonts.CaptionFont.Name, 10, FontStyle.Italic, GraphicsUnit.Pixel), New SolidBrush(TextColor), New RectangleF(95, 3, 100, 20))

        gr.Dispose()

        ' The cache is replaced only after the new bitmap is fully drawn.
        background = newBitmap

    End Sub
    ''' <summary>
    ''' Moving, reparenting and resizing change the parent background under the control, so each of
    ''' them rebuilds the cache.
    ''' </summary>
    Private Sub TempoControl_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateBackground()
    End Sub
    Private Sub TempoControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateBackground()
    End Sub
    Private Sub TempoControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateBackground()
    End Sub
End Class
