' Plain stand-in for FluidSynth's audio driver (the sound device that plays the synthesizer live):
' there is no sound device here, so it renders the synthesizer at real-time pace on a background
' thread and drops the samples; their peaks are what GetPeak reports.
Namespace FluidSynthWrapper

    Public Class AudioDriver
        Implements IDisposable

        Private Shared _peaks() As Double = {0, 0}

        Private ReadOnly _synth As Synthesizer
        Private ReadOnly _sampleRate As Integer
        Private _thread As Threading.Thread
        Private _running As Boolean

        Public Sub New(ByVal settings As Settings, ByVal synth As Synthesizer)
            _synth = synth
            _sampleRate = settings.SynthSampleRate
            _running = True
            _thread = New Threading.Thread(AddressOf Run) With {.IsBackground = True, .Name = "FluidSynth driver stand-in"}
            _thread.Start()
        End Sub

        ''' <summary>
        ''' The peak (0 to 1) of the given channel (0 left, 1 right) in the block the synthesizer rendered last.
        ''' </summary>
        Public Shared Function GetPeak(ByVal channel As Integer) As Double
            Return _peaks(channel)
        End Function

        Friend Shared Sub SetPeaks(ByVal left As Double, ByVal right As Double)
            _peaks = New Double() {left, right}
        End Sub

        Private Sub Run()
            ' Blocks of 20 ms.
            Dim frames = Math.Max(_sampleRate \ 50, 1)
            Dim buffer(frames * 2 - 1) As Short
            Dim clock = Diagnostics.Stopwatch.StartNew()
            Dim rendered As Long = 0
            While _running
                If rendered * 1000 \ _sampleRate > clock.ElapsedMilliseconds Then
                    Threading.Thread.Sleep(5)
                    Continue While
                End If
                _synth.FillBuffer(buffer, 0, frames)
                rendered += frames
            End While
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _running = False
            If _thread IsNot Nothing Then _thread.Join()
            _thread = Nothing
        End Sub

    End Class

End Namespace
