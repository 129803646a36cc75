''' <summary>
''' Shows and edits the project's name, author, comments, tempo and key. OK writes them back into
''' the project; the callers disable OK for a read-only project.
''' </summary>
Public Class ProjectPropertiesForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Private _project As ZMaestro.DOM.Project
    Private _filename As String = ""

    Public Property Project() As ZMaestro.DOM.Project
        Get
            Return _project
        End Get
        Set(ByVal value As ZMaestro.DOM.Project)
            _project = value
        End Set
    End Property

    ''' <summary>
    ''' The file the project was last saved to; empty for a project never saved.
    ''' </summary>
    Public Property Filename() As String
        Get
            Return _filename
        End Get
        Set(ByVal value As String)
            _filename = value
        End Set
    End Property

    ''' <summary>
    ''' The dialog is reused, so the fields are filled from the project each time it is shown.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Visible AndAlso _project IsNot Nothing Then
            txtName.Text = _project.Name
            txtAuthor.Text = _project.Author
            txtComments.Text = _project.Comments
            numTempo.Value = Math.Max(numTempo.Minimum, Math.Min(numTempo.Maximum, _project.Tempo))
            If cmbKey.Items.Count = 0 Then
                For Each k As String In [Enum].GetNames(GetType(ZMaestro.DOM.Key))
                    cmbKey.Items.Add(k.Replace("Sharp", "#"))
                Next
            End If
            cmbKey.SelectedIndex = CInt(_project.Key)
            lblFile.Text = If(String.IsNullOrEmpty(_filename), "(not saved yet)", _filename)
            txtName.Focus()
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtName.Text.Trim = String.Empty Then
            MessageBox.Show("Please enter a name for the project.", "Project Properties", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtName.Focus()
            Return
        End If
        _project.Name = txtName.Text.Trim
        _project.Author = txtAuthor.Text
        _project.Comments = txtComments.Text
        _project.Tempo = CInt(numTempo.Value)
        _project.Key = CType(cmbKey.SelectedIndex, ZMaestro.DOM.Key)
        DialogResult = DialogResult.OK
    End Sub
End Class
