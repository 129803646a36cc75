Imports ZMaestro.Codecs

''' <summary>
''' Chooses a track of an audio CD. The CD drives and their tracks come from CDDrive; a track is
''' read from the drive as WAV data (44.1 kHz, 16-bit stereo).
''' </summary>
Public Class CDImportForm

    Private _tracks As New List(Of CDTrack)

    ''' <summary>
    ''' The number of the chosen track on its CD.
    ''' </summary>
    Public ReadOnly Property TrackNumber() As Integer
        Get
            Return _tracks(lstTracks.SelectedIndex).Number
        End Get
    End Property

    ''' <summary>
    ''' Opens the chosen track for reading.
    ''' </summary>
    Public Function GetAudioStream() As AudioStream
        Return New WAV.WaveStream(CDDrive.OpenTrack(CStr(cboDrive.SelectedItem), TrackNumber))
    End Function

    Private Sub CDImportForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        cboDrive.Items.Clear()
        cboDrive.Items.AddRange(CDDrive.GetDrives())
        If cboDrive.Items.Count > 0 Then
            cboDrive.SelectedIndex = 0
        Else
            lstTracks.Items.Clear()
            lblStatus.Text = "No CD drive was found."
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub cboDrive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrive.SelectedIndexChanged
        lstTracks.Items.Clear()
        _tracks.Clear()
        Try
            _tracks.AddRange(CDDrive.ReadTracks(CStr(cboDrive.SelectedItem)))
            For Each t In _tracks
                lstTracks.Items.Add(String.Format("Track {0}  ({1}:{2:00})", t.Number, t.Sectors \ 75 \ 60, t.Sectors \ 75 Mod 60))
            Next
            lblStatus.Text = If(_tracks.Count = 0, "The CD has no audio tracks.", "")
        Catch ex As Exception
            lblStatus.Text = "Insert an audio CD. " & ex.Message
        End Try
        If lstTracks.Items.Count > 0 Then lstTracks.SelectedIndex = 0
        btnOK.Enabled = lstTracks.Items.Count > 0
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        CDImportForm_VisibleChanged(Me, EventArgs.Empty)
    End Sub

End Class
