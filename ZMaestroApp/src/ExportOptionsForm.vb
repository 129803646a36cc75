''' <summary>
''' The options of a project mix-down: the settings of the chosen encoder (its own editor where it
''' has one, else the sample rate of the 16-bit stereo output), seconds added after the song,
''' whether only the loop section or only the solo tracks are rendered, and whether the file is
''' opened afterwards.
''' </summary>
Public Class ExportOptionsForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Private _encoder As ZMaestro.Codecs.Encoder
    Private _config As ZMaestro.Codecs.AudioWriterConfig
    Private _editor As Control

    ''' <summary>
    ''' The encoder the project is exported with. Setting it shows its settings.
    ''' </summary>
    Public Property Encoder() As ZMaestro.Codecs.Encoder
        Get
            Return _encoder
        End Get
        Set(ByVal value As ZMaestro.Codecs.Encoder)
            _encoder = value
            If _editor IsNot Nothing Then
                pnlEncoder.Controls.Remove(_editor)
                _editor.Dispose()
                _editor = Nothing
            End If
            If _encoder Is Nothing Then Return
            _config = _encoder.GetBasicConfig(GetFormat())
            _editor = _encoder.GetEditor()
            If _editor IsNot Nothing Then
                CType(_editor, ZMaestro.Codecs.IEditAudioWriterConfig).Config = _config
                _editor.Dock = DockStyle.Fill
                pnlEncoder.Controls.Add(_editor)
                _editor.BringToFront()
            End If
            lblRate.Visible = _editor Is Nothing
            cmbRate.Visible = _editor Is Nothing
        End Set
    End Property

    ''' <summary>
    ''' The encoder settings chosen; set when the dialog closes with OK.
    ''' </summary>
    Public ReadOnly Property Config() As ZMaestro.Codecs.AudioWriterConfig
        Get
            Return _config
        End Get
    End Property

    Public ReadOnly Property ExtraSeconds() As Double
        Get
            Return CDbl(numExtraSeconds.Value)
        End Get
    End Property

    Public ReadOnly Property PostLaunch() As Boolean
        Get
            Return chkPostLaunch.Checked
        End Get
    End Property

    Public ReadOnly Property RespectLooping() As Boolean
        Get
            Return chkRespectLooping.Checked
        End Get
    End Property

    Public ReadOnly Property RespectSolo() As Boolean
        Get
            Return chkRespectSolo.Checked
        End Get
    End Property

    ''' <summary>
    ''' The export is always 16-bit stereo; only the rate is chosen here.
    ''' </summary>
    Private Function GetFormat() As ZMaestro.Codecs.WaveFormat
        If cmbRate.SelectedIndex < 0 Then cmbRate.SelectedItem = "44100"
        Return New ZMaestro.Codecs.WaveFormat(CInt(cmbRate.SelectedItem), 16, 2)
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If _editor IsNot Nothing Then
            _config = CType(_editor, ZMaestro.Codecs.IEditAudioWriterConfig).Config
        ElseIf _encoder IsNot Nothing Then
            _config = _encoder.GetBasicConfig(GetFormat())
        End If
    End Sub
End Class
