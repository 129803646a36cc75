Imports System.Drawing.Drawing2D

''' <summary>
''' The user settings: general options on the first tab, the input devices on the second. They are
''' read each time the dialog opens and saved on OK.
''' </summary>
Public Class OptionsForm

    Private Sub OptionsForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        ' The pages take the form's shade, on which the Graphite text colour reads.
        For Each page As TabPage In TabControl1.TabPages
            page.BackColor = BackColor
        Next
        With My.Settings
            chkAutoUpdate.Checked = .AutoUpdateCheck
            chkDoubleClick.Checked = .DoubleClickCreate
            chkProjectProps.Checked = .ShowProjectProps
            chkPartProps.Checked = .ShowPartProps
            chkPreview.Checked = .InstrumentSelectPreview
            chkCUDA.Checked = .AllowCUDA
            lblCUDA.Text = My.Resources.CUDA
            numUndos.Value = Math.Max(numUndos.Minimum, Math.Min(numUndos.Maximum, .MaxUndos))
            cboQuality.SelectedItem = .SpectrumQuality.ToString()
            trkColor.Value = CInt(Math.Max(0, Math.Min(100, .UIColor * 100)))

            cboMIDIIn.Items.Clear()
            cboMIDIIn.Items.Add("None")
            For i As Integer = 0 To ZAudio.Midi.MidiIn.NumberOfDevices - 1
                cboMIDIIn.Items.Add(ZAudio.Midi.MidiIn.DeviceInfo(i).ProductName)
            Next
            cboMIDIIn.SelectedIndex = Math.Max(0, cboMIDIIn.Items.IndexOf(.MIDIInDevice))
            ' Recording always uses the default input device; Guid.Empty stands for it.
            cboAudioIn.SelectedIndex = 0
        End With
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With My.Settings
            .AutoUpdateCheck = chkAutoUpdate.Checked
            .DoubleClickCreate = chkDoubleClick.Checked
            .ShowProjectProps = chkProjectProps.Checked
            .ShowPartProps = chkPartProps.Checked
            .InstrumentSelectPreview = chkPreview.Checked
            .AllowCUDA = chkCUDA.Checked
            .MaxUndos = numUndos.Value
            .SpectrumQuality = CType([Enum].Parse(GetType(InterpolationMode), CStr(cboQuality.SelectedItem)), InterpolationMode)
            .MIDIInDevice = If(cboMIDIIn.SelectedIndex > 0, CStr(cboMIDIIn.SelectedItem), "")
            .AudioInDevice = Guid.Empty
            .UIColor = trkColor.Value / 100
        End With
        ZFFT.FFTFactory.AllowCUDA = My.Settings.AllowCUDA
        ZMaestro.Core.UndoRedo.MaxUndos = CInt(My.Settings.MaxUndos)
        ' Repaints every Graphite control in the new shade.
        GalneRia.GraphiteStyle.GraphiteStyle.Variation = My.Settings.UIColor
        My.Settings.Save()
    End Sub

End Class
