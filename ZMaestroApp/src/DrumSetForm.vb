Imports ZMaestro.DOM

''' <summary>
''' Drum pads, one per drum sound. A pad held with the mouse sounds through the preview synthesizer
''' on the percussion channel, with the kit of the first selected drum track when one is selected.
''' </summary>
Public Class DrumSetForm

    Private Const Channel As Integer = 9

    Private Sub DrumSetForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Each d In ZMaestro.Instruments.Drums
            Dim pad As New GalneRia.GraphiteStyle.GraphiteButton()
            pad.Size = New Size(100, 40)
            pad.Text = d.Value
            pad.Tag = d.Key
            AddHandler pad.MouseDown, AddressOf Pad_MouseDown
            AddHandler pad.MouseUp, AddressOf Pad_MouseUp
            flpPads.Controls.Add(pad)
        Next
    End Sub

    Private Sub Pad_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> Windows.Forms.MouseButtons.Left OrElse Not MainForm.FluidSynthPlayBack.Engaged Then Exit Sub
        Dim synth As FluidSynthWrapper.Synthesizer = MainForm.FluidSynthPlayBack.Synthesizer
        For Each t As Track In MainForm.Project.Tracks
            If t.Selection.IsSelected AndAlso t.Type = TrackPartType.MIDIDrum Then
                Dim dt As MIDIDrumTrack = CType(t, MIDIDrumTrack)
                synth.ProgChange(Channel, dt.InstrumentCode, dt.InstrumentBank, MainForm.Project.SoundFonts.IndexOf(dt.SoundFont) + 1)
                Exit For
            End If
        Next
        synth.NoteOn(Channel, CInt(CType(sender, Control).Tag), 100)
    End Sub

    Private Sub Pad_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If MainForm.FluidSynthPlayBack.Engaged Then MainForm.FluidSynthPlayBack.Synthesizer.NoteOff(Channel, CInt(CType(sender, Control).Tag))
    End Sub

    ''' <summary>
    ''' Closing the window only hides it.
    ''' </summary>
    Private Sub DrumSetForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
            MainForm.DrumSetToolStripMenuItem.Checked = False
        End If
    End Sub

End Class
