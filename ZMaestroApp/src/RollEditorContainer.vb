''' <summary>
''' Holds the roll and drum editors in RollEditorPanel, each wrapped in its scroll bars, and knows
''' which of them is shown.
''' </summary>
Public Class RollEditorContainer

    Private _rollEditor As RollEditor

    ''' <summary>
    ''' The editor that is shown. The main form sets it when it switches between the roll and drum
    ''' editors; the editor gets the focus when the container does.
    ''' </summary>
    Public Property RollEditor() As RollEditor
        Get
            Return _rollEditor
        End Get
        Set(ByVal value As RollEditor)
            _rollEditor = value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        If _rollEditor IsNot Nothing AndAlso _rollEditor.Visible Then _rollEditor.Focus()
    End Sub

End Class
