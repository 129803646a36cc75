Imports ZMaestro.DOM

''' <summary>
''' On-screen keyboard. A key held with the mouse sounds through the preview synthesizer with the
''' instrument of the first selected MIDI track, or a piano when none is selected.
''' </summary>
Public Class PianoForm

    Private Const Channel As Integer = 1
    Private _key As Integer = -1

    Private Sub pnoContainer_PianoKeyPressed(ByVal sender As Object, ByVal e As Piano.PianoKeyPressedEventArgs) Handles pnoContainer.PianoKeyPressed
        If Not MainForm.FluidSynthPlayBack.Engaged Then Exit Sub
        Dim synth As FluidSynthWrapper.Synthesizer = MainForm.FluidSynthPlayBack.Synthesizer
        If _key >= 0 Then synth.NoteOff(Channel, _key)
        _key = e.NoteNumber
        If _key < 0 Then Exit Sub
        synth.ProgChange(Channel, 0)
        For Each t As Track In MainForm.Project.Tracks
            If t.Selection.IsSelected AndAlso t.Type = TrackPartType.MIDI Then
                Dim mt As MIDITrack = CType(t, MIDITrack)
                synth.ProgChange(Channel, mt.InstrumentCode, mt.InstrumentBank, MainForm.Project.SoundFonts.IndexOf(mt.SoundFont) + 1)
                Exit For
            End If
        Next
        synth.NoteOn(Channel, _key, 100)
    End Sub

    ''' <summary>
    ''' Closing the window only hides it; when the main window closes, whether it was open is kept
    ''' for the next start.
    ''' </summary>
    Private Sub PianoForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
            MainForm.PianoToolStripMenuItem.Checked = False
        ElseIf e.CloseReason = CloseReason.FormOwnerClosing Then
            My.Settings.ShowPiano = Visible
        End If
    End Sub

End Class
