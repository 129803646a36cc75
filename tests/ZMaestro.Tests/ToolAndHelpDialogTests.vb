Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZMaestro.AudioEffects
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' The licence, update, options and editor dialogs of the program (003), each driven through its
''' own controls while it is shown: those of the main window and the track headings opened by the
''' handler that the program joins to them, the licence and update dialogs against the server
''' stand-ins (stubs/) on this machine; then the error paths that their callers check.
''' </summary>
Public Class ToolAndHelpDialogTests

    Private Const LicencePort As String = "8581"
    Private Const UpdatePort As String = "8582"

    Private Shared ReadOnly UpdateDir As String = Path.Combine(Path.GetTempPath(), "zm-update-test")
    Private Shared _serversStarted As Boolean

    ''' <summary>
    ''' The program's My.Settings (a Friend class of the program), used late-bound.
    ''' </summary>
    Private Shared Function Settings() As Object
        Return GetType(MainForm).Assembly.GetType("ZMaestroApp.My.MySettings").GetProperty("Default").GetValue(Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Runs both stand-ins in this process and points the program's server settings at them.
    ''' </summary>
    Private Shared Sub UseServers()
        Settings()("Z_MaestroApp_gallanex_ProductActivation") = "http://127.0.0.1:" & LicencePort & "/ProductActivation.asmx"
        Settings()("UpdateUrl") = "http://127.0.0.1:" & UpdatePort & "/update.xml"
        If _serversStarted Then Exit Sub
        _serversStarted = True
        Directory.CreateDirectory(UpdateDir)
        File.WriteAllText(Path.Combine(UpdateDir, "update.xml"), "")
        For Each server In {New String() {"LicenceServer", LicencePort}, New String() {"UpdateServer", Path.Combine(UpdateDir, "update.xml"), UpdatePort}}
            Dim main As MethodInfo = Assembly.Load(server(0)).GetType(server(0) & ".Program").GetMethod("Main", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            Dim args As String() = server.Skip(1).ToArray()
            Dim t As New Threading.Thread(Sub() main.Invoke(Nothing, New Object() {args})) With {.IsBackground = True}
            t.Start()
        Next
        Threading.Thread.Sleep(500)
    End Sub

    Private Shared Function Find(ByVal dlg As Form, ByVal name As String) As Control
        Return dlg.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Click(ByVal dlg As Form, ByVal name As String)
        CType(Find(dlg, name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The main window, with a fresh project to which the track and the SoundFonts are added.
    ''' </summary>
    Private Shared Function WithTrack(ByVal t As Track, ByVal ParamArray soundFonts As String()) As MainForm
        Dim mf = TheMainForm()
        Dim p = mf.GetDefaultProject()
        p.Tracks.Add(t)
        p.SoundFonts.AddRange(soundFonts)
        mf.Project = p
        Return mf
    End Function

    ''' <summary>
    ''' Clicks the option button of the track in the main window's track headings, as laid out when
    ''' painted: 55 pixels right of the row's corner and 25 down.
    ''' </summary>
    Private Shared Sub ClickTrackOptions(ByVal mf As MainForm, ByVal t As Track)
        Dim th = CType(Member(mf, "trkHeading"), TrackHeadingView)
        Using b As New Bitmap(th.Width, th.Height), g As Graphics = Graphics.FromImage(b)
            Run(th, "OnPaint", New PaintEventArgs(g, th.ClientRectangle))
        End Using
        Run(th, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, t.Selection.Rect.X + 60, t.Selection.Rect.Y + 30, 0))
    End Sub

    ''' <summary>
    ''' Lets the dialog handle its messages (the server replies among them) until the condition
    ''' holds, for at most 10 seconds, answering message boxes.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        CountMessageBoxes(Sub() TestHelpers.WaitFor(condition))
        Return condition()
    End Function

    ''' <summary>
    ''' MainForm's preview synthesizer, opened without an audio device and with the General MIDI
    ''' SoundFont, as MainForm opens it when shown.
    ''' </summary>
    Private Shared Function PreviewSynth() As FluidSynthWrapper.Synthesizer
        Dim fsp = CType(GetType(MainForm).GetField("FluidSynthPlayBack", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(TheMainForm()), ZMaestro.Playback.LowLevel.FluidSynthSynthesizer)
        If Not fsp.Engaged Then
            fsp.UseAudioDriver = False
            fsp.Open()
            fsp.LoadSoundFont("/usr/share/sounds/sf2/TimGM6mb.sf2")
        End If
        Return fsp.Synthesizer
    End Function

    ''' <summary>
    ''' The loudest sample of the next tenth of a second the synthesizer renders.
    ''' </summary>
    Private Shared Function Loudness(ByVal synth As FluidSynthWrapper.Synthesizer) As Integer
        Dim buffer(2 * 4410 - 1) As Short
        synth.FillBuffer(buffer, 0, 4410)
        Return buffer.Max(Function(v) Math.Abs(CInt(v)))
    End Function

    ''' <summary>
    ''' The key goes to the licence server; the stand-in refuses it, the dialog shows the server's
    ''' error text and lets the user try again, and the program stays unlicensed (Lite).
    ''' </summary>
    <Fact>
    Public Sub ActivateFormShowsTheServersRefusal()
        UseServers()
        Using dlg As New ActivateForm
            Dim status As Control = Find(dlg, "lblStatus")
            ShowAndDo(dlg, Sub()
                         Find(dlg, "txtKey").Text = "ZM-1234-5678"
                         Click(dlg, "btnActivate")
                         Assert.True(WaitFor(Function() status.Text = "This product key could not be activated."), status.Text)
                         Assert.True(Find(dlg, "btnActivate").Enabled)
                         dlg.Close()
                     End Sub)
        End Using
        Assert.False(AssemblyDigest.DigestMatches())
        Assert.Equal(AssemblyDigest.DigestTypeEnum.One, AssemblyDigest.DigestType())
    End Sub

    ''' <summary>
    ''' No key: nothing is sent. A server that does not answer: the dialog says so. Neither
    ''' activates the program.
    ''' </summary>
    <Fact>
    Public Sub ActivateFormAsksForAKeyAndReportsAnUnreachableServer()
        UseServers()
        Settings()("Z_MaestroApp_gallanex_ProductActivation") = "http://127.0.0.1:8583/ProductActivation.asmx"
        Using dlg As New ActivateForm
            Dim status As Control = Find(dlg, "lblStatus")
            ShowAndDo(dlg, Sub()
                         Click(dlg, "btnActivate")
                         Assert.Equal("Please enter your product key.", status.Text)
                         Find(dlg, "txtKey").Text = "ZM-1234-5678"
                         Click(dlg, "btnActivate")
                         Assert.True(WaitFor(Function() status.Text.StartsWith("The activation server could not be reached.")), status.Text)
                         dlg.Close()
                     End Sub)
        End Using
        Assert.False(AssemblyDigest.DigestMatches())
    End Sub

    ''' <summary>
    ''' Showing the dialog asks the update server; a newer version raises UpdateReady with it, and
    ''' Install downloads the installer the server names into the temporary folder.
    ''' </summary>
    <Fact>
    Public Sub UpdatesFormFindsANewerVersionAndDownloadsIt()
        UseServers()
        File.WriteAllText(Path.Combine(UpdateDir, "update.xml"), "<Update><Version>99.1.0.0</Version><Url>http://127.0.0.1:" & UpdatePort & "/zm-setup-test.exe</Url></Update>")
        File.WriteAllText(Path.Combine(UpdateDir, "zm-setup-test.exe"), "installer")
        Dim installer As String = Path.Combine(Path.GetTempPath(), "zm-setup-test.exe")
        File.Delete(installer)
        Dim found As UpdatesForm.UpdateInformation = Nothing
        Dim handler As UpdatesForm.UpdateReadyEventHandler = Sub(info) found = info
        AddHandler UpdatesForm.UpdateReady, handler
        Try
            Using dlg As New UpdatesForm
                ShowAndDo(dlg, Sub()
                             Assert.True(WaitFor(Function() found IsNot Nothing))
                             Assert.Equal(New Version(99, 1, 0, 0), found.Version)
                             Assert.True(Find(dlg, "btnInstall").Enabled)
                             Click(dlg, "btnInstall")
                             Assert.True(WaitFor(Function() Find(dlg, "btnInstall").Enabled))
                             dlg.Close()
                         End Sub)
            End Using
        Finally
            RemoveHandler UpdatesForm.UpdateReady, handler
        End Try
        Assert.Equal("installer", File.ReadAllText(installer))
        File.Delete(installer)
    End Sub

    ''' <summary>
    ''' The program's own version, or no answer from the server, raises no UpdateReady and leaves
    ''' Install disabled.
    ''' </summary>
    <Fact>
    Public Sub UpdatesFormStaysQuietWhenUpToDateOrUnreachable()
        UseServers()
        File.WriteAllText(Path.Combine(UpdateDir, "update.xml"), "<Update><Version>" & GetType(MainForm).Assembly.GetName().Version.ToString() & "</Version><Url>http://127.0.0.1:" & UpdatePort & "/zm-setup-test.exe</Url></Update>")
        Dim raised As Boolean = False
        Dim handler As UpdatesForm.UpdateReadyEventHandler = Sub(info) raised = True
        AddHandler UpdatesForm.UpdateReady, handler
        Try
            For Each url In {"http://127.0.0.1:" & UpdatePort & "/update.xml", "http://127.0.0.1:8583/update.xml"}
                Settings()("UpdateUrl") = url
                Using dlg As New UpdatesForm
                    Dim status As Control = Find(dlg, "lblStatus")
                    ShowAndDo(dlg, Sub()
                                 Assert.True(WaitFor(Function() status.Text <> "Checking for updates..."))
                                 Assert.False(Find(dlg, "btnInstall").Enabled)
                                 dlg.Close()
                             End Sub)
                    Assert.StartsWith(If(url.Contains(UpdatePort), "Z-Maestro is up to date.", "Could not check for updates."), status.Text)
                End Using
            Next
        Finally
            RemoveHandler UpdatesForm.UpdateReady, handler
        End Try
        Assert.False(raised)
    End Sub

    ''' <summary>
    ''' H2: Tools › Options saves what the user set on both tabs and opens the MIDI input chosen;
    ''' opened again it shows the saved values, and Cancel saves nothing.
    ''' </summary>
    <Fact>
    Public Sub OptionsMenuSavesTheSettingsAndOpensTheMidiInput()
        Dim mf = TheMainForm()
        Dim s = Settings()
        Dim oldAuto As Boolean = s("AutoUpdateCheck"), oldMidi As String = s("MIDIInDevice"), oldColor As Double = s("UIColor")
        GalneRia.GraphiteStyle.GraphiteStyle.Provider = CType(s, GalneRia.GraphiteStyle.IUIColorProvider)
        Dim options = Sub() Run(mf, "OptionsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Try
            AnswerDialogs(options, Sub(dlg)
                                       CType(Find(dlg, "chkAutoUpdate"), CheckBox).Checked = Not oldAuto
                                       CType(Find(dlg, "cboMIDIIn"), ComboBox).SelectedItem = "MIDI In"
                                       CType(Find(dlg, "trkColor"), TrackBar).Value = 60
                                       Click(dlg, "btnOK")
                                   End Sub)
            Assert.Equal(Not oldAuto, s("AutoUpdateCheck"))
            Assert.Equal("MIDI In", s("MIDIInDevice"))
            Assert.Equal(0.6, CDbl(s("UIColor")), 6)
            Assert.Equal(0.6, GalneRia.GraphiteStyle.GraphiteStyle.Variation, 6)
            Assert.NotNull(mf.MidiIn)

            AnswerDialogs(options, Sub(dlg)
                                       Assert.Equal(Not oldAuto, CType(Find(dlg, "chkAutoUpdate"), CheckBox).Checked)
                                       Assert.Equal("MIDI In", CType(Find(dlg, "cboMIDIIn"), ComboBox).SelectedItem)
                                       CType(Find(dlg, "cboMIDIIn"), ComboBox).SelectedIndex = 0
                                       Click(dlg, "btnCancel")
                                   End Sub)
            Assert.Equal("MIDI In", s("MIDIInDevice"))
        Finally
            s("AutoUpdateCheck") = oldAuto
            s("MIDIInDevice") = oldMidi
            s("UIColor") = oldColor
            s.Save()
            mf.UpdateMidiIn()
        End Try
    End Sub

    ''' <summary>
    ''' I8: View › Spectrogram Colors: New copies the selected palette; OK keeps it under the name
    ''' the user typed, makes it the spectrogram's palette and saves the palettes, so that they load
    ''' again from the file. Cancel keeps nothing.
    ''' </summary>
    <Fact>
    Public Sub SpectrogramColorsMenuAddsAPaletteAndSavesIt()
        Dim mf = TheMainForm()
        Dim palettes As Type = GetType(MainForm).Assembly.GetType("ZMaestroApp.SpectrumPalettes")
        Dim list = Function() CType(palettes.GetProperty("SpectrumPalettes", Type.EmptyTypes).GetValue(Nothing, Nothing), IList).Cast(Of SpectrumPalette)()
        Dim file = CStr(palettes.GetProperty("PaletteFile", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing))
        Dim saved As Byte() = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Dim oldDefault As String = Settings()("DefaultSpectrumPalette")
        Dim count As Integer = list().Count
        Dim colors = Sub() Run(mf, "SpectrogramColorsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Try
            AnswerDialogs(colors, Sub(dlg)
                                      CType(Find(dlg, "lstPalettes"), ListBox).SelectedItem = "Fire"
                                      Click(dlg, "btnNew")
                                      Click(dlg, "btnCancel")
                                  End Sub)
            Assert.Equal(count, list().Count)

            AnswerDialogs(colors, Sub(dlg)
                                      CType(Find(dlg, "lstPalettes"), ListBox).SelectedItem = "Fire"
                                      Click(dlg, "btnNew")
                                      Find(dlg, "txtName").Text = "Embers"
                                      Click(dlg, "btnOK")
                                  End Sub)
            palettes.GetMethod("Init").Invoke(Nothing, Nothing)
            Dim embers = list().First(Function(p) p.Name = "Embers")
            Dim fire = list().First(Function(p) p.Name = "Fire")
            Assert.Equal(fire.Colors, embers.Colors)
            Assert.Equal(fire.Positions, embers.Positions)
            Assert.Equal("Embers", Settings()("DefaultSpectrumPalette"))
        Finally
            If saved Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, saved)
            Settings()("DefaultSpectrumPalette") = oldDefault
            CType(palettes.GetProperty("SpectrumPalettes", Type.EmptyTypes).GetValue(Nothing, Nothing), IList).Clear()
            palettes.GetMethod("Init").Invoke(Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' E6: the option button of an instrument track's heading opens the instrument chooser on the
    ''' track's instrument, in its group; OK gives the track the instrument, bank and SoundFont
    ''' chosen.
    ''' </summary>
    <Fact>
    Public Sub TrackOptionsChooseTheInstrument()
        Dim t As New MIDITrack With {.InstrumentCode = 40}
        Dim mf = WithTrack(t, "Strings.sf2")
        Dim shownGroup As String = Nothing
        AnswerDialogs(Sub() ClickTrackOptions(mf, t),
                      Sub(dlg)
                          shownGroup = CStr(CType(Find(dlg, "lstGroups"), ListBox).SelectedItem)
                          CType(Find(dlg, "lstInstruments"), ListBox).SelectedIndex = 1
                          CType(Find(dlg, "numBank"), NumericUpDown).Value = 8
                          CType(Find(dlg, "cmbSoundFont"), ComboBox).SelectedIndex = 1
                          Click(dlg, "btnOK")
                      End Sub)
        Assert.Equal(ZMaestro.Instruments.Instruments(40).GroupName, shownGroup)
        Assert.Equal(41, t.InstrumentCode)
        Assert.Equal(8, t.InstrumentBank)
        Assert.Equal("Strings.sf2", t.SoundFont)
    End Sub

    ''' <summary>
    ''' E8: the option button of an audio track's heading opens its live effects, offline ones not
    ''' offered; Add puts the chosen effect on the track and shows it in the property sheet, Remove
    ''' takes the selected one off.
    ''' </summary>
    <Fact>
    Public Sub TrackOptionsAddAndRemoveLiveEffects()
        Dim track As New AudioTrack With {.Name = "Vocals"}
        Dim mf = WithTrack(track)
        AnswerDialogs(Sub() ClickTrackOptions(mf, track),
                      Sub(dlg)
                          Dim cbo = CType(Find(dlg, "cboEffect"), ComboBox)
                          Assert.DoesNotContain("Normalize", cbo.Items.Cast(Of String))
                          cbo.SelectedItem = "Echo"
                          Click(dlg, "btnAdd")
                          cbo.SelectedItem = "Invert"
                          Click(dlg, "btnAdd")
                          Assert.Same(track.LiveEffects(1), CType(Find(dlg, "effectProps"), AudioEffectPropSheet).Effect)
                          CType(Find(dlg, "lstEffects"), ListBox).SelectedIndex = 0
                          Click(dlg, "btnRemove")
                          dlg.Close()
                      End Sub)
        Assert.IsType(Of Invert)(track.LiveEffects.Single())
    End Sub

    ''' <summary>
    ''' E7: the option button of a drum track's heading opens the drum kit dialog with the
    ''' project's SoundFonts; OK gives the track the kit, bank and SoundFont chosen, and Cancel
    ''' leaves it as it is.
    ''' </summary>
    <Fact>
    Public Sub TrackOptionsSetTheDrumKit()
        Dim track As New MIDIDrumTrack With {.Name = "Beat"}
        Dim mf = WithTrack(track, "Drums.sf2")
        AnswerDialogs(Sub() ClickTrackOptions(mf, track),
                      Sub(dlg)
                          Dim cbo = CType(Find(dlg, "cboSoundFont"), ComboBox)
                          Assert.Equal({"Default", "Drums.sf2"}, cbo.Items.Cast(Of String))
                          CType(Find(dlg, "numKit"), NumericUpDown).Value = 25
                          CType(Find(dlg, "numBank"), NumericUpDown).Value = 127
                          cbo.SelectedItem = "Drums.sf2"
                          Click(dlg, "btnOK")
                      End Sub)
        Assert.Equal(25, track.InstrumentCode)
        Assert.Equal(127, track.InstrumentBank)
        Assert.Equal("Drums.sf2", track.SoundFont)

        AnswerDialogs(Sub() ClickTrackOptions(mf, track),
                      Sub(dlg)
                          Assert.Equal(25D, CType(Find(dlg, "numKit"), NumericUpDown).Value)
                          CType(Find(dlg, "numKit"), NumericUpDown).Value = 0
                          CType(Find(dlg, "cboSoundFont"), ComboBox).SelectedIndex = 0
                          Click(dlg, "btnCancel")
                      End Sub)
        Assert.Equal(25, track.InstrumentCode)
        Assert.Equal("Drums.sf2", track.SoundFont)
    End Sub

    ''' <summary>
    ''' A key the keyboard reports sounds through MainForm's preview synthesizer until it is
    ''' released.
    ''' </summary>
    <Fact>
    Public Sub PianoFormSoundsThePressedKey()
        Dim synth = PreviewSynth()
        synth.Reset()
        Loudness(synth)
        Using dlg As New PianoForm
            ShowAndDo(dlg, Sub()
                         Dim piano = Find(dlg, "pnoMain")
                         Dim keyPressed = CType(GetType(Piano).GetField("PianoKeyPressedEvent", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(piano), [Delegate])
                         Assert.True(Loudness(synth) < 100)
                         keyPressed.DynamicInvoke(piano, New Piano.PianoKeyPressedEventArgs(60))
                         Assert.True(Loudness(synth) > 200)
                         keyPressed.DynamicInvoke(piano, New Piano.PianoKeyPressedEventArgs(-1))
                         dlg.Hide()
                     End Sub)
        End Using
        For i As Integer = 1 To 30
            Loudness(synth)
        Next
        Assert.True(Loudness(synth) < 100)
    End Sub

    ''' <summary>
    ''' There is a pad for each drum sound; holding one down plays its drum.
    ''' </summary>
    <Fact>
    Public Sub DrumSetFormPlaysThePad()
        Dim synth = PreviewSynth()
        synth.Reset()
        Loudness(synth)
        Using dlg As New DrumSetForm
            ShowAndDo(dlg, Sub()
                         Dim pads = Find(dlg, "flpPads").Controls.Cast(Of Control)()
                         Assert.Equal(ZMaestro.Instruments.Drums.Count, pads.Count)
                         Dim snare = pads.Single(Function(p) CInt(p.Tag) = 38)
                         Dim onMouse = Function(name As String) GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic)
                         Assert.True(Loudness(synth) < 100)
                         onMouse("OnMouseDown").Invoke(snare, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                         Assert.True(Loudness(synth) > 200)
                         onMouse("OnMouseUp").Invoke(snare, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                         dlg.Hide()
                     End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' New Project replaces MainForm's project and closes the start screen with OK; a recent
    ''' project that can no longer be opened is reported and the start screen stays open.
    ''' </summary>
    <Fact>
    Public Sub WelcomeFormStartsANewProjectAndStaysOpenWhenOpeningFails()
        Dim mf = TheMainForm()
        Dim s = Settings()
        Dim oldRecent = s("RecentDocuments")
        s("RecentDocuments") = New Specialized.StringCollection From {"/tmp/zm-missing-old.zmm", "/tmp/zm-missing-new.zmm"}
        Try
            Dim before = mf.Project
            Using dlg As New WelcomeForm
                Dim res = ShowAndDo(dlg, Sub()
                                       Dim lst = CType(Find(dlg, "lstRecent"), ListBox)
                                       Assert.Equal({"/tmp/zm-missing-new.zmm", "/tmp/zm-missing-old.zmm"}, lst.Items.Cast(Of String))
                                       lst.SelectedIndex = 0
                                       Assert.Equal(1, CountMessageBoxes(Sub() Click(dlg, "btnOpenRecent")))
                                       Assert.True(dlg.Visible)
                                       Assert.Same(before, mf.Project)
                                       Click(dlg, "btnNew")
                                   End Sub, mf)
                Assert.Equal(DialogResult.OK, res)
            End Using
            Assert.NotSame(before, mf.Project)
            Assert.Equal("New Project", mf.Project.Name)
        Finally
            s("RecentDocuments") = oldRecent
        End Try
    End Sub

    ''' <summary>
    ''' L4: Help › About shows the about box with the program's version, until OK.
    ''' </summary>
    <Fact>
    Public Sub AboutMenuShowsTheVersion()
        Dim shown As String = Nothing
        AnswerDialogs(Sub() Run(TheMainForm(), "AboutToolStripMenuItem_Click", Nothing, EventArgs.Empty),
                      Sub(dlg)
                          shown = Find(dlg, "lblVersion").Text
                          Click(dlg, "btnOK")
                      End Sub)
        Assert.Equal("Version " & GetType(MainForm).Assembly.GetName().Version.ToString(), shown)
    End Sub

End Class
