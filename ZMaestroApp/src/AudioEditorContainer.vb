' A user control that hosts the audio editor and the side panels that act on its current
' selection: audio effects, fades, inserting silence, flipping stereo channels and exporting to a
' file. It also keeps a timeline ruler and the two scale bars in step with the editor.
' FinishedSelecting stores the selection in _start, _length and _channelSelected, and the later
' actions read those fields. Each editing action saves an undo snapshot before changing sample
' buffers, then redraws the editor and re-renders the part unless it is a one-shot. Effects and
' export run through ProgressForm.DoWork, each with its own argument object and worker function.
Imports System.Collections.ObjectModel
Imports ZMaestro.DOM
Imports ZMaestro.Codecs
Imports GalneRia.GraphiteStyle
Imports ZMaestro.AudioEffects
Imports ZMaestro.Progress
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports ZMaestroApp.AudioEditor

Imports System.IO
Imports ZMaestro

Public Class AudioEditorContainer
    ''' <summary>
    ''' Kept in step with lstEffects.Items. Both are filled in the same loop, so a list index also
    ''' indexes this collection.
    ''' </summary>
    Private audEffects As New Collection(Of AudioEffectInfo)
    ''' <summary>
    ''' Selection state from the last FinishedSelecting event. _start and _length are used directly
    ''' as sample indices into the channel arrays, and _channelSelected is indexed by channel
    ''' number.
    ''' </summary>
    Private _channelSelected() As Boolean
    Private _start, _length As Integer
    Private _currentEffect As AudioEffect
    ''' <summary>
    ''' True means silence is prepended, so existing samples are moved to the end of the new array.
    ''' False means silence is appended.
    ''' </summary>
    Private _insBegin As Boolean = True
    ''' <summary>
    ''' Raised while the editor position is pushed into timPart, so that timPart_PlacementChanged
    ''' does not push the value straight back.
    ''' </summary>
    Private _userTimeChange As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CustomScrollableControl.SetupContainer(audEdit)

        ' Items left over from the designer are removed so that list indices line up with
        ' audEffects.
        lstEffects.Items.Clear()

        If Not Me.DesignMode Then
            ' If enumeration fails partway, the effects added before the failure stay listed and
            ' remain aligned with the list.
            Try
                For Each info In AudioEffectManager.Effects
                    audEffects.Add(info)
                    lstEffects.Items.Add(info.Name)
                Next
            Catch ex As Exception
                MessageBox.Show("There was an error loading the audio effects. Some effects may be unavailable.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Gets the AudioEditor that this UserControl contains.
    ''' </summary>
    Public ReadOnly Property AudioEditor As AudioEditor
        Get
            Return audEdit
        End Get
    End Property

    Private Sub lnkEffect_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEffect.LinkClicked
        effectPanel.Visible = True
    End Sub

    ''' <summary>
    ''' DoWork passes a single object to the worker, so the effect, range and buffers are bundled
    ''' here.
    ''' </summary>
    Private Class EffectWorkArgs
        Public Effect As AudioEffect
        Public Start, Length As Long
        Public Part As AudioPart
        Public Buffers As Short()()
    End Class

    ''' <summary>
    ''' Runs on the background worker. Progress from the effect goes through a
    ''' SingleProgressProvider to the worker's progress reporting. The effect processes the buffers
    ''' in place, so nothing is returned and the completion args only matter for errors.
    ''' </summary>
    Private Function ApplyEffectWork(ByVal obj As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object
        Dim args As EffectWorkArgs = CType(obj, EffectWorkArgs)

        Dim pp As New SingleProgressProvider()
        Dim bwp As New BackgroundWorkerProgress(bw, pp)

        args.Effect.ProcessBuffers(args.Buffers, _
            args.Start, args.Length, New BackgroundTaskProgress(pp, bwp))

        Return Nothing
    End Function

    Private Sub btnEffectApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEffectApply.Click
        ' The snapshot is taken before any buffer is touched, so undo restores the samples as they
        ' were before the effect.
        UndoRedo.SaveUndo(MainForm.Project, "Apply Audio Effect")
        If Not _currentEffect Is Nothing AndAlso Not audEdit.Part Is Nothing Then


            ' The effect is told the part's sample rate before it processes anything.
            _currentEffect.SampleRate = audEdit.Part.Format.nSamplesPerSec

            Dim args As New EffectWorkArgs()
            args.Effect = _currentEffect
            args.Start = _start
            args.Length = _length
            args.Part = audEdit.Part
            ' These are the part's own editable arrays for the selected channels, so the effect
            ' writes straight into the part.
            args.Buffers = audEdit.GetEditableSelectedChannels()

            Dim result As System.ComponentModel.RunWorkerCompletedEventArgs = _
                ProgressForm.DoWork("Applying Effect", AddressOf ApplyEffectWork, args, True, FindForm())

            ' A Nothing result is skipped. Only an error reported by the worker is shown.
            If Not result Is Nothing Then
                If Not result.Error Is Nothing Then
                    MessageBox.Show(result.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If

        effectPanel.Visible = False

        audEdit.RefreshBitmaps()
        audEdit.Part.Selection.NeedsRefresh = True

        ' One-shot parts are not re-rendered here. Every other edit path below makes the same
        ' check.
        If Not audEdit.Part.OneShot Then
            audEdit.Part.ReRenderAudio()
        End If
    End Sub

    Private Sub lstEffects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstEffects.SelectedIndexChanged
        If lstEffects.SelectedIndex >= 0 Then
            ' Each selection builds a fresh effect through its public parameterless constructor.
            ' If the type has none, GetConstructor returns Nothing and the Invoke call fails.
            _currentEffect = CType(audEffects(lstEffects.SelectedIndex).Type.GetConstructor(New Type() {}).Invoke( _
                New Object() {}), AudioEffect)
            effectProps.Effect = _currentEffect
            effectProps.Description = audEffects(lstEffects.SelectedIndex).Description

            btnEffectApply.Enabled = True
        Else
            btnEffectApply.Enabled = False
        End If

        MainForm.ClipboardChanged()
    End Sub

    ''' <summary>
    ''' Runs after each selection in the editor. It closes the open panels, enables actions that
    ''' need a selection, stores the range and channel mask, and refreshes the format labels and the
    ''' timeline.
    ''' </summary>
    Private Sub audEdit_FinishedSelecting(ByVal selectedSomething As Boolean, ByVal start As Integer, ByVal length As Integer, ByVal channelSelected() As Boolean) Handles audEdit.FinishedSelecting
        effectPanel.Visible = False
        pnlInsAud.Visible = False
        pnlApplyFade.Visible = False

        lnkEffect.Enabled = selectedSomething
        lnkExportFile.Enabled = selectedSomething
        lnkFade.Enabled = selectedSomething
        ' Flipping needs exactly two channels with both selected.
        lnkChanFlip.Enabled = selectedSomething AndAlso channelSelected.Count = 2 AndAlso channelSelected(0) AndAlso channelSelected(1)

        ' The tool panel stays disabled when there is no part or the editor is read-only.
        Me.MainSplitContainer.Panel2.Enabled = audEdit.Part IsNot Nothing AndAlso Not audEdit.ReadOnly

        Me.timPart.Enabled = (Not audEdit.Part Is Nothing)

        _start = start
        _length = length
        _channelSelected = channelSelected

        If audEdit.Part Is Nothing Then
            lblSampleRate.Text = "NA"
            lblChannels.Text = "NA"
            lblBits.Text = "NA"

            timPart.ShowPart = False
        Else
            timPart.ShowPart = True

            ' The length is in seconds, found by dividing the sample count by the rate. For
            ' example, 88200 samples at 44100 Hz gives 2.
            timPart.PartLength = audEdit.Part.ReadOnlyChannel(0).Count / audEdit.Part.Format.nSamplesPerSec
            timPart.PartName = audEdit.Part.Name
            timPart.PartColor = Color.Blue

            UpdateScales()

            lblSampleRate.Text = audEdit.Part.Format.nSamplesPerSec.ToString()

            ' Counts without a named layout, such as 5 or 7, show only the number.
            Select Case audEdit.Part.Format.nChannels
                Case 1
                    lblChannels.Text = "1 (Mono)"
                Case 2
                    lblChannels.Text = "2 (Stereo)"
                Case 3
                    lblChannels.Text = "3 (2.1 Stereo)"
                Case 4
                    lblChannels.Text = "4 (Quad)"
                Case 6
                    lblChannels.Text = "6 (5.1 Surround)"
                Case 8
                    lblChannels.Text = "8 (7.1 Surround)"
                Case Else
                    lblChannels.Text = audEdit.Part.Format.nChannels.ToString()
            End Select

            lblBits.Text = audEdit.Part.Format.wBitsPerSample.ToString() & "-bit"
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all three back links and hides every panel, whichever one was open.
    ''' </summary>
    Private Sub lnkEffectsBack_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEffectsBack.LinkClicked, lnkInsAudBack.LinkClicked, lnkFadeBack.LinkClicked
        effectPanel.Visible = False
        pnlInsAud.Visible = False
        pnlApplyFade.Visible = False
    End Sub

    Private Class ExportSelectionArgs
        Public Filename As String
        Public Channels As ReadOnlyArray(Of ReadOnlyArray(Of Short))
        Public Start As Integer
        Public Length As Integer
        Public Format As WaveFormat
    End Class

    ''' <summary>
    ''' Interleaves the selected channels frame by frame into memory as 16-bit values, then hands
    ''' the whole block to the encoder in one call. For example, with 2 channels, Start 10 and
    ''' Length 3, the order is L10 R10 L11 R11 L12 R12, which is 12 bytes.
    ''' </summary>
    Public Function ExportSelectionWork(ByVal obj As Object, ByVal bw As System.ComponentModel.BackgroundWorker) As Object
        Dim args As ExportSelectionArgs = CType(obj, ExportSelectionArgs)

        ' The encoder is picked from the file name's extension. FileMode.Create overwrites an
        ' existing file.
        Using aw As AudioWriter = CodecManager.EncoderFromFilename(args.Filename).GetWriter(New FileStream(args.Filename, FileMode.Create), _
            args.Format)

            Dim ms As New MemoryStream()
            Dim bw2 As New BinaryWriter(ms)

            For i As Integer = args.Start To args.Start + args.Length - 1
                For c As Integer = 0 To args.Channels.Count - 1
                    bw2.Write(args.Channels(c).Item(i))
                Next

                ' The check uses the absolute index, while the percentage is relative. With Start
                ' 100 and Length 200, index 150 reports 25.
                If i Mod 100 = 0 Then
                    bw.ReportProgress(CInt(CDbl(i - args.Start) / args.Length * 100))
                End If
            Next

            bw2.Flush()

            ms.Position = 0

            With New BinaryReader(ms)
                aw.Write(.ReadBytes(CInt(ms.Length)))
            End With

            ' The writer is closed explicitly before the Using block disposes it.
            aw.Close()
        End Using

        Return Nothing
    End Function

    Private Sub lnkExportFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkExportFile.LinkClicked
        With New SaveFileDialog()
            .Title = "Export Selected Audio to File"
            .RestoreDirectory = True
            .Filter = CodecManager.EncoderFileFilter
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyMusic
            If .ShowDialog(FindForm()) = Windows.Forms.DialogResult.OK Then
                Try
                    ' The format is 16-bit because the samples are Shorts, and its channel count
                    ' is the number of selected channels, matching how the worker interleaves
                    ' them.
                    Dim format As New WaveFormat(audEdit.Part.Format.nSamplesPerSec, 16, audEdit.GetSelectedChannelCount())

                    Dim args As New ExportSelectionArgs()
                    args.Start = _start
                    args.Length = _length
                    args.Channels = audEdit.GetReadonlySelectedChannels()
                    args.Filename = .FileName
                    args.Format = format

                    Dim result As System.ComponentModel.RunWorkerCompletedEventArgs = _
                         ProgressForm.DoWork("Exporting Audio", AddressOf ExportSelectionWork, args, True, FindForm())

                    If result IsNot Nothing AndAlso Not result.Error Is Nothing Then
                        ' A worker error is rethrown so that it reaches the same catch block and
                        ' shows the same message as any failure on the UI thread.
                        Throw result.Error
                    End If
                Catch ex As Exception
                    MessageBox.Show("An error occurred while exporting the selected audio to an audio file.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Inserts silence at the start or end of every channel. The new length is seconds times rate
    ''' plus the old length. For example, 0.5 s at 44100 Hz with 1000 existing samples gives 22050 +
    ''' 1000 = 23050. The old samples are copied to offset 22050 when prepending, or to offset 0
    ''' when appending, and the rest stays zero.
    ''' </summary>
    Private Sub btnInsAud_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsAud.Click
        If numInsAud.Value > 0 Then
            UndoRedo.SaveUndo(MainForm.Project, "Insert Audio")

            For i As Integer = 0 To audEdit.Part.Format.nChannels - 1
                ' The array bound is the new length minus one, because VB array declarations take
                ' the upper bound. CInt rounds the Decimal product.
                Dim x(CInt(numInsAud.Value * audEdit.Part.Format.nSamplesPerSec + audEdit.Part.EditableChannel(i).Length) - 1) As Short
                If _insBegin Then
                    Array.Copy(audEdit.Part.EditableChannel(i), 0, x, x.Length - audEdit.Part.EditableChannel(i).Length, audEdit.Part.EditableChannel(i).Length)
                Else
                    Array.Copy(audEdit.Part.EditableChannel(i), 0, x, 0, audEdit.Part.EditableChannel(i).Length)
                End If
                audEdit.Part.EditableChannel(i) = x
            Next

            ' The selection is reset because the inserted samples shift the offsets it pointed to.
            audEdit.Selection = New ZMaestroApp.AudioEditor.Range(0, 0)
            audEdit.RefreshBitmaps()
            audEdit.Part.Selection.NeedsRefresh = True

            If Not audEdit.Part.OneShot Then
                audEdit.Part.ReRenderAudio()
            End If
        End If

        pnlInsAud.Visible = False
    End Sub

    ''' <summary>
    ''' Only records where to insert and opens the panel. btnInsAud_Click reads _insBegin later.
    ''' </summary>
    Private Sub lnkInsertBegin_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkInsertBegin.LinkClicked
        _insBegin = True
        pnlInsAud.Visible = True
    End Sub

    Private Sub lnkInsertEnd_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkInsertEnd.LinkClicked
        _insBegin = False
        pnlInsAud.Visible = True
    End Sub

    ' Without this override, the scroll position of the Panel is being reset when the
    ' Dock property changes from Fill to Float
    Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As System.Drawing.Point
        Return Me.AutoScrollPosition
    End Function

    ''' <summary>
    ''' Copies the editor's spectrum and waveform geometry onto both scales. Sample rate and channel
    ''' count are copied only when a part is loaded.
    ''' </summary>
    Private Sub UpdateScales()
        If Not audEdit.Part Is Nothing Then
            sclRight.SampleRate = audEdit.Part.Format.nSamplesPerSec
        End If

        sclRight.HertzHeight = audEdit.SpectrumHeight
        sclRight.HertzLogZoom = audEdit.LogarithmicZoomLevel
        sclRight.SeparatorHeight = audEdit.SpectrumBarHeight
        sclRight.WaveformHeight = audEdit.WaveformHeight

        If Not audEdit.Part Is Nothing Then
            sclLeft.SampleRate = audEdit.Part.Format.nSamplesPerSec
            sclRight.SampleRate = audEdit.Part.Format.nSamplesPerSec

            sclLeft.Channels = audEdit.Part.Format.nChannels
            sclRight.Channels = audEdit.Part.Format.nChannels
        End If

        sclLeft.HertzHeight = audEdit.SpectrumHeight
        sclLeft.HertzLogZoom = audEdit.LogarithmicZoomLevel
        sclLeft.SeparatorHeight = audEdit.SpectrumBarHeight
        sclLeft.WaveformHeight = audEdit.WaveformHeight
    End Sub

    Private Sub audEdit_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles audEdit.PositionChanged
        _userTimeChange = True
        ' The editor position is converted by TransformCursor and then divided by the ruler's
        ' UnitSize to get ruler units.
        timPart.CurrentPosition = audEdit.TransformCursor(audEdit.CurrentPosition) / timPart.UnitSize
        _userTimeChange = False
    End Sub

    Private Sub audEdit_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles audEdit.Resize
        If Not Me.DesignMode Then
            UpdateScales()
        End If
    End Sub

    ''' <summary>
    ''' Makes the fade buttons behave like radio buttons: every button is cleared and then only the
    ''' clicked one is checked.
    ''' </summary>
    Private Sub FadeToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click, ToolStripButton2.Click, ToolStripButton3.Click, ToolStripButton4.Click
        For Each Item As ToolStripButton In FadeToolStrip.Items
            Item.Checked = False
        Next
        CType(sender, ToolStripButton).Checked = True
    End Sub

    ''' <summary>
    ''' Multiplies each selected sample by a gain read from a two-point timeline. The timeline is
    ''' sampled at (i - _start) / _length. With _start 1000 and _length 100, sample 1050 is read at
    ''' 0.5. The last sample is read at 0.99, so it never reaches position 1.
    ''' </summary>
    Private Sub btnFadeApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFadeApply.Click
        Dim timeline As New Timeline, typ As FadeType
        UndoRedo.SaveUndo(MainForm.Project, "Apply Fade")
        ' Button order in FadeToolStrip decides the fade type, so reordering the buttons changes
        ' which curve is applied.
        For i As Integer = 0 To FadeToolStrip.Items.Count - 1
            If CType(FadeToolStrip.Items(i), ToolStripButton).Checked Then
                Select Case i
                    Case 0
                        typ = FadeType.Linear
                    Case 1
                        typ = FadeType.Cosine
                    Case 2
                        typ = FadeType.Exponential
                    Case 3
                        typ = FadeType.Logarithmic
                End Select
                Exit For
            End If
        Next

        ' A fade in runs the timeline value from 0 to 1, and a fade out runs it from 1 to 0, with
        ' the same curve type at both points.
        If radFadeIn.Checked Then
            timeline.Add(New TimelineEvent(0, 0, typ))
            timeline.Add(New TimelineEvent(1, 1, typ))
        Else
            timeline.Add(New TimelineEvent(0, 1, typ))
            timeline.Add(New TimelineEvent(1, 0, typ))
        End If

        For c As Integer = 0 To audEdit.Part.Format.nChannels - 1
            ' Channels not selected are left untouched.
            If _channelSelected(c) Then
                For i As Integer = _start To _start + _length - 1
                    audEdit.Part.EditableChannel(c)(i) = CShort(audEdit.Part.EditableChannel(c)(i) * timeline.GetInterpolatedValue(CDbl(i - _start) / _length))
                Next
            End If
        Next

        audEdit.RefreshBitmaps()
        audEdit.Part.Selection.NeedsRefresh = True

        If Not audEdit.Part.OneShot Then
            audEdit.Part.ReRenderAudio()
        End If

        pnlApplyFade.Visible = False
    End Sub

    Private Sub lnkFade_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFade.LinkClicked
        FadeToolStrip.Visible = True
        pnlApplyFade.Visible = True
    End Sub

    Private Sub audEdit_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles audEdit.Scroll
        ' AutoScrollPosition.X is zero or negative in WinForms, so taking the absolute value and
        ' negating it always gives the ruler a non-positive offset. The zoom bar follows the
        ' editor's measure size.
        timPart.ScrolledOffset = -Math.Abs(audEdit.AutoScrollPosition.X)
        timPart.UnitSize = audEdit.MeasureSize
        zoomBar.Value = audEdit.MeasureSize
    End Sub


    Private Sub audEdit_WaveformSpectrumRatioChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles audEdit.WaveformSpectrumRatioChanged
        UpdateScales()
    End Sub

    ''' <summary>
    ''' Swaps left and right samples within the selection. The left value is held in p before
    ''' channel 0 is overwritten.
    ''' </summary>
    Private Sub lnkChanFlip_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkChanFlip.LinkClicked
        If audEdit.Part.Format.nChannels = 2 AndAlso audEdit.GetSelectedChannelCount = 2 Then
            UndoRedo.SaveUndo(MainForm.Project, "Flip Channels")
            For i As Integer = _start To _start + _length - 1
                Dim p As Short = audEdit.Part.ReadOnlyChannel(0)(i)
                audEdit.Part.EditableChannel(0)(i) = audEdit.Part.EditableChannel(1)(i)
                audEdit.Part.EditableChannel(1)(i) = p
            Next
            audEdit.RefreshBitmaps()
            audEdit.Part.Selection.NeedsRefresh = True

            If Not audEdit.Part.OneShot Then
                audEdit.Part.ReRenderAudio()
            End If
        End If
    End Sub

    Private Sub radFadeIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFadeIn.CheckedChanged
        For Each Item As ToolStripButton In FadeToolStrip.Items
            ' Rotate180FlipX amounts to a vertical flip. Each check change flips every icon once,
            ' so the curves stay mirrored between fade in and fade out as long as they start in
            ' step.
            Item.Image.RotateFlip(RotateFlipType.Rotate180FlipX)
        Next
        FadeToolStrip.Refresh()
    End Sub

    Private Sub zoomBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zoomBar.ValueChanged
        ' The zoom value drives both the editor and the ruler so that their units match.
        audEdit.MeasureSize = zoomBar.Value
        timPart.UnitSize = zoomBar.Value
        ' Setting UnitSize does not repaint the ruler.
        timPart.Invalidate()
    End Sub

    Private Sub sclRight_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sclRight.VisibleChanged
        ' The ruler leaves room for a visible scale so that its time axis lines up with the editor
        ' area between the scales.
        timPart.RightBlank = If(sclRight.Visible, sclRight.Width, 0)
    End Sub

    Private Sub sclLeft_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sclLeft.VisibleChanged
        timPart.LeftBlank = If(sclLeft.Visible, sclLeft.Width, 0)
    End Sub

    Private Sub timPart_PlacementChanged(ByVal sender As Object) Handles timPart.PlacementChanged
        ' Programmatic updates and moves during playback are ignored. The ruler position is scaled
        ' by tempo / 60 / 4 and offset by the part start. At tempo 120 the factor is 0.5, so
        ' position 8 maps to Start + 4. One-shot parts use the project tempo, and other parts use
        ' their recorded tempo.
        If Not audEdit.Part Is Nothing AndAlso Not _userTimeChange AndAlso Not UIEvents.IsPlaying Then
            Dim t As Double = If(audEdit.Part.OneShot, MainForm.Project.Tempo, audEdit.Part.RecordedTempo)

            audEdit.CurrentPosition = timPart.CurrentPosition * (t / 60 / 4) + audEdit.Part.Start
            MainForm.timSlider.CurrentPosition = audEdit.CurrentPosition
        End If
    End Sub

    ''' <summary>
    ''' Set at drag start only if playback was running. Playback stops for the drag and restarts
    ''' when the drag ends.
    ''' </summary>
    Private resumeAfterDrag As Boolean = False
    Private Sub timPart_PositionDragEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles timPart.PositionDragEnd
        If resumeAfterDrag Then
            MainForm.StartPlayback()
            resumeAfterDrag = False
        End If
    End Sub

    Private Sub timPart_PositionDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles timPart.PositionDragStart
        If UIEvents.IsPlaying Then
            resumeAfterDrag = True
            MainForm.StopPlayback()
        End If

    End Sub
End Class
