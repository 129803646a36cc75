''' <summary>
''' Sends the product key to the licence server and keeps the signed activation it returns. The
''' server's error text is shown when it refuses.
''' </summary>
Public Class ActivateForm

    Private WithEvents _service As gallanex.ProductActivation

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        If txtKey.Text.Trim() = "" Then
            lblStatus.Text = "Please enter your product key."
            Exit Sub
        End If
        btnActivate.Enabled = False
        txtKey.Enabled = False
        lblStatus.Text = "Contacting the activation server..."
        Try
            _service = New gallanex.ProductActivation()
            _service.ActivateProductAsync("Z-Maestro", My.Application.Info.Version.ToString(), txtKey.Text.Trim(), AssemblyDigest.ComputerInfo())
        Catch ex As Exception
            ShowFailure("The activation server could not be reached. " & ex.Message)
        End Try
    End Sub

    Private Sub _service_ActivateProductCompleted(ByVal sender As Object, ByVal e As gallanex.ActivateProductCompletedEventArgs) Handles _service.ActivateProductCompleted
        If IsDisposed Then Exit Sub
        If e.Error IsNot Nothing Then
            ShowFailure("The activation server could not be reached. " & e.Error.Message)
        ElseIf e.Result.ActivationSuccessful AndAlso e.Result.SignedMsg IsNot Nothing Then
            AssemblyDigest.StoreActivation(e.Result.SignedMsg)
            MessageBox.Show(Me, "Z-Maestro has been activated. Restart Z-Maestro to use the Pro edition.", "Activated", MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Else
            ShowFailure(If(String.IsNullOrEmpty(e.Result.Error), "The product key could not be activated.", e.Result.Error))
        End If
    End Sub

    ''' <summary>
    ''' Shown by /activate, the form is not modal, so its DialogResult alone would not close it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub ShowFailure(ByVal message As String)
        lblStatus.Text = message
        btnActivate.Enabled = True
        txtKey.Enabled = True
    End Sub

End Class
