''' <summary>
''' Shows a part's name, place and length, and edits its name and, for an audio part, whether it
''' plays at its recorded speed (one-shot) or follows the project's tempo. OK writes them back; the
''' callers disable OK for a read-only project.
''' </summary>
Public Class PartPropertiesForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Private _part As ZMaestro.DOM.Part

    Public Property Part() As ZMaestro.DOM.Part
        Get
            Return _part
        End Get
        Set(ByVal value As ZMaestro.DOM.Part)
            _part = value
        End Set
    End Property

    ''' <summary>
    ''' The dialog is reused, so the fields are filled from the part each time it is shown.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Visible AndAlso _part IsNot Nothing Then
            txtName.Text = _part.Name
            lblType.Text = _part.Type.ToString
            lblStart.Text = _part.Start.ToString("0.###")
            lblLength.Text = _part.Length.ToString("0.###")
            lblRepeats.Text = _part.Repeats.ToString("0.###")
            chkOneShot.Visible = _part.Type = ZMaestro.DOM.TrackPartType.Audio
            If chkOneShot.Visible Then chkOneShot.Checked = CType(_part, ZMaestro.DOM.AudioPart).OneShot
            txtName.Focus()
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _part.Name = txtName.Text
        If _part.Type = ZMaestro.DOM.TrackPartType.Audio Then
            Dim ap As ZMaestro.DOM.AudioPart = CType(_part, ZMaestro.DOM.AudioPart)
            If ap.OneShot <> chkOneShot.Checked Then
                ap.OneShot = chkOneShot.Checked
                ' A part that now follows the tempo is stretched to it (nothing happens when the
                ' tempos already agree).
                ap.ReRenderAudio()
            End If
        End If
    End Sub
End Class
