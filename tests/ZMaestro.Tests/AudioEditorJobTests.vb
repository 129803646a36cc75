Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' The audio editor's jobs (003 AudioEditor and AudioEditorContainer), each on an audio part that
''' the main form hands to its editor when the part is selected, through the editor's mouse
''' handlers and menus, the main form's tool buttons and the Tasks panel; checked on the part's
''' samples.
''' </summary>
Public Class AudioEditorJobTests
    Implements IDisposable

    Private Const Rate As Integer = 44100
    Private ReadOnly mf As MainForm = TheMainForm()

    ''' <summary>
    ''' After each test the main form gets a fresh project, and its audio editor the time selection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Tool("TimeSelect")
        mf.Project = mf.GetDefaultProject()
    End Sub

    ''' <summary>
    ''' Makes a project of one audio track holding a selected part of 1 s of 44.1 kHz stereo with
    ''' the given samples (channel, index); the main form loads it into its audio editor. At the
    ''' editor's 100 pixels a second, x 20 is sample 8820. As in the program, the editor's spectrum
    ''' workers report back through the message loop, not on another thread while the test runs.
    ''' </summary>
    Private Function LoadPart(ByVal sample As Func(Of Integer, Integer, Integer)) As AudioPart
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim p = mf.GetDefaultProject()
        Dim part As New AudioPart("Take", 0, 1)
        For c = 0 To 1
            Dim s(Rate - 1) As Short
            For i = 0 To Rate - 1
                s(i) = CShort(sample(c, i))
            Next
            part.EditableChannel(c) = s
        Next
        part.Selection.IsSelected = True
        Dim t As New AudioTrack
        t.Parts.Add(part)
        p.Tracks.Add(t)
        mf.Project = p
        Assert.Same(part, Editor().Part)
        Assert.Equal(100, Editor().MeasureSize)
        Return part
    End Function

    ''' <summary>
    ''' Presses the main form's audio tool button: Time, Freq, Rect or LassoSelect.
    ''' </summary>
    Private Sub Tool(ByVal name As String)
        CType(Member(mf, name & "ToolStripButton"), ToolStripButton).PerformClick()
    End Sub

    Private Function Container() As AudioEditorContainer
        Return CType(Member(mf, "audEditor"), AudioEditorContainer)
    End Function

    Private Function Editor() As AudioEditor
        Return Container().AudioEditor
    End Function

    ''' <summary>
    ''' A designer member of a control, which is Friend to the program.
    ''' </summary>
    Private Shared Function Designed(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return CType(Member(owner, name), T)
    End Function

    ''' <summary>
    ''' Runs a private handler of the control (sender, e).
    ''' </summary>
    Private Shared Sub Run(ByVal owner As Object, ByVal handler As String, Optional ByVal sender As Object = Nothing)
        TestHelpers.Run(owner, handler, sender, Nothing)
    End Sub

    ''' <summary>
    ''' Runs the editor's mouse handler OnMouseDown, OnMouseMove or OnMouseUp at (x, y).
    ''' </summary>
    Private Sub Mouse(ByVal what As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
        TestHelpers.Run(Editor(), "OnMouse" & what, New MouseEventArgs(b, 1, x, y, 0))
    End Sub

    Private Sub Drag(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Mouse("Down", x1, y1)
        Mouse("Move", x2, y2)
        Mouse("Up", x2, y2)
    End Sub

    ''' <summary>
    ''' A time selection of both channels from x 20 to 60, samples 8820 to 26460.
    ''' </summary>
    Private Sub SelectBothChannels()
        Dim ed = Editor()
        Drag(20, ed.WaveformHeight \ 4, 60, ed.WaveformHeight * 3 \ 4)
        Assert.Equal(8820, ed.Selection.Start)
        Assert.Equal(17640, ed.Selection.Length)
        Assert.Equal(2, ed.GetSelectedChannelCount())
    End Sub

    ''' <summary>
    ''' Right-clicks at (x, y), which opens the selection's menu or the part's, and clicks its item.
    ''' </summary>
    Private Sub MenuClick(ByVal x As Integer, ByVal y As Integer, ByVal item As String)
        Mouse("Down", x, y, MouseButtons.Right)
        Designed(Of ToolStripItem)(Editor(), item).PerformClick()
        Designed(Of ContextMenuStrip)(Editor(), "mnuSelection").Close()
        Designed(Of ContextMenuStrip)(Editor(), "mnuPart").Close()
    End Sub

    ''' <summary>
    ''' I1, I2: a time selection takes the channel lanes dragged over; Silence clears only those
    ''' samples of those channels.
    ''' </summary>
    <Fact>
    Public Sub TimeSelectionOfOneChannelIsSilenced()
        Dim part = LoadPart(Function(c, i) 1000 + c)
        Dim ed = Editor()
        Tool("TimeSelect")
        Drag(20, ed.WaveformHeight \ 4, 60, ed.WaveformHeight \ 4)
        Assert.Equal(1, ed.GetSelectedChannelCount())
        MenuClick(40, ed.WaveformHeight \ 4, "SilenceToolStripMenuItem")
        Dim left = part.EditableChannel(0)
        Assert.Equal(1000S, left(8819))
        Assert.True(left.Skip(8820).Take(17640).All(Function(s) s = 0))
        Assert.Equal(1000S, left(26460))
        Assert.True(part.EditableChannel(1).All(Function(s) s = 1001))

        ' A click in the rows below the spectrum's last whole lane selects the last channel.
        Dim ratio = ed.WaveformSpectrumRatio
        If ed.SpectrumHeight Mod 2 = 0 Then ed.SpectrumHeight -= 1
        Try
            Mouse("Down", 40, ed.Height - 1)
            Mouse("Up", 40, ed.Height - 1)
        Finally
            ed.WaveformSpectrumRatio = ratio
        End Try
        Assert.Equal({False, True}, GetType(AudioEditor).GetField("_channelSelected", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ed))
    End Sub

    ''' <summary>
    ''' I1, I2: a rectangle selection in the spectrogram takes a frequency band over the samples
    ''' dragged across, a frequency selection the band over the whole part; Silence removes the
    ''' band (a 15 kHz tone) there and keeps the rest (a 300 Hz tone).
    ''' </summary>
    <Fact>
    Public Sub FrequencyAndRectangleSelectionsSilenceTheirBand()
        Dim low = Function(i As Integer) 4000 * Math.Sin(2 * Math.PI * 300 * i / Rate)
        Dim part = LoadPart(Function(c, i) CInt(low(i) + 4000 * Math.Sin(2 * Math.PI * 15000 * i / Rate)))
        Dim ed = Editor()
        Dim keepsOnlyLow = Function(c As Integer, from As Integer) Enumerable.Range(from, 3000).All(Function(i) Math.Abs(part.EditableChannel(c)(i) - low(i)) < 400)
        ' The top of a channel's spectrum lane is 22050 Hz, its middle 11025 Hz.
        Dim top = ed.Height - ed.SpectrumHeight + 2, middle = ed.Height - ed.SpectrumHeight + ed.SpectrumHeight \ 4
        Tool("RectSelect")
        Drag(20, top, 60, middle)
        MenuClick(40, middle, "SilenceToolStripMenuItem")
        Assert.True(keepsOnlyLow(0, 15000))
        Assert.True(keepsOnlyLow(1, 15000))
        Assert.False(keepsOnlyLow(0, 35000))

        Tool("FreqSelect")
        Drag(20, top, 60, middle)
        ' Delete takes out only a time selection.
        TestHelpers.Run(ed, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal(Rate, part.EditableChannel(0).Length)
        MenuClick(40, middle, "SilenceToolStripMenuItem")
        Assert.True(keepsOnlyLow(0, 35000))
        Assert.True(keepsOnlyLow(1, 35000))
    End Sub

    ''' <summary>
    ''' I2: Cut takes the selection out onto the clipboard and Paste at the caret puts it back;
    ''' Copy keeps it, Delete takes it out, and Paste at the start puts the copy there.
    ''' </summary>
    <Fact>
    Public Sub CutCopyPasteAndDeleteMoveSamples()
        Dim part = LoadPart(Function(c, i) If(c = 0, i Mod 16000, -(i Mod 16000)))
        Dim original = part.EditableChannel(0).ToArray()
        Dim cutOut = original.Take(8820).Concat(original.Skip(26460)).ToArray()
        SelectBothChannels()
        MenuClick(40, 10, "CutToolStripMenuItem")
        Assert.Equal(cutOut, part.EditableChannel(0))
        ' 26460 samples are 60 pixels, so x 20 puts the caret at sample 8820.
        MenuClick(20, 10, "PasteToolStripMenuItem")
        Assert.Equal(original, part.EditableChannel(0))
        Assert.Equal(original.Select(Function(s) CShort(-s)), part.EditableChannel(1))

        MenuClick(40, 10, "CopyToolStripMenuItem")
        MenuClick(40, 10, "DeleteToolStripMenuItem")
        Assert.Equal(cutOut, part.EditableChannel(0))
        MenuClick(0, 10, "PasteToolStripMenuItem")
        Assert.Equal(original.Skip(8820).Take(17640).Concat(cutOut), part.EditableChannel(0))

        ' A copy of one channel is pasted into both.
        Drag(20, 10, 60, 10)
        MenuClick(40, 10, "CopyToolStripMenuItem")
        Assert.Equal(0, CountMessageBoxes(Sub() MenuClick(0, 10, "PasteToolStripMenuItem")))
        Assert.Equal(part.EditableChannel(0).Length, part.EditableChannel(1).Length)
        Assert.Equal(part.EditableChannel(0).Take(17640), part.EditableChannel(1).Take(17640))
    End Sub

    ''' <summary>
    ''' I2: Trim to Selection keeps only the selected samples.
    ''' </summary>
    <Fact>
    Public Sub TrimKeepsOnlyTheSelection()
        Dim part = LoadPart(Function(c, i) If(c = 0, i Mod 16000, -(i Mod 16000)))
        SelectBothChannels()
        MenuClick(40, 10, "TrimToSelectionToolStripMenuItem")
        Assert.Equal(Enumerable.Range(8820, 17640).Select(Function(i) CShort(i Mod 16000)), part.EditableChannel(0))
        Assert.Equal(Enumerable.Range(8820, 17640).Select(Function(i) CShort(-(i Mod 16000))), part.EditableChannel(1))
    End Sub

    ''' <summary>
    ''' I3: dragging the amplify handle of a selection 45 pixels up raises it by 3 dB.
    ''' </summary>
    <Fact>
    Public Sub AmplifyHandleDragRaisesTheSelection()
        Dim part = LoadPart(Function(c, i) If(c = 0, 1000, -2000))
        Dim ed = Editor()
        SelectBothChannels()
        ' The handle sits 40 pixels below the top of the selection drawn in the spectrogram.
        Dim y = ed.Height - ed.SpectrumHeight + 50
        Drag(40, y, 40, y - 45)
        Assert.Equal(1000S, part.EditableChannel(0)(8819))
        Assert.True(part.EditableChannel(0).Skip(8820).Take(17640).All(Function(s) s = 1413))
        Assert.True(part.EditableChannel(1).Skip(8820).Take(17640).All(Function(s) s = -2825))
        Assert.Equal(1000S, part.EditableChannel(0)(26460))
    End Sub

    ''' <summary>
    ''' I5: Tasks › Apply Fade, Linear, Fade In ramps the selection up from silence; Fade Out
    ''' ramps it down to silence.
    ''' </summary>
    <Fact>
    Public Sub FadeInAndOutRampTheSelection()
        Dim part = LoadPart(Function(c, i) 10000)
        Dim box = Container()
        SelectBothChannels()
        Run(box, "lnkFade_LinkClicked")
        Run(box, "FadeToolStripButton_Click", Designed(Of ToolStripButton)(box, "ToolStripButton1"))
        Designed(Of RadioButton)(box, "radFadeIn").Checked = True
        Run(box, "btnFadeApply_Click")
        Dim ch = part.EditableChannel(1)
        Assert.Equal({10000S, 0S, 5000S, 9999S, 10000S}, {ch(8819), ch(8820), ch(8820 + 8820), ch(26459), ch(26460)})

        SelectBothChannels()
        Run(box, "lnkFade_LinkClicked")
        Designed(Of RadioButton)(box, "radFadeOut").Checked = True
        Run(box, "btnFadeApply_Click")
        ch = part.EditableChannel(0)
        Assert.Equal({10000S, 0S, 2500S, 1S, 10000S}, {ch(8819), ch(8820), ch(8820 + 8820), ch(26459), ch(26460)})
    End Sub

    ''' <summary>
    ''' I6: Tasks › Insert Audio at the Beginning or at the End adds that many seconds of silence
    ''' there.
    ''' </summary>
    <Fact>
    Public Sub InsertAudioAddsSilenceAtEitherEnd()
        Dim part = LoadPart(Function(c, i) 1000)
        Dim box = Container()
        Run(box, "lnkInsertBegin_LinkClicked")
        Designed(Of NumericUpDown)(box, "numInsAud").Value = 0.5D
        Run(box, "btnInsAud_Click")
        Run(box, "lnkInsertEnd_LinkClicked")
        Designed(Of NumericUpDown)(box, "numInsAud").Value = 0.25D
        Run(box, "btnInsAud_Click")
        For c = 0 To 1
            Dim ch = part.EditableChannel(c)
            Assert.Equal(22050 + Rate + 11025, ch.Length)
            Assert.True(ch.Take(22050).All(Function(s) s = 0))
            Assert.True(ch.Skip(22050).Take(Rate).All(Function(s) s = 1000))
            Assert.True(ch.Skip(22050 + Rate).All(Function(s) s = 0))
        Next
    End Sub

    ''' <summary>
    ''' I7: Tasks › Flip Channels swaps left and right within the selection.
    ''' </summary>
    <Fact>
    Public Sub FlipChannelsSwapsTheSelection()
        Dim part = LoadPart(Function(c, i) If(c = 0, 1000, -1000))
        SelectBothChannels()
        Run(Container(), "lnkChanFlip_LinkClicked")
        Dim left = part.EditableChannel(0), right = part.EditableChannel(1)
        Assert.Equal({1000S, -1000S, -1000S, 1000S}, {left(8819), left(8820), left(26459), left(26460)})
        Assert.Equal({-1000S, 1000S, 1000S, -1000S}, {right(8819), right(8820), right(26459), right(26460)})
    End Sub

    ''' <summary>
    ''' B10: Tasks › Export Selection to File writes the selected samples of the selected channels to
    ''' the WAV file chosen.
    ''' </summary>
    <Fact>
    Public Sub ExportSelectionWritesTheSelectedSamplesToWav()
        LoadPart(Function(c, i) If(c = 0, i Mod 16000, -(i Mod 16000)))
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".wav")
        Try
            SelectBothChannels()
            Answering(Sub() Run(Container(), "lnkExportFile_LinkClicked"), DialogResult.OK, file)
            Dim written As AudioPart
            Using s = IO.File.OpenRead(file)
                written = AudioPart.FromAudioFile(New ZMaestro.Codecs.WAV.WaveStream(s))
            End Using
            Assert.Equal(Enumerable.Range(8820, 17640).Select(Function(i) CShort(i Mod 16000)), written.ReadOnlyChannel(0).ToArray)
            Assert.Equal(Enumerable.Range(8820, 17640).Select(Function(i) CShort(-(i Mod 16000))), written.ReadOnlyChannel(1).ToArray)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
