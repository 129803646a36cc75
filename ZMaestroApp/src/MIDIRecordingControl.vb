Imports ZMaestro
Imports ZMaestro.DOM

''' <summary>
''' Records the notes played on the MIDI input that the main form opened (MainForm.MidiIn) into
''' an instrument or drum track. Times come from a clock started with the recording, at the
''' recording's tempo, four beats to the measure. While recording, the track shows the part as it
''' grows (Track.RecordingPart); at the stop it becomes a part of the track.
''' </summary>
Public Class MIDIRecordingControl
    Implements ITrackRecorder

    Private ReadOnly _track As Track
    Private _part As MIDIPart
    Private _midiIn As ZAudio.Midi.MidiIn
    Private _clock As Stopwatch
    Private _start As Double
    Private _tempo As Double
    ''' <summary>
    ''' The notes whose key is still down, by pitch.
    ''' </summary>
    Private ReadOnly _held As New Dictionary(Of Integer, Note)

    Public Sub New(ByVal t As Track)
        ' This call is required by the designer.
        InitializeComponent()

        _track = t
        HeadingControl1.Text = If(String.IsNullOrEmpty(t.Name), "Instrument", t.Name)
    End Sub

    Public ReadOnly Property Track() As Track Implements ITrackRecorder.Track
        Get
            Return _track
        End Get
    End Property

    ''' <summary>
    ''' The part being recorded, or Nothing.
    ''' </summary>
    Public ReadOnly Property Part() As MIDIPart
        Get
            Return _part
        End Get
    End Property

    ''' <summary>
    ''' Starts a part at the position and listens to the given MIDI input; without one the part
    ''' stays empty.
    ''' </summary>
    Public Sub StartRecording(ByVal position As Double, ByVal tempo As Double) Implements ITrackRecorder.StartRecording
        StartRecording(position, tempo, MainForm.MidiIn)
    End Sub

    Public Sub StartRecording(ByVal position As Double, ByVal tempo As Double, ByVal midiIn As ZAudio.Midi.MidiIn)
        _start = position
        _tempo = tempo
        _part = If(_track.Type = TrackPartType.MIDIDrum, New MIDIDrumPart("Recording", position, 1 / 16), New MIDIPart("Recording", position, 1 / 16))
        _held.Clear()
        _track.RecordingPart = _part
        _clock = Stopwatch.StartNew()
        _midiIn = midiIn
        If _midiIn Is Nothing Then
            lblStatus.Text = "There is no MIDI input device. Choose one in the options."
        Else
            AddHandler _midiIn.MessageReceived, AddressOf MidiIn_MessageReceived
            lblStatus.Text = "Recording..."
        End If
    End Sub

    ''' <summary>
    ''' The time since the start in measures.
    ''' </summary>
    Private Function Elapsed() As Double
        Return _clock.Elapsed.TotalSeconds * _tempo / 60 / 4
    End Function

    ''' <summary>
    ''' Note-on starts a note; note-off, or note-on at velocity 0, ends the note of that key. Runs on
    ''' the MIDI input's thread.
    ''' </summary>
    Public Sub MidiIn_MessageReceived(ByVal sender As Object, ByVal e As NAudio.Midi.MidiInMessageEventArgs)
        ReceiveMessage(e.RawMessage, Elapsed())
    End Sub

    ''' <summary>
    ''' Adds a short MIDI message that came at pos measures after the start.
    ''' </summary>
    Public Sub ReceiveMessage(ByVal rawMessage As Integer, ByVal pos As Double)
        Dim part As MIDIPart = _part
        If part Is Nothing Then Exit Sub
        Dim status As Integer = rawMessage And &HF0
        Dim key As Integer = (rawMessage >> 8) And &H7F
        Dim vel As Integer = (rawMessage >> 16) And &H7F
        SyncLock part.Notes
            If status = &H90 AndAlso vel > 0 Then
                If _held.ContainsKey(key) Then EndNote(key, pos)
                Dim n As New Note(pos, 1 / 64, key, vel)
                part.Notes.Add(n)
                _held(key) = n
            ElseIf status = &H80 OrElse status = &H90 Then
                If _held.ContainsKey(key) Then EndNote(key, pos)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' A note never ends before the length UpdateStep has already given it.
    ''' </summary>
    Private Sub EndNote(ByVal key As Integer, ByVal pos As Double)
        _held(key).Length = Math.Max(_held(key).Length, pos - _held(key).Start)
        _held.Remove(key)
    End Sub

    ''' <summary>
    ''' The part grows with the play position, and held notes with it.
    ''' </summary>
    Public Sub UpdateStep(ByVal position As Double) Implements ITrackRecorder.UpdateStep
        If _part Is Nothing Then Exit Sub
        _part.Length = Math.Max(1 / 16, position - _start)
        SyncLock _part.Notes
            For Each n As Note In _held.Values
                n.Length = Math.Max(n.Length, position - _start - n.Start)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Ends the notes still held and adds the part to the track, fitted between its other parts.
    ''' A part with no notes is dropped.
    ''' </summary>
    Public Sub StopRecording() Implements ITrackRecorder.StopRecording
        If _part Is Nothing Then Exit Sub
        DetachMidiIn()
        Dim part As MIDIPart = _part
        Dim pos As Double = Elapsed()
        SyncLock part.Notes
            For Each key In _held.Keys.ToList()
                EndNote(key, pos)
            Next
        End SyncLock
        _part = Nothing
        _track.RecordingPart = Nothing
        If part.Notes.Count = 0 Then
            lblStatus.Text = "No notes were recorded."
            Exit Sub
        End If
        Dim length As Double = Math.Max(part.Length, part.Notes.Max(Function(n) n.Start + n.Length))
        part.Length = 1 / 16
        _track.Parts.Add(part)
        TrackView.SetPartValues(part.Start, length, 0, _track, part)
        lblStatus.Text = "Recorded " & part.Notes.Count.ToString() & " notes."
    End Sub

    Private Sub DetachMidiIn()
        If _midiIn IsNot Nothing Then
            RemoveHandler _midiIn.MessageReceived, AddressOf MidiIn_MessageReceived
            _midiIn = Nothing
        End If
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.InstRecorder
    End Sub

End Class
