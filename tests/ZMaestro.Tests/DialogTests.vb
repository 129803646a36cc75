Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' The program's dialogs (003), each opened by the handler of the main window or arrangement that
''' the program joins to it and driven through its own controls as a user would, while it is shown;
''' then the error paths that their callers check.
''' </summary>
Public Class DialogTests

    Private Shared Sub Click(ByVal c As Control)
        CType(c, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Puts the part on an audio track added to a fresh project in the main window and
    ''' right-clicks it in the arrangement, as laid out when painted, which selects it for the
    ''' part menu.
    ''' </summary>
    Private Shared Sub RightClickPart(ByVal mf As MainForm, ByVal part As Part)
        Dim p = mf.GetDefaultProject()
        Dim t As New AudioTrack
        t.Parts.Add(part)
        p.Tracks.Add(t)
        mf.Project = p
        Dim tv = Arrangement(mf)
        Using b As New Bitmap(tv.Width, tv.Height), g As Graphics = Graphics.FromImage(b)
            Run(tv, "OnFullPaint", New PaintEventArgs(g, tv.ClientRectangle))
        End Using
        Run(tv, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, part.Selection.Rect.X + 5, part.Selection.Rect.Y + 5, 0))
        CType(tv.GetType().GetProperty("PartMenu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tv, Nothing), ContextMenuStrip).Close()
        Assert.True(part.Selection.IsSelected)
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
    ''' A6: File › Project Properties writes the name, author, comments, tempo and key into the
    ''' project, names the window after it, and can be undone.
    ''' </summary>
    <Fact>
    Public Sub ProjectPropertiesMenuChangesTheProject()
        Dim mf = TheMainForm()
        mf.Project = mf.GetDefaultProject()
        AnswerDialogs(Sub() Run(mf, "ProjectPropertiesToolStripMenuItem_Click", Nothing, EventArgs.Empty),
                      Sub(dlg)
                          Assert.Equal("New Project", dlg.Controls("txtName").Text)
                          dlg.Controls("txtName").Text = "Song"
                          dlg.Controls("txtAuthor").Text = "Me"
                          dlg.Controls("txtComments").Text = "Draft"
                          CType(dlg.Controls("numTempo"), NumericUpDown).Value = 90
                          CType(dlg.Controls("cmbKey"), ComboBox).SelectedIndex = 7
                          Click(dlg.Controls("btnOK"))
                      End Sub)
        Dim p = mf.Project
        Assert.Equal({"Song", "Me", "Draft"}, {p.Name, p.Author, p.Comments})
        Assert.Equal(90, p.Tempo)
        Assert.Equal(Key.G, p.Key)
        Assert.StartsWith("Song - ", mf.Text)
        Assert.Equal("New Project", UndoRedo.Undo(p).Name)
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
    ''' F4: Part Properties in the menu of a right-clicked audio part renames it and makes it
    ''' one-shot.
    ''' </summary>
    <Fact>
    Public Sub PartMenuPropertiesChangeThePart()
        Dim mf = TheMainForm()
        Dim ap As New AudioPart("Take 1", 0, 1)
        RightClickPart(mf, ap)
        AnswerDialogs(Sub() Run(Arrangement(mf), "PartPropertiesToolStripMenuItem_Click", Nothing, EventArgs.Empty),
                      Sub(dlg)
                          Assert.Equal("Take 1", dlg.Controls("txtName").Text)
                          dlg.Controls("txtName").Text = "Vocals"
                          CType(dlg.Controls("chkOneShot"), CheckBox).Checked = True
                          Click(dlg.Controls("btnOK"))
                      End Sub)
        Assert.Equal("Vocals", ap.Name)
        Assert.True(ap.OneShot)
    End Sub

    ''' <summary>
    ''' D6: a press on the tempo display opens the pop-up slider beside it; a click in the middle
    ''' of the slider sets the project's tempo half way between 50 and 300.
    ''' </summary>
    <Fact>
    Public Sub TempoDisplayPopUpSetsTheProjectsTempo()
        Dim mf = TheMainForm()
        mf.Project = mf.GetDefaultProject()
        Dim controls = Member(mf, "playControls")
        Dim tempo = CType(controls.GetType().GetProperty("tmpo", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(controls, Nothing), TempoControl)
        Using b As New Bitmap(tempo.Width, tempo.Height), g As Graphics = Graphics.FromImage(b)
            Run(tempo, "FastPaint", g)
        End Using
        ' The tempo digits sit 10 pixels in, 20 down.
        Run(tempo, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 25, 0))
        Dim popup = Application.OpenForms.OfType(Of TempoForm).Single()
        Try
            Dim bar = popup.Controls("TrackBar1")
            Run(bar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 6 + (bar.Width - 12) \ 2, 5, 0))
            Assert.Equal(175, mf.Project.Tempo)
        Finally
            Run(popup, "ClosePopup")
        End Try
    End Sub

    ''' <summary>
    ''' B9: Export Spectrogram in the menu of a right-clicked audio part draws the chosen channel
    ''' in the chosen palette into an image of the chosen width.
    ''' </summary>
    <Fact>
    Public Sub PartMenuExportsTheSpectrogramOfTheChosenChannel()
        Dim mf = TheMainForm()
        Dim ap As New AudioPart("Tone", 0, 1)
        ' Channel 2 holds a 1 kHz tone, channel 1 is silent.
        ap.EditableChannel(0) = New Short(44099) {}
        ap.EditableChannel(1) = Enumerable.Range(0, 44100).Select(Function(i) CShort(8000 * Math.Sin(2 * Math.PI * 1000 * i / 44100))).ToArray()
        RightClickPart(mf, ap)
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".png")
        Try
            AnswerDialogs(Sub() Run(Arrangement(mf), "ExportSpectrogramToolStripMenuItem_Click", Nothing, EventArgs.Empty),
                          ChooseFile(file),
                          Sub(dlg)
                              Assert.Equal(2, CType(dlg.Controls("cmbChannel"), ComboBox).Items.Count)
                              CType(dlg.Controls("cmbChannel"), ComboBox).SelectedIndex = 1
                              CType(dlg.Controls("numWidth"), NumericUpDown).Value = 640
                              CType(dlg.Controls("cmbPalette"), ComboBox).SelectedItem = "Black to White"
                              Click(dlg.Controls("btnOK"))
                          End Sub)
            Using bmp As New Bitmap(file)
                Assert.Equal(640, bmp.Width)
                Dim brightest = Enumerable.Range(0, bmp.Height).Max(Function(y) bmp.GetPixel(320, y).GetBrightness())
                Assert.True(brightest > 0.5, "brightest " & brightest)
            End Using
        Finally
            IO.File.Delete(file)
        End Try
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
