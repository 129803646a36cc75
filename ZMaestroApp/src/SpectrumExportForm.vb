''' <summary>
''' The options of a spectrogram image export: the channel, the image size and the colour palette.
''' </summary>
Public Class SpectrumExportForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    ''' <summary>
    ''' The number of channels of the part; one of them is chosen.
    ''' </summary>
    Public Property ChannelCount() As Integer
        Get
            Return cmbChannel.Items.Count
        End Get
        Set(ByVal value As Integer)
            cmbChannel.Items.Clear()
            For i As Integer = 1 To value
                cmbChannel.Items.Add("Channel " & i.ToString)
            Next
            If value > 0 Then cmbChannel.SelectedIndex = 0
        End Set
    End Property

    Public ReadOnly Property SpectrumChannelInd() As Integer
        Get
            Return Math.Max(0, cmbChannel.SelectedIndex)
        End Get
    End Property

    Public ReadOnly Property SpectrumWidth() As Integer
        Get
            Return CInt(numWidth.Value)
        End Get
    End Property

    Public ReadOnly Property SpectrumHeight() As Integer
        Get
            Return CInt(numHeight.Value)
        End Get
    End Property

    Public ReadOnly Property SpectrumBlend() As Drawing2D.ColorBlend
        Get
            Return SpectrumPalettes.SpectrumPalettes(Math.Max(0, cmbPalette.SelectedIndex)).ToColorBlend()
        End Get
    End Property

    ''' <summary>
    ''' The palettes may have been edited since the last export, so the list is refilled each time
    ''' the dialog is shown, starting at the default palette.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Visible Then
            cmbPalette.Items.Clear()
            For Each p As SpectrumPalette In SpectrumPalettes.SpectrumPalettes()
                cmbPalette.Items.Add(p.Name)
            Next
            cmbPalette.SelectedIndex = Math.Max(0, cmbPalette.Items.IndexOf(My.Settings.DefaultSpectrumPalette))
        End If
        MyBase.OnVisibleChanged(e)
    End Sub
End Class
