''' <summary>
''' The pop-up tempo slider that TempoControl opens beside its tempo display. Every move of the
''' slider raises TempoChanged; the pop-up hides when it loses the focus or on Enter or Escape.
''' </summary>
Public Class TempoForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Public Event TempoChanged()

    Public Property Tempo() As Integer
        Get
            Return TrackBar1.Value
        End Get
        Set(ByVal value As Integer)
            TrackBar1.Value = value
            lblTempo.Text = TrackBar1.Value.ToString & " BPM"
        End Set
    End Property

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        lblTempo.Text = TrackBar1.Value.ToString & " BPM"
        RaiseEvent TempoChanged()
    End Sub

    Private Sub TempoForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ClosePopup()
    End Sub

    Private Sub TempoForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Enter Then ClosePopup()
    End Sub

    ''' <summary>
    ''' TempoControl adds its handler each time it opens the pop-up, so the handlers are dropped
    ''' here, when it closes.
    ''' </summary>
    Private Sub ClosePopup()
        TempoChangedEvent = Nothing
        Hide()
    End Sub
End Class
