' Plain stand-in for a sound-card capture device (shared by WaveIn and WasapiCapture): there is no
' recording device here, so it plays back the WAV file named by the environment variable
' ZMAESTRO_CAPTURE_WAV, converted to the requested format, at real-time pace; silence when no file
' is named or the file has ended.
Imports NAudio.Wave.SampleProviders

Namespace ZAudio.Wave

    Public MustInherit Class CaptureStandIn
        Implements IWaveIn

        Public Event DataAvailable As EventHandler(Of WaveInEventArgs) Implements IWaveIn.DataAvailable
        ' The token of the running capture thread; Nothing when stopped. A thread runs while it holds the current token.
        Private _token As Object

        Public Property WaveFormat As WaveFormat = New WaveFormat(44100, 16, 2) Implements IWaveIn.WaveFormat
        Protected Property BufferMilliseconds As Integer = 100

        Public Sub StartRecording() Implements IWaveIn.StartRecording
            If _token IsNot Nothing Then Exit Sub
            _token = New Object
            Dim t As New Threading.Thread(AddressOf Run) With {.IsBackground = True, .Name = "Capture stand-in"}
            t.Start(_token)
        End Sub

        Public Sub StopRecording() Implements IWaveIn.StopRecording
            ' Like a real device, this does not wait: the thread raises no more buffers and ends.
            _token = Nothing
        End Sub

        ''' <summary>
        ''' Opens the input file as a provider in the requested format, or returns Nothing.
        ''' </summary>
        Private Function OpenInput(ByRef reader As NAudio.Wave.WaveFileReader) As NAudio.Wave.IWaveProvider
            Dim file = Environment.GetEnvironmentVariable("ZMAESTRO_CAPTURE_WAV")
            If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Return Nothing
            reader = New NAudio.Wave.WaveFileReader(file)
            Dim samples As NAudio.Wave.ISampleProvider = New SampleChannel(reader)
            If samples.WaveFormat.Channels = 1 AndAlso WaveFormat.Channels = 2 Then
                samples = New MonoToStereoSampleProvider(samples)
            ElseIf samples.WaveFormat.Channels = 2 AndAlso WaveFormat.Channels = 1 Then
                samples = New StereoToMonoSampleProvider(samples)
            ElseIf samples.WaveFormat.Channels <> WaveFormat.Channels Then
                Return Nothing
            End If
            If samples.WaveFormat.SampleRate <> WaveFormat.SampleRate Then
                samples = New WdlResamplingSampleProvider(samples, WaveFormat.SampleRate)
            End If
            Select Case WaveFormat.BitsPerSample
                Case 16
                    Return New SampleToWaveProvider16(samples)
                Case 24
                    Return New SampleToWaveProvider24(samples)
                Case 32
                    Return New SampleToWaveProvider(samples)
            End Select
            Return Nothing
        End Function

        Private Sub Run(ByVal token As Object)
            Dim reader As NAudio.Wave.WaveFileReader = Nothing
            Try
                Dim input = OpenInput(reader)
                Dim fmt = WaveFormat
                Dim bytes = CInt(CLng(fmt.AverageBytesPerSecond) * BufferMilliseconds \ 1000)
                bytes -= bytes Mod fmt.BlockAlign
                Dim clock = Diagnostics.Stopwatch.StartNew()
                Dim sent As Long = 0
                While _token Is token
                    ' Waits until a whole buffer's worth of time has passed.
                    Dim due = (sent + 1) * BufferMilliseconds - clock.ElapsedMilliseconds
                    If due > 0 Then
                        Threading.Thread.Sleep(CInt(Math.Min(due, 20)))
                        Continue While
                    End If
                    Dim buffer(bytes - 1) As Byte
                    If input IsNot Nothing Then
                        Dim got = 0
                        Do While got < bytes
                            Dim n = input.Read(buffer, got, bytes - got)
                            If n <= 0 Then input = Nothing : Exit Do
                            got += n
                        Loop
                    End If
                    sent += 1
                    If _token Is token Then RaiseEvent DataAvailable(Me, New WaveInEventArgs(buffer, bytes))
                End While
            Finally
                If reader IsNot Nothing Then reader.Dispose()
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopRecording()
        End Sub

    End Class

End Namespace
