' Stand-in for ZAudio's WaveFormat: a PCM audio format (sample rate, bits per sample, channels).
' XML-serializable; the members are Overridable so that a codec-side format can derive from it.
Namespace ZAudio.Wave

    <Serializable()>
    Public Class WaveFormat

        Private _sampleRate As Integer
        Private _bitsPerSample As Integer
        Private _channels As Integer

        ''' <summary>
        ''' Creates a 44.1 kHz 16-bit stereo format.
        ''' </summary>
        Public Sub New()
            Me.New(44100, 16, 2)
        End Sub

        Public Sub New(ByVal rate As Integer, ByVal bits As Integer, ByVal channels As Integer)
            _sampleRate = rate
            _bitsPerSample = bits
            _channels = channels
        End Sub

        Public Overridable Property SampleRate As Integer
            Get
                Return _sampleRate
            End Get
            Set(ByVal value As Integer)
                _sampleRate = value
            End Set
        End Property

        Public Overridable Property BitsPerSample As Integer
            Get
                Return _bitsPerSample
            End Get
            Set(ByVal value As Integer)
                _bitsPerSample = value
            End Set
        End Property

        Public Overridable Property Channels As Integer
            Get
                Return _channels
            End Get
            Set(ByVal value As Integer)
                _channels = value
            End Set
        End Property

        ''' <summary>
        ''' Bytes of one frame (one sample of every channel).
        ''' </summary>
        Public Overridable ReadOnly Property BlockAlign As Integer
            Get
                Return Channels * (BitsPerSample \ 8)
            End Get
        End Property

        Public Overridable ReadOnly Property AverageBytesPerSecond As Integer
            Get
                Return BlockAlign * SampleRate
            End Get
        End Property

    End Class

End Namespace
