Namespace Codecs
''' <summary>
''' The settings of an encoder; the base holds only the format. An encoder names its settings class
''' with AudioWriterConfigTypeAttribute; that class needs a public constructor taking a WaveFormat.
''' </summary>
<Serializable()> _
Public Class AudioWriterConfig
    Private _format As WaveFormat

    Public Sub New(ByVal format As WaveFormat)
        _format = format
    End Sub

    Public Property Format() As WaveFormat
        Get
            Return _format
        End Get
        Set(ByVal value As WaveFormat)
            _format = value
        End Set
    End Property
End Class

End Namespace
