Imports System.Net

''' <summary>
''' Asks the update server (the UpdateUrl setting) for the newest version. Its reply reads
''' &lt;Update&gt;&lt;Version&gt;2.0.0.0&lt;/Version&gt;&lt;Url&gt;…installer…&lt;/Url&gt;&lt;/Update&gt;.
''' A version newer than this program's raises UpdateReady; InstallUpdate downloads the installer
''' it names and starts it.
''' </summary>
Public Class UpdatesForm

    Public Class UpdateInformation
        Private _version As Version
        Private _url As String

        Public Sub New(ByVal version As Version, ByVal url As String)
            _version = version
            _url = url
        End Sub

        Public ReadOnly Property Version() As Version
            Get
                Return _version
            End Get
        End Property

        ''' <summary>
        ''' Where the installer of this version is downloaded from.
        ''' </summary>
        Public ReadOnly Property Url() As String
            Get
                Return _url
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised on the thread that started the check when a newer version is found.
    ''' </summary>
    Public Shared Event UpdateReady(ByVal info As UpdateInformation)

    Private WithEvents _check As New WebClient()
    Private WithEvents _download As New WebClient()
    Private _update As UpdateInformation
    Private _installerFile As String

    ''' <summary>
    ''' Starts asking the update server in the background, unless a check is running.
    ''' </summary>
    Public Sub StartCheck()
        If _check.IsBusy Then Exit Sub
        lblStatus.Text = "Checking for updates..."
        btnInstall.Enabled = False
        _check.DownloadStringAsync(New Uri(My.Settings.UpdateUrl))
    End Sub

    Private Sub _check_DownloadStringCompleted(ByVal sender As Object, ByVal e As DownloadStringCompletedEventArgs) Handles _check.DownloadStringCompleted
        Try
            If e.Error IsNot Nothing Then Throw e.Error
            Dim doc As New Xml.XmlDocument()
            doc.LoadXml(e.Result)
            Dim info As New UpdateInformation(New Version(doc.SelectSingleNode("/Update/Version").InnerText.Trim()), doc.SelectSingleNode("/Update/Url").InnerText.Trim())
            If info.Version > My.Application.Info.Version Then
                _update = info
                lblStatus.Text = "Z-Maestro " & info.Version.ToString() & " is available."
                btnInstall.Enabled = True
                RaiseEvent UpdateReady(info)
            Else
                lblStatus.Text = "Z-Maestro is up to date."
            End If
        Catch ex As Exception
            lblStatus.Text = "Could not check for updates. " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the installer of the update found last into the temporary folder and starts it.
    ''' </summary>
    Public Sub InstallUpdate()
        If _update Is Nothing OrElse _download.IsBusy Then Exit Sub
        _installerFile = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetFileName(New Uri(_update.Url).LocalPath))
        lblStatus.Text = "Downloading Z-Maestro " & _update.Version.ToString() & "..."
        btnInstall.Enabled = False
        _download.DownloadFileAsync(New Uri(_update.Url), _installerFile)
    End Sub

    Private Sub _download_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles _download.DownloadFileCompleted
        btnInstall.Enabled = True
        Try
            If e.Error IsNot Nothing Then Throw e.Error
            lblStatus.Text = "Starting the installer..."
            Process.Start(New ProcessStartInfo(_installerFile) With {.UseShellExecute = True})
        Catch ex As Exception
            lblStatus.Text = "The update could not be installed. " & ex.Message
            MessageBox.Show("The update could not be installed. " & ex.Message, "Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UpdatesForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then StartCheck()
    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        InstallUpdate()
    End Sub

End Class
