Imports ZMaestro.DOM

''' <summary>
''' The kit of a drum track: its program (kit number), bank and SoundFont. The caller saves the undo
''' point; OK writes the values to the track.
''' </summary>
Public Class DrumConfigForm

    Private _track As MIDIDrumTrack

    Public Property Track() As MIDIDrumTrack
        Get
            Return _track
        End Get
        Set(ByVal value As MIDIDrumTrack)
            _track = value
        End Set
    End Property

    Private Sub DrumConfigForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible OrElse _track Is Nothing Then Exit Sub
        Text = "Drum Kit - " & _track.Name
        numKit.Value = _track.InstrumentCode
        numBank.Value = Math.Max(numBank.Minimum, Math.Min(numBank.Maximum, _track.InstrumentBank))
        cboSoundFont.Items.Clear()
        cboSoundFont.Items.Add("Default")
        For Each sf As String In MainForm.Project.SoundFonts
            cboSoundFont.Items.Add(sf)
        Next
        cboSoundFont.SelectedIndex = Math.Max(0, cboSoundFont.Items.IndexOf(If(_track.SoundFont, "")))
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _track.InstrumentCode = CByte(numKit.Value)
        _track.InstrumentBank = CInt(numBank.Value)
        _track.SoundFont = If(cboSoundFont.SelectedIndex > 0, CStr(cboSoundFont.SelectedItem), Nothing)
    End Sub

End Class
