Imports System.Xml.Serialization

Namespace Codecs
''' <summary>
''' An audio format in the terms of the WAVEFORMATEX structure of a WAV file. Rate, channels and
''' bits are those of the ZAudio format it derives from, so both views always agree.
''' </summary>
<Serializable(), XmlType("CodecWaveFormat")> _
Public Class WaveFormat
    Inherits ZAudio.Wave.WaveFormat
    Implements ICloneable

    Private _formatTag As Short = 1

    ''' <summary>
    ''' Creates a 44.1 kHz 16-bit stereo PCM format.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a PCM format.
    ''' </summary>
    Public Sub New(ByVal rate As Integer, ByVal bits As Integer, ByVal channels As Integer)
        MyBase.New(rate, bits, channels)
    End Sub

    ''' <summary>
    ''' The WAVE format tag: 1 integer PCM, 3 IEEE float, 6 A-law, 7 mu-law.
    ''' </summary>
    Public Property wFormatTag() As Short
        Get
            Return _formatTag
        End Get
        Set(ByVal value As Short)
            _formatTag = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property nChannels() As Short
        Get
            Return CShort(Channels)
        End Get
        Set(ByVal value As Short)
            Channels = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property nSamplesPerSec() As Integer
        Get
            Return SampleRate
        End Get
        Set(ByVal value As Integer)
            SampleRate = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property wBitsPerSample() As Short
        Get
            Return CShort(BitsPerSample)
        End Get
        Set(ByVal value As Short)
            BitsPerSample = value
        End Set
    End Property

    Public ReadOnly Property nBlockAlign() As Short
        Get
            Return CShort(BlockAlign)
        End Get
    End Property

    Public ReadOnly Property nAvgBytesPerSec() As Integer
        Get
            Return AverageBytesPerSecond
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim f As New WaveFormat(nSamplesPerSec, wBitsPerSample, nChannels)
        f.wFormatTag = wFormatTag
        Return f
    End Function
End Class
End Namespace
