Imports System.ComponentModel
Imports System.IO
Imports Xunit
Imports ZMaestro
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' The program's dialogs (003), each driven through its own controls as a user would, while it is
''' shown; then the error paths that their callers check.
''' </summary>
Public Class DialogTests

    Private Shared Sub Click(ByVal c As Control)
        CType(c, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The work runs on the worker with its argument, its progress reaches the bar, and its return
    ''' value comes back as the Result.
    ''' </summary>
    <Fact>
    Public Sub ProgressFormReturnsTheWorkersResult()
        Dim reported As Boolean = False
        Dim r = ProgressForm.DoWork("Adding", Function(obj As Object, bw As BackgroundWorker)
                                                  bw.ReportProgress(50)
                                                  Threading.Thread.Sleep(200)
                                                  reported = True
                                                  Return CInt(obj) + 1
                                              End Function, 41, True, Nothing)
        Assert.True(reported)
        Assert.Null(r.Error)
        Assert.Equal(42, r.Result)
    End Sub

    ''' <summary>
    ''' Cancel stops the work and gives Nothing (the callers' "no result" case); an exception of the
    ''' work comes back as Error; without progress the work runs just the same.
    ''' </summary>
    <Fact>
    Public Sub ProgressFormHonoursCancelAndPassesOnErrors()
        Using t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is ProgressForm Then Click(f.Controls("btnCancel"))
                                   Next
                               End Sub
            t.Start()
            Dim cancelled = ProgressForm.DoWork("Waiting", Function(obj As Object, bw As BackgroundWorker)
                                                               While Not bw.CancellationPending
                                                                   Threading.Thread.Sleep(10)
                                                               End While
                                                               Return "partial"
                                                           End Function, Nothing, True, Nothing)
            Assert.Null(cancelled)
        End Using

        Dim failed = ProgressForm.DoWorkWithoutProgress("Failing", Function(obj As Object, bw As BackgroundWorker)
                                                                       Throw New IOException("disk full")
                                                                   End Function, Nothing, False, Nothing)
        Assert.IsType(Of IOException)(failed.Error)
        Assert.Equal("disk full", failed.Error.Message)
    End Sub

    ''' <summary>
    ''' OK writes the name, author, comments, tempo and key into the project.
    ''' </summary>
    <Fact>
    Public Sub ProjectPropertiesFormChangesTheProject()
        Dim p As New Project With {.Name = "New Project"}
        Using dlg As New ProjectPropertiesForm
            dlg.Project = p
            dlg.Filename = "/tmp/song.zmm"
            Dim res = ShowAndDo(dlg, Sub()
                                         Assert.Equal("New Project", dlg.Controls("txtName").Text)
                                         dlg.Controls("txtName").Text = "Song"
                                         dlg.Controls("txtAuthor").Text = "Me"
                                         dlg.Controls("txtComments").Text = "Draft"
                                         CType(dlg.Controls("numTempo"), NumericUpDown).Value = 90
                                         CType(dlg.Controls("cmbKey"), ComboBox).SelectedIndex = 7
                                         Click(dlg.Controls("btnOK"))
                                     End Sub)
            Assert.Equal(DialogResult.OK, res)
        End Using
        Assert.Equal("Song", p.Name)
        Assert.Equal("Me", p.Author)
        Assert.Equal("Draft", p.Comments)
        Assert.Equal(90, p.Tempo)
        Assert.Equal(Key.G, p.Key)
    End Sub

    ''' <summary>
    ''' Cancel leaves the project as it was, whatever was edited in the dialog.
    ''' </summary>
    <Fact>
    Public Sub ProjectPropertiesFormCancelChangesNothing()
        Dim p As New Project With {.Name = "Song", .Tempo = 120}
        Using dlg As New ProjectPropertiesForm
            dlg.Project = p
            Dim res = ShowAndDo(dlg, Sub()
                                         dlg.Controls("txtName").Text = "Other"
                                         CType(dlg.Controls("numTempo"), NumericUpDown).Value = 200
                                         Click(dlg.Controls("btnCancel"))
                                     End Sub)
            Assert.Equal(DialogResult.Cancel, res)
        End Using
        Assert.Equal("Song", p.Name)
        Assert.Equal(120, p.Tempo)
    End Sub

    ''' <summary>
    ''' OK renames the part and makes an audio part one-shot.
    ''' </summary>
    <Fact>
    Public Sub PartPropertiesFormChangesThePart()
        Dim ap As New AudioPart("Take 1")
        Using dlg As New PartPropertiesForm
            dlg.Part = ap
            ShowAndDo(dlg, Sub()
                               dlg.Controls("txtName").Text = "Vocals"
                               CType(dlg.Controls("chkOneShot"), CheckBox).Checked = True
                               Click(dlg.Controls("btnOK"))
                           End Sub)
        End Using
        Assert.Equal("Vocals", ap.Name)
        Assert.True(ap.OneShot)
    End Sub

    ''' <summary>
    ''' A click in the middle of the pop-up slider sets the tempo half way between 50 and 300 and
    ''' tells the tempo display, as TempoControl listens for it.
    ''' </summary>
    <Fact>
    Public Sub TempoFormSliderChangesTheTempo()
        Using dlg As New TempoForm
            Dim heard As Integer = 0
            AddHandler dlg.TempoChanged, Sub() heard = dlg.Tempo
            dlg.Tempo = 120
            dlg.Show()
            Dim bar = dlg.Controls("TrackBar1")
            Dim down = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            down.Invoke(bar, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 6 + (bar.Width - 12) \ 2, 5, 0)})
            Assert.Equal(175, dlg.Tempo)
            Assert.Equal(175, heard)
            dlg.Hide()
        End Using
    End Sub

    ''' <summary>
    ''' The small questions give back what the user chose: semitones to transpose, the effect on
    ''' notes crossing a split, the seconds of a new audio part.
    ''' </summary>
    <Fact>
    Public Sub QuestionDialogsGiveTheUsersChoice()
        Using dlg As New TransposeForm
            ShowAndDo(dlg, Sub()
                               CType(dlg.Controls("numChange"), NumericUpDown).Value = -5
                               Click(dlg.Controls("btnOK"))
                           End Sub)
            Assert.Equal(-5, dlg.Change)
        End Using
        Using dlg As New SplitPartDialog
            ShowAndDo(dlg, Sub()
                               CType(dlg.Controls("rdoCutoff"), RadioButton).Checked = True
                               Click(dlg.Controls("btnOK"))
                           End Sub)
            Assert.Equal(SplitPartDialog.NoteEffectEnum.Cutoff, dlg.NoteEffect)
        End Using
        Using dlg As New NewAudioSecondsDialog
            Dim res = ShowAndDo(dlg, Sub()
                                         CType(dlg.Controls("numSeconds"), NumericUpDown).Value = 2.5D
                                         Click(dlg.Controls("btnCancel"))
                                     End Sub)
            Assert.Equal(DialogResult.Cancel, res)
            Assert.Equal(2.5, dlg.Seconds)
        End Using
    End Sub

    ''' <summary>
    ''' For a WAV file the chosen rate makes a 16-bit stereo configuration its encoder writes with,
    ''' and the options come back as chosen.
    ''' </summary>
    <Fact>
    Public Sub ExportOptionsFormConfiguresTheEncoder()
        Using dlg As New ExportOptionsForm
            dlg.Encoder = Codecs.CodecManager.EncoderFromFilename("song.wav")
            ShowAndDo(dlg, Sub()
                               CType(dlg.Controls("pnlEncoder").Controls("cmbRate"), ComboBox).SelectedItem = "48000"
                               CType(dlg.Controls("numExtraSeconds"), NumericUpDown).Value = 0
                               CType(dlg.Controls("chkRespectSolo"), CheckBox).Checked = True
                               Click(dlg.Controls("btnOK"))
                           End Sub)
            Assert.Equal(48000, dlg.Config.Format.nSamplesPerSec)
            Assert.Equal(2, dlg.Config.Format.nChannels)
            Assert.Equal(0.0, dlg.ExtraSeconds)
            Assert.True(dlg.RespectSolo)
            Assert.False(dlg.RespectLooping)
            Using ms As New MemoryStream
                Using w = dlg.Encoder.GetWriter(ms, dlg.Config)
                End Using
                Assert.Equal(48000, BitConverter.ToInt32(ms.ToArray(), 24))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The channel list follows the part's channel count, and the chosen palette gives the blend.
    ''' </summary>
    <Fact>
    Public Sub SpectrumExportFormGivesChannelSizeAndColours()
        Using dlg As New SpectrumExportForm
            dlg.ChannelCount = 2
            ShowAndDo(dlg, Sub()
                               CType(dlg.Controls("cmbChannel"), ComboBox).SelectedIndex = 1
                               CType(dlg.Controls("numWidth"), NumericUpDown).Value = 640
                               CType(dlg.Controls("cmbPalette"), ComboBox).SelectedItem = "Black to White"
                               Click(dlg.Controls("btnOK"))
                           End Sub)
            Assert.Equal(2, CType(dlg.Controls("cmbChannel"), ComboBox).Items.Count)
            Assert.Equal(1, dlg.SpectrumChannelInd)
            Assert.Equal(640, dlg.SpectrumWidth)
            Assert.Equal(New Color() {Color.Black, Color.White}, dlg.SpectrumBlend.Colors)
        End Using
    End Sub

    ''' <summary>
    ''' Filled as the track heading fills it, the selector shows the track's instrument in its
    ''' group; the user's choice comes back as the instrument, bank and SoundFont.
    ''' </summary>
    <Fact>
    Public Sub InstrumentSelectorFormChoosesAnInstrument()
        Using dlg As New InstrumentSelectorForm
            dlg.CreateControl()
            Dim sel = CType(dlg.Controls("insSelect"), InstrumentSelector)
            sel.SoundFontList.Clear()
            sel.SoundFontList.Add("/sf/Strings.sf2")
            sel.SoundFont = Nothing
            sel.Bank = 0
            sel.Code = 40
            Dim shownGroup As String = Nothing
            ShowAndDo(dlg, Sub()
                               shownGroup = CStr(CType(sel.Controls("lstGroups"), ListBox).SelectedItem)
                               Dim lst = CType(sel.Controls("lstInstruments"), ListBox)
                               lst.SelectedIndex = 1
                               CType(sel.Controls("numBank"), NumericUpDown).Value = 8
                               CType(sel.Controls("cmbSoundFont"), ComboBox).SelectedIndex = 1
                               Click(dlg.Controls("btnOK"))
                           End Sub)
            Assert.Equal(Instruments.Instruments(40).GroupName, shownGroup)
            Assert.Equal(41, dlg.SelectedInstrument.MIDICode)
            Assert.Equal(41, sel.Code)
            Assert.Equal(8, sel.Bank)
            Assert.Equal("/sf/Strings.sf2", sel.SoundFont)
        End Using
    End Sub

    ''' <summary>
    ''' Export writes the part, moved to 0, with its categories and default instrument into the
    ''' user's part library, where it loads back.
    ''' </summary>
    <Fact>
    Public Sub PartLibraryExportFormSavesThePart()
        Dim name As String = "Test Riff " & Guid.NewGuid.ToString("N")
        Dim file As String = Path.Combine(PartLibraries.PartLibraries.GetUserFolderPath(), name & ".zmp")
        Dim mp As New MIDIPart("Riff", 4, 2)
        mp.Notes.Add(New Note(0, 1, 60, 100))
        Try
            Using dlg As New PartLibraryExportForm
                dlg.Part = mp
                dlg.DefaultInstrument = 24
                Dim res = ShowAndDo(dlg, Sub()
                                             dlg.Controls("txtName").Text = name
                                             Dim cats = CType(dlg.Controls("lstCategories"), CheckedListBox)
                                             cats.SetItemChecked(cats.Items.IndexOf("Calm"), True)
                                             cats.SetItemChecked(cats.Items.IndexOf("Guitar"), True)
                                             Click(dlg.Controls("btnOK"))
                                         End Sub)
                Assert.Equal(DialogResult.OK, res)
            End Using
            Dim plib As PartLibraries.Library = PartLibraries.Library.Load(file, False)
            Assert.Equal(name, plib.Part.Name)
            Assert.Equal(0.0, plib.Part.Start)
            Assert.Single(CType(plib.Part, MIDIPart).Notes)
            Assert.Equal(PartLibraries.Category.Calm Or PartLibraries.Category.Guitar, plib.Categories)
            Assert.Equal(CByte(24), plib.DefaultMIDICode)
            Assert.Equal(4.0, mp.Start)
        Finally
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub
End Class
