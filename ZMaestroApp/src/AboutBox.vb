''' <summary>
''' Version, credits and licence texts.
''' </summary>
Public NotInheritable Class AboutBox

    ''' <summary>
    ''' Fills the version label and the credits box each time the form loads.
    ''' </summary>
    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
        ' The credits, licence and LGPL texts are joined with a blank line between each.
        txtCredits.Text = My.Resources.Credits & vbNewLine & vbNewLine & My.Resources.License & vbNewLine & vbNewLine & My.Resources.LGPL
    End Sub

End Class
