Imports System.Drawing.Drawing2D

''' <summary>
''' Edits the spectrogram palettes (SpectrumPalettes) on copies. OK keeps the edits, makes the
''' selected palette the one the spectrogram uses, saves the palettes and redraws the spectrogram.
''' </summary>
Public Class SpectrumColorsForm

    ''' <summary>
    ''' _names and _blends are parallel lists whose indices match the items of lstPalettes. Edits
    ''' change only these lists, and btnOK writes them back.
    ''' </summary>
    Private _names As New List(Of String)
    Private _blends As New List(Of ColorBlend)

    Private Sub SpectrumColorsForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The lists are rebuilt each time the form is shown, so edits left by a dialog closed
        ' without OK are dropped.
        If Not Visible Then Exit Sub
        _names.Clear()
        _blends.Clear()
        lstPalettes.Items.Clear()
        For Each p In SpectrumPalettes.SpectrumPalettes
            _names.Add(p.Name)
            _blends.Add(p.ToColorBlend())
            lstPalettes.Items.Add(p.Name)
        Next
        ' The default palette is selected. If its name is not in the list, IndexOf gives -1 and
        ' the first palette is selected.
        lstPalettes.SelectedIndex = Math.Max(0, _names.IndexOf(My.Settings.DefaultSpectrumPalette))
    End Sub

    Private Sub lstPalettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPalettes.SelectedIndexChanged
        Dim i As Integer = lstPalettes.SelectedIndex
        ' Delete is disabled while only one palette is left, so Delete can't empty the list.
        btnDelete.Enabled = i >= 0 AndAlso _names.Count > 1
        btnColor.Enabled = i >= 0
        txtName.Enabled = i >= 0
        If i < 0 Then Exit Sub
        txtName.Text = _names(i)
        grdEditor.SelectedIndex = 0
        grdEditor.Blend = _blends(i)
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Dim i As Integer = lstPalettes.SelectedIndex
        ' The test matters when SelectedIndexChanged fills txtName: the text already matches, so
        ' the list item is not rewritten.
        If i < 0 OrElse _names(i) = txtName.Text Then Exit Sub
        _names(i) = txtName.Text
        lstPalettes.Items(i) = txtName.Text
    End Sub

    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        Dim b As ColorBlend = grdEditor.Blend
        ' grdEditor.SelectedIndex is the colour stop being edited. It is reset to stop 0 on each
        ' palette change.
        cdColor.Color = b.Colors(grdEditor.SelectedIndex)
        If cdColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            b.Colors(grdEditor.SelectedIndex) = cdColor.Color
            grdEditor.FastRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Adds a copy of the selected palette.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' The new palette starts from the selected blend, or from the first palette when nothing
        ' is selected.
        Dim source As New SpectrumPalette("New Palette", _blends(Math.Max(0, lstPalettes.SelectedIndex)))
        _names.Add(source.Name)
        _blends.Add(source.ToColorBlend())
        lstPalettes.Items.Add(source.Name)
        lstPalettes.SelectedIndex = lstPalettes.Items.Count - 1
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Integer = lstPalettes.SelectedIndex
        _names.RemoveAt(i)
        _blends.RemoveAt(i)
        lstPalettes.Items.RemoveAt(i)
        ' The item now at the same index is selected, or the last one if the removed item was
        ' last. Example: with 3 palettes, deleting index 2 gives Min(2, 1) = 1.
        lstPalettes.SelectedIndex = Math.Min(i, _names.Count - 1)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The shared list is replaced in list order, and the default becomes the selected
        ' palette's name.
        SpectrumPalettes.SpectrumPalettes.Clear()
        For i As Integer = 0 To _names.Count - 1
            SpectrumPalettes.SpectrumPalettes.Add(New SpectrumPalette(_names(i), _blends(i)))
        Next
        My.Settings.DefaultSpectrumPalette = _names(lstPalettes.SelectedIndex)
        SpectrumPalettes.SavePalettes()
        ' The spectrogram is redrawn only when the owner is MainForm.
        If TypeOf Owner Is MainForm Then CType(Owner, MainForm).audEditor.audEdit.RefreshBitmaps()
    End Sub

End Class
