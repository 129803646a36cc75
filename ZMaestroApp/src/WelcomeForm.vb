''' <summary>
''' The start screen: a new project, a project to open (recent ones listed), or a MIDI file, audio
''' file or CD track to import. Each choice runs on the owning MainForm; the dialog closes with OK
''' once it has replaced the project, and stays open when the choice was cancelled or failed.
''' </summary>
Public Class WelcomeForm

    Private ReadOnly Property Main() As MainForm
        Get
            Return CType(Owner, MainForm)
        End Get
    End Property

    Private Sub WelcomeForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        btnImportCD.Enabled = AssemblyDigest.DigestMatches()
        lstRecent.Items.Clear()
        If My.Settings.RecentDocuments IsNot Nothing Then
            ' The newest is last in the setting and first here.
            For Each f As String In My.Settings.RecentDocuments
                lstRecent.Items.Insert(0, f)
            Next
        End If
        btnOpenRecent.Enabled = False
    End Sub

    Private Sub Done(ByVal replaced As Boolean)
        If replaced Then DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Main.Project = Main.GetDefaultProject()
        Done(True)
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Done(Main.Open(Me))
    End Sub

    Private Sub btnImportMIDI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportMIDI.Click
        Done(Main.ImportMIDIProject(Me))
    End Sub

    Private Sub btnImportAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportAudio.Click
        Done(Main.ImportAudioProject(Me))
    End Sub

    Private Sub btnImportCD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportCD.Click
        Done(Main.ImportAudioCDProject(Me))
    End Sub

    Private Sub lstRecent_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRecent.SelectedIndexChanged
        btnOpenRecent.Enabled = lstRecent.SelectedIndex >= 0
    End Sub

    Private Sub btnOpenRecent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenRecent.Click, lstRecent.DoubleClick
        If lstRecent.SelectedIndex >= 0 Then Done(Main.Open(CStr(lstRecent.SelectedItem), Me))
    End Sub

End Class
