' Plain stand-in for ZAudio's MidiIn (a MIDI input device): there is no MIDI port here, so it lists
' one device that, once started, sends the messages of the MIDI file named by the environment
' variable ZMAESTRO_MIDI_IN (read with NAudio's MidiFile) once, at real-time pace, unless stopped
' first; nothing when no file is named.
Imports NAudio.Midi

Namespace ZAudio.Midi

    Public Class MidiIn
        Implements IDisposable

        Public Event MessageReceived As EventHandler(Of MidiInMessageEventArgs)

        ' The token of the running sender thread; Nothing when stopped.
        Private _token As Object

        Public Sub New(ByVal deviceNo As Integer)
            If deviceNo < 0 OrElse deviceNo >= NumberOfDevices Then Throw New ArgumentOutOfRangeException("deviceNo")
        End Sub

        Public Shared ReadOnly Property NumberOfDevices As Integer
            Get
                Return 1
            End Get
        End Property

        Public Shared Function DeviceInfo(ByVal midiInDeviceNumber As Integer) As MidiInCapabilities
            Return New MidiInCapabilities("MIDI In")
        End Function

        Public Sub Start()
            If _token IsNot Nothing Then Exit Sub
            _token = New Object
            Dim t As New Threading.Thread(AddressOf Run) With {.IsBackground = True, .Name = "MIDI in stand-in"}
            t.Start(_token)
        End Sub

        Public Sub [Stop]()
            _token = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

        ''' <summary>
        ''' Reads the file's channel messages, all tracks merged, with their times in milliseconds.
        ''' </summary>
        Private Shared Function ReadMessages() As List(Of KeyValuePair(Of Double, Integer))
            Dim result As New List(Of KeyValuePair(Of Double, Integer))
            Dim file = Environment.GetEnvironmentVariable("ZMAESTRO_MIDI_IN")
            If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Return result
            Dim mf As New MidiFile(file, False)
            Dim all = Enumerable.Range(0, mf.Tracks).SelectMany(Function(t) mf.Events(t)).OrderBy(Function(e) e.AbsoluteTime).ToList()
            ' Ticks become milliseconds through the tempo changes (default 120 bpm).
            Dim usPerQuarter As Double = 500000, lastTick As Long = 0, ms As Double = 0
            For Each e In all
                ms += (e.AbsoluteTime - lastTick) * usPerQuarter / mf.DeltaTicksPerQuarterNote / 1000
                lastTick = e.AbsoluteTime
                If TypeOf e Is TempoEvent Then
                    usPerQuarter = DirectCast(e, TempoEvent).MicrosecondsPerQuarterNote
                ElseIf Not TypeOf e Is MetaEvent AndAlso Not TypeOf e Is SysexEvent Then
                    result.Add(New KeyValuePair(Of Double, Integer)(ms, e.GetAsShortMessage()))
                End If
            Next
            Return result
        End Function

        Private Sub Run(ByVal token As Object)
            Dim messages = ReadMessages()
            Dim clock = Diagnostics.Stopwatch.StartNew()
            For Each m In messages
                Do While _token Is token AndAlso clock.Elapsed.TotalMilliseconds < m.Key
                    Threading.Thread.Sleep(CInt(Math.Min(Math.Max(m.Key - clock.Elapsed.TotalMilliseconds, 1), 10)))
                Loop
                If _token IsNot token Then Exit For
                RaiseEvent MessageReceived(Me, New MidiInMessageEventArgs(m.Value, CInt(clock.ElapsedMilliseconds)))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' What a MIDI input device reports about itself.
    ''' </summary>
    Public Class MidiInCapabilities

        Private ReadOnly _name As String

        Public Sub New(ByVal productName As String)
            _name = productName
        End Sub

        Public ReadOnly Property ProductName As String
            Get
                Return _name
            End Get
        End Property

    End Class

End Namespace
