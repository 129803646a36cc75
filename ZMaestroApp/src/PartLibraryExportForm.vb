''' <summary>
''' Saves a copy of a part, with its name, author, comments, key, categories and (for an
''' instrument part) its default instrument, as a part library in the user's part folder.
''' </summary>
Public Class PartLibraryExportForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Private _part As ZMaestro.DOM.Part
    Private _defaultInstrument As Byte

    Public Property Part() As ZMaestro.DOM.Part
        Get
            Return _part
        End Get
        Set(ByVal value As ZMaestro.DOM.Part)
            _part = value
        End Set
    End Property

    ''' <summary>
    ''' The MIDI program the part is meant for; only instrument parts have one.
    ''' </summary>
    Public Property DefaultInstrument() As Byte
        Get
            Return _defaultInstrument
        End Get
        Set(ByVal value As Byte)
            _defaultInstrument = value
        End Set
    End Property

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Visible AndAlso _part IsNot Nothing Then
            If cmbKey.Items.Count = 0 Then
                For Each k As String In [Enum].GetNames(GetType(ZMaestro.DOM.Key))
                    cmbKey.Items.Add(k.Replace("Sharp", "#"))
                Next
                For Each c As String In [Enum].GetNames(GetType(ZMaestro.PartLibraries.Category))
                    If c <> ZMaestro.PartLibraries.Category.None.ToString Then lstCategories.Items.Add(c)
                Next
                For Each ins As ZMaestro.Instrument In ZMaestro.Instruments.Instruments.Values
                    cmbInstrument.Items.Add(ins)
                Next
            End If
            txtName.Text = _part.Name
            ' The part is written in the project's key, which the library records so that the part
            ' is transposed to the key of the project it is later dropped into.
            Dim main As MainForm = TryCast(Owner, MainForm)
            cmbKey.SelectedIndex = If(main IsNot Nothing AndAlso main.Project IsNot Nothing, CInt(main.Project.Key), Math.Max(0, cmbKey.SelectedIndex))
            cmbInstrument.Enabled = _part.Type = ZMaestro.DOM.TrackPartType.MIDI
            If cmbInstrument.Enabled Then
                cmbInstrument.SelectedItem = ZMaestro.Instruments.Instruments(_defaultInstrument)
            Else
                cmbInstrument.SelectedIndex = -1
            End If
            txtName.Focus()
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim shortName As String = txtName.Text.Trim
        If shortName = String.Empty OrElse shortName.IndexOfAny(IO.Path.GetInvalidFileNameChars) >= 0 Then
            MessageBox.Show("Please enter a name for the part. It is also the name of the file, so it may not contain any of these characters: \ / : * ? "" < > |", "Export to Part Library", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim fileName As String = IO.Path.Combine(ZMaestro.PartLibraries.PartLibraries.GetUserFolderPath(), shortName & "." & ZMaestro.PartLibraries.PartLibraries.Extension)
        If IO.File.Exists(fileName) AndAlso MessageBox.Show("A part named """ & shortName & """ already exists in your part library. Do you want to replace it?", "Export to Part Library", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        Dim plib As New ZMaestro.PartLibraries.Library()
        ' The library holds its own copy of the part, starting at 0 like a part on the clipboard.
        plib.Part = CType(_part.Clone(), ZMaestro.DOM.Part)
        plib.Part.Start = 0
        plib.Part.Name = shortName
        plib.Author = txtAuthor.Text
        plib.Comments = txtComments.Text
        plib.Key = CType(cmbKey.SelectedIndex, ZMaestro.DOM.Key)
        Dim cats As ZMaestro.PartLibraries.Category = ZMaestro.PartLibraries.Category.None
        For Each c As String In lstCategories.CheckedItems
            cats = cats Or CType([Enum].Parse(GetType(ZMaestro.PartLibraries.Category), c), ZMaestro.PartLibraries.Category)
        Next
        plib.Categories = cats
        If cmbInstrument.Enabled AndAlso cmbInstrument.SelectedItem IsNot Nothing Then
            plib.DefaultMIDICode = CType(cmbInstrument.SelectedItem, ZMaestro.Instrument).MIDICode
        End If

        ' The loaded list is read before the file is written, so a first load does not also pick up
        ' the new file; the new library then replaces any entry of the same file.
        Dim libs As System.Collections.ObjectModel.Collection(Of ZMaestro.PartLibraries.Library) = ZMaestro.PartLibraries.PartLibraries.Libraries
        Try
            plib.Save(shortName)
        Catch ex As Exception
            MessageBox.Show("The part could not be saved to your part library. " & ex.Message, "Export to Part Library", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        For i As Integer = libs.Count - 1 To 0 Step -1
            If String.Equals(libs(i).FileName, plib.FileName, StringComparison.OrdinalIgnoreCase) Then libs.RemoveAt(i)
        Next
        libs.Add(plib)
        DialogResult = DialogResult.OK
    End Sub
End Class
