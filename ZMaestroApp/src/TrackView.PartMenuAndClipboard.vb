' Handles the track view's part context menu: exporting parts to audio, MIDI or spectrogram
' images, importing audio from files or CD, fitting parts and their contents to each other, fade
' choices, and cutting, copying and pasting parts and tracks. Long jobs go through
' ProgressForm.DoWork with a worker function, and the handler then reads the
' RunWorkerCompletedEventArgs for an error or result. Edits that change the project save an undo
' snapshot through UndoRedo.SaveUndo before they modify parts. Parts travel through the clipboard
' under a custom format name, always as clones whose Start is reset to zero, so a paste places
' them at the target position.
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.IO

Imports ZMaestro.DOM
Imports ZMaestro.Codecs
Imports System.ComponentModel
Imports ZMaestro

Imports SlimDX
Imports SlimDX.Direct2D
Imports SlimDX.DXGI
Imports SlimDX.Windows
Imports ZPixel
Imports GalneRia.GraphiteStyle

Imports System.Security.Cryptography
Imports Microsoft.WindowsAPICodePack.Taskbar

Partial Public Class TrackView
    Inherits EditorBase

    Private Sub ExportToAudioFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToAudioFileToolStripMenuItem.Click
        ' Only the first selected part is exported; the export is written as 16-bit samples at the
        ' part's own sample rate and channel count.
        Dim p As Part = GetFirstSelectedPart()
        If p.Type = TrackPartType.Audio Then
            Dim ap As AudioPart = CType(p, AudioPart)
            With Me.sfdExportAudio
                .Filter = CodecManager.EncoderFileFilter
                If .ShowDialog(Me.FindForm) = DialogResult.OK Then
                    Try
                        Dim format As New WaveFormat(ap.Format.nSamplesPerSec, 16, ap.Format.nChannels)
                        Dim eaa As New ExportAudioArgs()
                        eaa.Channels = ap.ReadOnlyChannelArray
                        eaa.Filename = .FileName
                        eaa.Format = format
                        Dim rwca As RunWorkerCompletedEventArgs = ProgressForm.DoWork("Exporting Audio", New ProgressForm.DoWorkWithProgress(AddressOf ExportAudioWork), eaa, True, Me.FindForm)
                        ' A worker failure comes back in rwca.Error rather than as a thrown
                        ' exception, so it is rethrown here to reach the generic warning below.
                        If rwca IsNot Nothing AndAlso rwca.Error IsNot Nothing Then
                            Throw rwca.Error
                        End If
                    Catch ex As Exception
                        MessageBox.Show("An error occured while trying to export the file. Make sure you have access to the file location.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End If
            End With
        Else
            MessageBox.Show("You can only export audio parts to audio files.", "Can't Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Builds a throwaway project holding one track of the part's kind and a clone of the part
    ''' moved to zero, then writes only that track, so the live project is never touched.
    ''' </summary>
    Private Sub ExportToMIDIFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToMIDIFileToolStripMenuItem.Click
        Dim p As Part = GetFirstSelectedPart()
        If p.Type = TrackPartType.MIDI OrElse p.Type = TrackPartType.MIDIDrum Then
            With Me.sfdExportMIDI
                If .ShowDialog(Me.FindForm) = DialogResult.OK Then
                    Try
                        ' Create a temporary project to save with just this part
                        Dim proj As New Project
                        If p.Type = TrackPartType.MIDI Then
                            proj.Tracks.Add(New MIDITrack())
                        Else
                            proj.Tracks.Add(New MIDIDrumTrack())
                        End If
                        proj.Tracks(0).Parts.Add(p.Clone())
                        proj.Tracks(0).Parts(0).Start = 0

                        ' Write
                        Dim mw As New MIDIWriter
                        mw.Project = proj
                        mw.MIDIStream = New FileStream(.FileName, FileMode.Create)
                        mw.WriteHeader()
                        ' Instrument parts are written on channel 0 and drum parts on channel 9,
                        ' the General MIDI percussion channel.
                        mw.WriteMIDITrack(proj.Tracks(0), If(proj.Tracks(0).Type = TrackPartType.MIDI, 0, 9))
                        ' The stream is closed only on success; an exception from the writer goes
                        ' straight to the catch below.
                        mw.MIDIStream.Close()
                    Catch ex As Exception
                        MessageBox.Show("An error occured while trying to export. Make sure you have access to the file location.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End If
            End With
        Else
            MessageBox.Show("You can only export instrument and drum parts to MIDI files.", "Can't Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAll()
        Refresh()
    End Sub

    ''' <summary>
    ''' Worker for importing and updating audio: picks a decoder from the file name's extension and
    ''' decodes it into a new AudioPart, passing the worker on so decoding can report progress. Any
    ''' argument that is not a String yields Nothing.
    ''' </summary>
    Private Function ImportAudioWork(obj As Object, bw As BackgroundWorker) As Object
        If TypeOf obj Is String Then
            Dim s As String = CType(obj, String)
            Return AudioPart.FromAudioFile(CodecManager.DecoderFromFilename(s).GetStream(s), bw)
        Else
            Return Nothing
        End If
    End Function

    Private Sub ImportAudioFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportAudioFileToolStripMenuItem.Click
        If selectedTrack.Type = TrackPartType.Audio Then
            ' Room is checked for the minimum part length of 1/16 with no repeats, since that is
            ' the length the part is created with before it is stretched to its real size.
            If PartPositionPoss(selectedPosition, 1.0 / 16.0, 0.0, selectedTrack, Nothing) Then
                With Me.ofdImportAudio
                    .Filter = CodecManager.DecoderFileFilter
                    If .ShowDialog(Me.FindForm) = DialogResult.OK Then
                        Dim rwca As RunWorkerCompletedEventArgs = ProgressForm.DoWork("Importing Audio", Function(obj As Object, bw As BackgroundWorker) ImportAudioWork(obj, bw), .FileName, True, Me.FindForm)
                        ' A Nothing result from DoWork ends the import without a message.
                        If rwca Is Nothing Then Return
                        If rwca.Error IsNot Nothing Then
                            MessageBox.Show(rwca.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                        Dim newAudioPart As AudioPart = CType(rwca.Result, AudioPart)

                        UnselectAll()
                        newAudioPart.Name = Path.GetFileNameWithoutExtension(.FileName)
                        newAudioPart.Start = selectedPosition
                        newAudioPart.Length = 1.0 / 16.0
                        newAudioPart.OriginalFile = .FileName
                        newAudioPart.Selection.IsSelected = True
                        ' The undo snapshot is taken after the part is built but before it is
                        ' added, so undoing removes the imported part.
                        UndoRedo.SaveUndo(MainForm.Project, "Import Audio Part")
                        selectedTrack.Parts.Add(newAudioPart)
                        ' The real length converts the clip's duration to part units: tempo / 60 /
                        ' 4 times seconds. At 120 BPM a 2-second clip (88200 samples at 44100 Hz)
                        ' gives 120 / 60 / 4 * 2 = 1.0.
                        SetPartValues(newAudioPart.Start, Me.Project.Tempo / 60 / 4 * (newAudioPart.ReadOnlyChannel(0).Count / newAudioPart.Format.nSamplesPerSec), newAudioPart.Repeats, selectedTrack, newAudioPart)
                        Refresh()
                        If My.Settings.ShowPartProps Then
                            PartPropertiesForm.Part = newAudioPart
                            PartPropertiesForm.ShowDialog(Me.FindForm)
                        End If
                        ' A second refresh repaints after the properties dialog may have changed
                        ' the part.
                        Refresh()
                    End If
                End With
            Else
                MessageBox.Show("There is not enough room there to create a new part. Try placing it somewhere else.", "Not Enough Room", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            MessageBox.Show("You can only import audio into an audio track.", "Can't Import", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Fits each selected part's contents to its current length, under one undo step. Audio is
    ''' re-timed by changing its recorded tempo and re-rendering; MIDI notes are rescaled in place.
    ''' </summary>
    Private Sub ContentToPartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentToPartToolStripMenuItem.Click
        UndoRedo.SaveUndo(Me.Project, "Fit Contents to Part")
        For Each p As Part In Me.selectedParts
            If p.Type = TrackPartType.Audio Then
                Dim ap As AudioPart = CType(p, AudioPart)
                ap.OneShot = True
                ' Inverse of the length formula used on import: a part 2 units long holding 4
                ' seconds of audio gives (2 / 4 * 4) * 60 = 120 as the recorded tempo.
                ap.RecordedTempo = (ap.Length / (ap.ReadOnlyChannel(0).Count / ap.Format.nSamplesPerSec) * 4) * 60
                ' OneShot is switched on around the tempo assignment and ends up False, so the
                ' part is re-rendered at the new tempo.
                ap.OneShot = False
                ap.ReRenderAudio()
            ElseIf p.Type = TrackPartType.MIDI OrElse p.Type = TrackPartType.MIDIDrum Then
                Dim mp As MIDIPart = CType(p, MIDIPart)
                ' n becomes the end of the latest note, which is the length the notes currently
                ' span.
                Dim n As Double = 0
                For Each note As Note In mp.Notes
                    n = Math.Max(n, note.Start + note.Length)
                Next
                If mp.Length <> n Then
                    For Each note As Note In mp.Notes
                        ' Start and length are both scaled by Length / n. With n = 2 and a part
                        ' length of 4, a note at 1 lasting 0.5 moves to 2 and lasts 1.
                        note.Start = (note.Start / n) * mp.Length
                        note.Length = (note.Length / n) * mp.Length
                    Next
                End If
            End If
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' The reverse of the handler above: resizes each selected part to fit its contents, never
    ''' below the 1/16 minimum length.
    ''' </summary>
    Private Sub PartToContentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartToContentToolStripMenuItem.Click
        UndoRedo.SaveUndo(Me.Project, "Fit Part to Contents")
        For Each p As Part In Me.selectedParts
            If p.Type = TrackPartType.Audio Then
                Dim ap As AudioPart = CType(p, AudioPart)
                ' One-shot audio plays at the project tempo, so its duration is converted with
                ' that tempo; other audio uses the tempo it was recorded at.
                Dim oldTempo As Double = If(ap.OneShot, Project.Tempo, ap.RecordedTempo)
                SetPartValues(ap.Start, Math.Max(1.0 / 16.0, (oldTempo / 60 / 4) * (ap.ReadOnlyChannel(0).Count / ap.Format.nSamplesPerSec)), ap.Repeats, selectedTrack, ap)
            ElseIf p.Type = TrackPartType.MIDI OrElse p.Type = TrackPartType.MIDIDrum Then
                Dim mp As MIDIPart = CType(p, MIDIPart)
                Dim n As Double = 0
                For Each note As Note In mp.Notes
                    n = Math.Max(n, note.Start + note.Length)
                Next
                ' A MIDI part with no notes gets n = 0 and is clamped to the 1/16 minimum.
                SetPartValues(mp.Start, Math.Max(1.0 / 16.0, n), mp.Repeats, selectedTrack, mp)
            End If
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' Worker for CD import: decodes an AudioStream that is already open into a new AudioPart; any
    ''' other argument yields Nothing.
    ''' </summary>
    Private Function ImportCDWork(obj As Object, bw As BackgroundWorker) As Object
        If TypeOf obj Is AudioStream Then
            Return AudioPart.FromAudioFile(CType(obj, AudioStream), bw)
        Else
            Return Nothing
        End If
    End Function

    Private Sub ImportFromCDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportFromCDToolStripMenuItem.Click
        ' The CD import runs only when AssemblyDigest.DigestMatches is true; otherwise an upgrade
        ' notice is shown.
        If AssemblyDigest.DigestMatches Then
            ' As for an audio file, the track must take audio and have room for a 1/16 part.
            If selectedTrack.Type <> TrackPartType.Audio Then
                MessageBox.Show("You can only import audio into an audio track.", "Can't Import", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf Not PartPositionPoss(selectedPosition, 1.0 / 16.0, 0.0, selectedTrack, Nothing) Then
                MessageBox.Show("There is not enough room there to create a new part. Try placing it somewhere else.", "Not Enough Room", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf CDImportForm.ShowDialog(Me.FindForm) = DialogResult.OK Then
                Try
                    ' The stream that DoWork passes to the worker is taken from the CD dialog
                    ' after the user confirms a track.
                    Dim rwca As RunWorkerCompletedEventArgs = ProgressForm.DoWork("Importing Audio", Function(obj As Object, bw As BackgroundWorker) ImportCDWork(obj, bw), CDImportForm.GetAudioStream, True, Me.FindForm)
                    If rwca Is Nothing Then Return
                    If rwca.Error IsNot Nothing Then
                        MessageBox.Show(rwca.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Dim newAudioPart As AudioPart = CType(rwca.Result, AudioPart)

                    ' CD tracks have no file name, so the part is named from the chosen track
                    ' number and no OriginalFile is recorded, which means Update later skips it.
                    newAudioPart.Name = "Track " & CDImportForm.TrackNumber.ToString
                    newAudioPart.Start = selectedPosition
                    newAudioPart.Length = 1.0 / 16
                    UndoRedo.SaveUndo(MainForm.Project, "Import Audio Part")
                    selectedTrack.Parts.Add(newAudioPart)
                    SetPartValues(newAudioPart.Start, Me.Project.Tempo / 60 / 4 * (newAudioPart.ReadOnlyChannel(0).Count / newAudioPart.Format.nSamplesPerSec), newAudioPart.Repeats, selectedTrack, newAudioPart)
                    Me.Refresh()
                    If My.Settings.ShowPartProps Then
                        PartPropertiesForm.Part = newAudioPart
                        PartPropertiesForm.ShowDialog(Me.FindForm)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                ' This repaint runs whether the import succeeded or failed.
                Me.Refresh()
            End If
        Else
            MessageBox.Show("This feature is only available in the Pro edition of Z-Maestro. Go to Help > Buy Now to upgrade.", "Go Pro", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Reloads each selected audio part from its OriginalFile and replaces its format and channel
    ''' data in place, keeping its position, length and other settings. Parts without an
    ''' OriginalFile are skipped.
    ''' </summary>
    Private Sub UpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateToolStripMenuItem.Click
        For Each p As Part In Me.selectedParts
            If p.Type = TrackPartType.Audio Then
                Dim ap As AudioPart = CType(p, AudioPart)
                If ap.OriginalFile IsNot Nothing Then
                    If Not File.Exists(ap.OriginalFile) Then
                        If MessageBox.Show("The original audio file could not be found. It may have been moved or deleted. Would you like to look for it?", "File Not Found", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Dim ofd As New OpenFileDialog()
                            ofd.Title = "Update Part"
                            ' The file dialog opens in the old file's folder if that folder still
                            ' exists, and in the user's Music folder otherwise.
                            ofd.InitialDirectory = If(Directory.Exists(Path.GetDirectoryName(ap.OriginalFile)), Path.GetDirectoryName(ap.OriginalFile), My.Computer.FileSystem.SpecialDirectories.MyMusic)
                            ofd.Filter = CodecManager.DecoderFileFilter
                            If ofd.ShowDialog(Me.FindForm) = DialogResult.OK Then
                                ap.OriginalFile = ofd.FileName
                            Else
                                ' Declining to search, or cancelling the dialog, ends the whole
                                ' handler, so any selected parts after this one are not updated.
                                Return
                            End If
                        Else
                            Return
                        End If
                    End If
                    ' Each part that reaches the reload gets its own undo snapshot.
                    UndoRedo.SaveUndo(Me.Project, "Update Part")
                    Dim rwca As RunWorkerCompletedEventArgs = ProgressForm.DoWork("Updating Part", Function(obj As Object, bw As BackgroundWorker) ImportAudioWork(obj, bw), ap.OriginalFile, True, Me.FindForm)
                    If rwca Is Nothing Then Return
                    If rwca.Error IsNot Nothing Then
                        MessageBox.Show(rwca.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Dim newAudioPart As AudioPart = CType(rwca.Result, AudioPart)
                    ap.Format = newAudioPart.Format
                    ' Channels are copied for the new file's channel count, which must match the
                    ' new Format just assigned.
                    For i As Integer = 0 To newAudioPart.Format.nChannels - 1
                        ap.EditableChannel(i) = newAudioPart.EditableChannel(i)
                    Next
                    ' Only parts that are not one-shot are re-rendered after their source data
                    ' changes.
                    If Not ap.OneShot Then
                        ap.ReRenderAudio()
                    End If
                    Refresh()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Worker for the spectrogram export: renders the magnitude spectrum of the whole channel at
    ''' the requested size, draws it onto a fresh bitmap with bicubic interpolation and saves that
    ''' to the chosen file. It returns Nothing, so the caller reads no result.
    ''' </summary>
    Private Function ExportSpectrogramWork(arg As Object, bw As BackgroundWorker) As Object
        Dim args As ExportSpectrogramArgs = CType(arg, ExportSpectrogramArgs)
        Dim bmp As New Bitmap(args.Width, args.Height)
        Dim spec As Bitmap = AudioVisualization.GetSpectrum(args.Audio, 0, args.Audio.Count, args.Width, args.Height, args.Blend, AudioVisualization.SpectrumType.Magnitude)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(spec, 0, 0, bmp.Width, bmp.Height)
        g.Dispose()
        spec.Dispose()
        bmp.Save(args.Filename)
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks for the output file first, then for the size, blend and channel in SpectrumExportForm,
    ''' and sends the chosen channel's samples to the worker. Non-audio parts are ignored without a
    ''' message.
    ''' </summary>
    Private Sub ExportSpectrogramToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportSpectrogramToolStripMenuItem.Click
        Dim p As Part = GetFirstSelectedPart()
        If p.Type = TrackPartType.Audio Then
            With Me.sfdExportSpectrogram
                If .ShowDialog(Me.FindForm) = DialogResult.OK Then
                    ' The channel count is passed to the dialog before it is shown, so only
                    ' existing channels can be offered.
                    SpectrumExportForm.ChannelCount = CType(p, AudioPart).Format.nChannels
                    If SpectrumExportForm.ShowDialog(Me.FindForm) = DialogResult.OK Then
                        Dim data As New ExportSpectrogramArgs()
                        data.Filename = .FileName
                        data.Blend = SpectrumExportForm.SpectrumBlend
                        data.Width = SpectrumExportForm.SpectrumWidth
                        data.Height = SpectrumExportForm.SpectrumHeight
                        data.Audio = CType(p, AudioPart).ReadOnlyChannel(SpectrumExportForm.SpectrumChannelInd)
                        ProgressForm.DoWork("Exporting Spectrogram", Function(arg As Object, bw As BackgroundWorker) ExportSpectrogramWork(arg, bw), data, False, Me.FindForm)
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Pasting is possible whenever the clipboard holds data in the custom part format, whatever
    ''' track is targeted.
    ''' </summary>
    Function CanPaste() As Boolean
        Return Clipboard.ContainsData("Z-MaestroPart")
    End Function

    Public Function CanCutCopy() As Boolean
        ' Cut and copy are disabled while any special mode is active, even if a part is selected.
        If SpecialMode <> SpecialModeEnum.None Then Return False
        Return GetFirstSelectedPart() IsNot Nothing
    End Function

    ''' <summary>
    ''' Pastes a clone of the clipboard part at where on track t, so the same clipboard part can be
    ''' pasted many times as separate objects. The part must fit at that spot, match the track's
    ''' type, and not start inside an existing part.
    ''' </summary>
    Public Sub Paste(ByVal where As Double, ByVal t As Track)
        If CanPaste() Then
            Dim p As Part = CType(Clipboard.GetData("Z-MaestroPart"), Part).Clone()
            If PartPositionPoss(where, p.Length, p.Repeats, t, Nothing) Then
                If t.Type = p.Type Then
                    p.Start = where
                    Dim partExists As Boolean
                    For Each np As Part In t.Parts
                        ' A part counts as occupying Start up to Start + Length + Repeats; for a
                        ' part at 2 with length 1 and no repeats, a paste at 2.5 is refused and
                        ' one at 3 is allowed.
                        If where >= np.Start And where < np.Start + np.Length + np.Repeats Then
                            partExists = True
                            MessageBox.Show("A part already exists at the specified position.", "Paste", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return
                        End If
                    Next
                    ' The loop returns as soon as it finds an overlap, so this is reached only
                    ' when none was found.
                    If Not partExists Then
                        UndoRedo.SaveUndo(Me.Project, "Paste Part")
                        t.Parts.Add(p)
                    End If
                Else
                    MessageBox.Show("You can't paste a part of one type into a track of another type.", "Paste", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("You cannot paste a part there. It would intersect another part.", "Paste Part", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
        ' The whole form is refreshed even when nothing was pasted.
        Me.FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Cuts only the first selected part: saves undo, leaves that part as the sole selection,
    ''' removes it from whichever track holds it, and puts a clone with Start 0 on the clipboard.
    ''' </summary>
    Public Sub Cut()
        Dim s As Part = GetFirstSelectedPart()
        If s IsNot Nothing Then
            UndoRedo.SaveUndo(Me.Project, "Cut Part")
            UnselectAll()
            s.Selection.IsSelected = True
            For Each t As Track In Me.Project.Tracks
                If t.Parts.Contains(s) Then t.Parts.Remove(s)
            Next
            Dim clipPart As Part = s.Clone()
            clipPart.Start = 0
            ' The clipboard is cleared first so only the part format remains on it.
            Clipboard.Clear()
            Clipboard.SetData("Z-MaestroPart", clipPart)
        End If
        Me.FindForm.Refresh()
    End Sub

    ''' <summary>
    ''' Same as Cut but leaves the project unchanged, so no undo step is saved.
    ''' </summary>
    Public Sub Copy()
        Dim s As Part = GetFirstSelectedPart()
        If s IsNot Nothing Then
            UnselectAll()
            s.Selection.IsSelected = True
            Dim clipPart As Part = s.Clone()
            clipPart.Start = 0
            Clipboard.Clear()
            Clipboard.SetData("Z-MaestroPart", clipPart)
        End If
        Me.FindForm.Refresh()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Cut()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        Paste(selectedPosition, selectedTrack)
    End Sub

    ''' <summary>
    ''' fadeMenuEvent is set elsewhere before the menu opens; clearing it on close keeps a later
    ''' click from changing a stale target.
    ''' </summary>
    Private Sub FadeMenu_Closing(sender As System.Object, e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles FadeMenu.Closing
        fadeMenuEvent = Nothing
    End Sub

    Private Sub FadeMenu_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles FadeMenu.ItemClicked
        If fadeMenuEvent IsNot Nothing Then
            ' The clicked item's position is cast directly to FadeType, so the item order in
            ' PopulateFadeMenu must match the FadeType order.
            fadeMenuEvent.Fade = CType(FadeMenu.Items.IndexOf(e.ClickedItem), FadeType)
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The track object itself, not a clone, is put on the clipboard, and it is then removed from
    ''' the project.
    ''' </summary>
    Private Sub CutTrackToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CutTrackToolStripMenuItem.Click
        Clipboard.Clear()
        Clipboard.SetData("Z-MaestroTrack", selectedTrack)
        Project.Tracks.Remove(selectedTrack)
        Me.FindForm.Refresh()
    End Sub

    Private Sub CopyTrackToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyTrackToolStripMenuItem.Click
        Clipboard.Clear()
        Clipboard.SetData("Z-MaestroTrack", selectedTrack)
    End Sub

    ''' <summary>
    ''' Rebuilds the fade menu's five items and recolors their icons to the style's text color. When
    ''' flip is set, each icon is mirrored vertically.
    ''' </summary>
    Private Sub PopulateFadeMenu(flip As Boolean)
        FadeMenu.Items.Clear()
        FadeMenu.Items.Add(New ToolStripMenuItem("Linear", My.Resources.LinearFade))
        FadeMenu.Items.Add(New ToolStripMenuItem("Exponential", My.Resources.ExpFade))
        FadeMenu.Items.Add(New ToolStripMenuItem("Logarithmic", My.Resources.LogFade))
        FadeMenu.Items.Add(New ToolStripMenuItem("Cosine", My.Resources.CosineFade))
        FadeMenu.Items.Add(New ToolStripMenuItem("Edge", My.Resources.EdgeFade))

        Dim bmp As Bitmap
        For Each tsi As ToolStripItem In FadeMenu.Items
            ' Scaling is turned off so the icons keep their own pixel size.
            tsi.ImageScaling = ToolStripItemImageScaling.None
            If flip Then
                ' A clone is flipped rather than the image object the item was built with.
                tsi.Image = CType(tsi.Image.Clone, Image)
                tsi.Image.RotateFlip(RotateFlipType.RotateNoneFlipY)
            End If
            ' Each icon is redrawn into a new 32-bit ARGB bitmap of the same size, colorized with
            ' GraphiteStyle.TextColor, and that bitmap replaces the item's image.
            bmp = New Bitmap(tsi.Image.Width, tsi.Image.Height, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImageColorized(tsi.Image, GraphiteStyle.TextColor, New Rectangle(Point.Empty, bmp.Size), New Rectangle(Point.Empty, bmp.Size))
            End Using
            tsi.Image = bmp
        Next
    End Sub

    ''' <summary>
    ''' Makes track selection follow part selection, then raises SelectionChanged with p. The event
    ''' is raised even when there is no project.
    ''' </summary>
    Protected Sub OnSelectionChanged(p As Part)
        If Me.Project IsNot Nothing Then
            ' Select the track of selected parts
            Dim selectedPartTracks As New ObjectModel.Collection(Of Track)
            For Each t As Track In Me.Project.Tracks
                For Each dp As Part In t.Parts
                    If dp.Selection.IsSelected Then
                        selectedPartTracks.Add(t)
                        ' Exit For stops at the first selected part, so each track is added to the
                        ' list at most once.
                        Exit For
                    End If
                Next
            Next
            ' If no part is selected anywhere, track selection is left as it was; otherwise
            ' exactly the tracks holding selected parts become selected.
            If selectedPartTracks.Count > 0 Then
                For Each t As Track In Me.Project.Tracks
                    t.Selection.IsSelected = selectedPartTracks.Contains(t)
                Next
            End If
        End If
        RaiseEvent SelectionChanged(Me, p)
    End Sub

End Class
