''' <summary>
''' Shown on its own thread while the program loads (see My.MyApplication); MainForm closes it
''' through My.Application.CloseSplash once it is shown.
''' </summary>
Public NotInheritable Class SplashScreen

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If BackgroundImage IsNot Nothing Then ClientSize = BackgroundImage.Size
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
    End Sub

End Class
