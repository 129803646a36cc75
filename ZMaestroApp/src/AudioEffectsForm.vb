Imports ZMaestro.AudioEffects
Imports ZMaestro.DOM

''' <summary>
''' The live effects of an audio track, applied in list order on playback and export: add, remove
''' and edit them. The caller saves the undo point; edits go to the track at once.
''' </summary>
Public Class AudioEffectsForm

    Private _track As AudioTrack
    Private _liveEffects As New List(Of AudioEffectInfo)

    Public Property Track() As AudioTrack
        Get
            Return _track
        End Get
        Set(ByVal value As AudioTrack)
            _track = value
        End Set
    End Property

    Private Sub AudioEffectsForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The property sheet lets go of the effect, whose event would otherwise tie the sheet to the
        ' project that undo snapshots serialize.
        If Not Visible Then effectProps.Effect = Nothing
        If Not Visible OrElse _track Is Nothing Then Exit Sub
        Text = "Audio Effects - " & _track.Name
        _liveEffects.Clear()
        cboEffect.Items.Clear()
        For Each info In AudioEffectManager.Effects
            If info.IsLive Then
                _liveEffects.Add(info)
                cboEffect.Items.Add(info.Name)
            End If
        Next
        If cboEffect.Items.Count > 0 Then cboEffect.SelectedIndex = 0
        FillList(0)
    End Sub

    Private Function InfoOf(ByVal effect As AudioEffect) As AudioEffectInfo
        Return _liveEffects.Find(Function(i) i.Type Is effect.GetType())
    End Function

    Private Sub FillList(ByVal selected As Integer)
        lstEffects.Items.Clear()
        For Each effect In _track.LiveEffects
            lstEffects.Items.Add(InfoOf(effect).Name)
        Next
        lstEffects.SelectedIndex = Math.Min(selected, lstEffects.Items.Count - 1)
        If lstEffects.SelectedIndex < 0 Then lstEffects_SelectedIndexChanged(lstEffects, EventArgs.Empty)
    End Sub

    Private Sub lstEffects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstEffects.SelectedIndexChanged
        Dim i As Integer = lstEffects.SelectedIndex
        btnRemove.Enabled = i >= 0
        If i >= 0 Then
            effectProps.Effect = _track.LiveEffects(i)
            effectProps.Description = InfoOf(_track.LiveEffects(i)).Description
        Else
            effectProps.Effect = Nothing
            effectProps.Description = ""
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If cboEffect.SelectedIndex < 0 Then Exit Sub
        _track.LiveEffects.Add(CType(Activator.CreateInstance(_liveEffects(cboEffect.SelectedIndex).Type), LiveAudioEffect))
        FillList(_track.LiveEffects.Count - 1)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim i As Integer = lstEffects.SelectedIndex
        _track.LiveEffects.RemoveAt(i)
        FillList(i)
    End Sub

End Class
