''' <summary>
''' Chooses an instrument: a SoundFont of the project (or the default one), a bank, and a program
''' picked by group from the General MIDI instrument list. Where the preview setting is on and
''' the dialog belongs to the main window, each choice plays a short note through the main
''' window's synthesizer.
''' </summary>
Public Class InstrumentSelector
    Inherits UserControl

    Private Const PreviewChannel As Integer = 1
    Private Const PreviewKey As Integer = 60

    Private ReadOnly _soundFontList As New Specialized.StringCollection
    Private _soundFont As String
    Private _code As Byte
    Private _filling As Boolean
    Private _previewSynth As ZMaestro.Playback.LowLevel.FluidSynthSynthesizer

    ''' <summary>
    ''' The SoundFonts to choose from (the project's); fill it before setting SoundFont.
    ''' </summary>
    Public ReadOnly Property SoundFontList() As Specialized.StringCollection
        Get
            Return _soundFontList
        End Get
    End Property

    ''' <summary>
    ''' The chosen SoundFont, one of SoundFontList; Nothing for the default SoundFont.
    ''' </summary>
    Public Property SoundFont() As String
        Get
            Return _soundFont
        End Get
        Set(ByVal value As String)
            _soundFont = If(_soundFontList.Contains(value), value, Nothing)
            FillSoundFonts()
        End Set
    End Property

    Public Property Bank() As Integer
        Get
            Return CInt(numBank.Value)
        End Get
        Set(ByVal value As Integer)
            _filling = True
            numBank.Value = Math.Max(numBank.Minimum, Math.Min(numBank.Maximum, value))
            _filling = False
        End Set
    End Property

    ''' <summary>
    ''' The MIDI program of the chosen instrument.
    ''' </summary>
    Public Property Code() As Byte
        Get
            Return _code
        End Get
        Set(ByVal value As Byte)
            _code = value
            SelectCode()
        End Set
    End Property

    Private Sub FillSoundFonts()
        _filling = True
        cmbSoundFont.Items.Clear()
        cmbSoundFont.Items.Add("(Default SoundFont)")
        For Each sf As String In _soundFontList
            cmbSoundFont.Items.Add(IO.Path.GetFileNameWithoutExtension(sf))
        Next
        cmbSoundFont.SelectedIndex = _soundFontList.IndexOf(_soundFont) + 1
        _filling = False
    End Sub

    ''' <summary>
    ''' Shows the group of the current program and selects the program in it.
    ''' </summary>
    Private Sub SelectCode()
        _filling = True
        If lstGroups.Items.Count = 0 Then
            For Each g As String In ZMaestro.Instruments.Groups
                lstGroups.Items.Add(g)
            Next
        End If
        Dim ins As ZMaestro.Instrument = Nothing
        If ZMaestro.Instruments.Instruments.TryGetValue(_code, ins) Then
            lstGroups.SelectedItem = ins.GroupName
            FillInstruments()
            lstInstruments.SelectedItem = ins
        End If
        _filling = False
    End Sub

    Private Sub FillInstruments()
        lstInstruments.Items.Clear()
        For Each ins As ZMaestro.Instrument In ZMaestro.Instruments.Instruments.Values
            If ins.GroupName = CStr(lstGroups.SelectedItem) Then lstInstruments.Items.Add(ins)
        Next
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If cmbSoundFont.Items.Count = 0 Then FillSoundFonts()
        If lstGroups.Items.Count = 0 Then SelectCode()
        chkPreview.Checked = My.Settings.InstrumentSelectPreview
    End Sub

    Private Sub lstGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstGroups.SelectedIndexChanged
        If _filling Then Return
        FillInstruments()
    End Sub

    Private Sub lstInstruments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInstruments.SelectedIndexChanged
        If _filling OrElse lstInstruments.SelectedItem Is Nothing Then Return
        _code = CType(lstInstruments.SelectedItem, ZMaestro.Instrument).MIDICode
        Preview()
    End Sub

    Private Sub cmbSoundFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSoundFont.SelectedIndexChanged
        If _filling Then Return
        _soundFont = If(cmbSoundFont.SelectedIndex <= 0, Nothing, _soundFontList(cmbSoundFont.SelectedIndex - 1))
        Preview()
    End Sub

    Private Sub numBank_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numBank.ValueChanged
        If _filling Then Return
        Preview()
    End Sub

    Private Sub chkPreview_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPreview.CheckedChanged
        My.Settings.InstrumentSelectPreview = chkPreview.Checked
    End Sub

    ''' <summary>
    ''' Plays middle C for half a second with the chosen instrument, the way notes from the MIDI
    ''' input are previewed.
    ''' </summary>
    Private Sub Preview()
        If Not chkPreview.Checked OrElse FindForm() Is Nothing Then Return
        Dim main As MainForm = TryCast(FindForm().Owner, MainForm)
        If main Is Nothing OrElse Not main.FluidSynthPlayBack.Engaged Then Return
        StopPreview()
        _previewSynth = main.FluidSynthPlayBack
        _previewSynth.Synthesizer.ProgChange(PreviewChannel, _code, Bank, _soundFontList.IndexOf(_soundFont) + 1)
        _previewSynth.Synthesizer.NoteOn(PreviewChannel, PreviewKey, 100)
        tmrPreview.Start()
    End Sub

    Private Sub StopPreview()
        tmrPreview.Stop()
        If _previewSynth IsNot Nothing AndAlso _previewSynth.Engaged Then _previewSynth.Synthesizer.NoteOff(PreviewChannel, PreviewKey)
        _previewSynth = Nothing
    End Sub

    Private Sub tmrPreview_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPreview.Tick
        StopPreview()
    End Sub
End Class
