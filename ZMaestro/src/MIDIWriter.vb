' Writes a DOM.Project to MIDIStream as a format-1 MIDI file. Callers set Project and MIDIStream,
' call WriteHeader once, then call WriteMIDITrack for each MIDI or drum track, the only types the
' header's track count includes. Each track body is built in a MemoryStream so its byte length can
' be written ahead of it. Events are gathered in a MIDIChannel and sorted by MIDIEvent.CompareTo
' before their delta times are encoded. With 4 ticks per quarter note, a position of 1 maps to 16
' ticks.
Imports ZMaestro.Playback.LowLevel
Public Class MIDIWriter

    Private _MIDIStream As IO.Stream
    Private proj As DOM.Project

    Property Project() As DOM.Project
        Get
            Return proj
        End Get
        Set(ByVal value As DOM.Project)
            proj = value
        End Set
    End Property

    Property MIDIStream() As IO.Stream
        Get
            Return _MIDIStream
        End Get
        Set(ByVal value As IO.Stream)
            _MIDIStream = value
        End Set
    End Property

    Sub WriteHeader()
        Dim StreamOut As New IO.BinaryWriter(MIDIStream)
        ' The MIDI file standard has a 10-byte MIDI file header. 
        '              4 Bytes - "MThd"  (HEX - 4D 54 68 64)
        '              4 bytes - 0006     
        '              2 bytes - type of midi file 0001 (Most F-Y stuff uses type 0, but type 1 is commercial)
        '                
        '              2 bytes - Number of Tracks. (some apps such as BR don't count MIDI track as track)
        '              2 bytes - Pulses/beat
        'Write MIDI Header
        StreamOut.Write(New Byte() {&H4D, &H54, &H68, &H64, 0, 0, 0, 6, 0, 1})
        Dim TotalTracks As Short
        For Each t As DOM.Track In proj.Tracks
            If t.Type = DOM.TrackPartType.MIDI OrElse t.Type = DOM.TrackPartType.MIDIDrum Then TotalTracks += 1
        Next
        Dim Bytes(1) As Byte
        ' The class's SplitInt16 puts the high byte first on little-endian machines, giving a
        ' big-endian count.
        SplitInt16(TotalTracks, Bytes(0), Bytes(1))
        StreamOut.Write(Bytes)
        ' Sets a division of 4 ticks per quarter note. WriteMIDITrack multiplies positions by 16
        ' to match it.
        StreamOut.Write(New Byte() {0, 4})
    End Sub

    Sub WriteMIDITrack(ByVal t As DOM.MIDITrack, ByVal channel As Byte)

        'Obtain tracks
        Dim StreamOut As New IO.BinaryWriter(MIDIStream)
        StreamOut.Write(New Byte() {&H4D, &H54, &H72, &H6B})


        ' Buffered so the chunk length is known before the body is copied out.
        Dim trackStream As New IO.MemoryStream
        Dim writer As New IO.BinaryWriter(trackStream)
        writer.Write(New Byte() {0, &HFF, &H51, &H3})
        Dim timeFromBpm(2) As Byte
        ' Passing 0 for the first byte drops the most significant byte, leaving three bytes of
        ' microseconds per quarter note. For example, 120 bpm gives 500000, written as 07 A1 20.
        SplitInt32(60.0 / Project.Tempo * 1000000, 0, timeFromBpm(0), timeFromBpm(1), timeFromBpm(2))
        writer.Write(timeFromBpm)
        writer.Write(New Byte() {0, CByte(&HC0 + channel), t.InstrumentCode})

        Dim v, p As Byte
        ' Volume and pan on a 0-100 scale map to 0-127. 100 gives 127, and 50 gives 63.5, which
        ' rounds to 64 when stored in a Byte.
        v = t.GetVolumeAtPoint(0) / 100 * 127
        p = t.GetPanAtPoint(0) / 100 * 127
        ' Controller 7 is channel volume and controller 10 is pan.
        writer.Write(New Byte() {0, CByte(&HB0 + channel), 7, v})
        writer.Write(New Byte() {0, CByte(&HB0 + channel), 10, p})

        Dim mc As New Playback.LowLevel.MIDIChannel
        For Each part As DOM.MIDIPart In t.Parts
            ' Only plain MIDI tracks get note-offs. Drum tracks are written with note-ons alone.
            AddMIDINoteEvents(mc, part, t.Type = DOM.TrackPartType.MIDI)
        Next
        ' At equal positions, CompareTo puts note-ons after other messages.
        mc.Events.Sort()

        'Flatten dynamic timelines.
        If t.UsePanTimeline Or t.UseVolumeTimeline Then
            ' Controller events are added every 1/16 of a position unit, which is one tick, up to
            ' the last note event. A last event at 1 gives 16 steps for each enabled timeline.
            Dim lastTick As Double = If(mc.Events.Count = 0, 0, mc.Events(mc.Events.Count - 1).Position)
            For tick As Double = 1 / 16 To lastTick Step 1 / 16
                If t.UseVolumeTimeline Then
                    'Adding the volume control change event.
                    Dim volumeEvent As New MIDIEvent()
                    volumeEvent.Message = Playback.LowLevel.MIDIStatusMessages.ControllerChange
                    volumeEvent.Data1 = 7
                    volumeEvent.Data2 = CByte(t.GetVolumeAtPoint(tick) / 100 * 127)
                    volumeEvent.Position = tick
                    mc.Events.Add(volumeEvent)
                End If
                If t.UsePanTimeline Then
                    'Adding the pan control change event.
                    Dim panEvent As New MIDIEvent()
                    panEvent.Message = Playback.LowLevel.MIDIStatusMessages.ControllerChange
                    panEvent.Data1 = 10
                    panEvent.Data2 = CByte(t.PanTimeline.GetInterpolatedValue(tick) / 100 * 127)
                    panEvent.Position = tick
                    mc.Events.Add(panEvent)
                End If
            Next
            mc.Events.Sort()
        End If

        Dim lastTime As Long = 0
        For Each ev As MIDIEvent In mc.Events
            ' Position 0.5 becomes 8 ticks, which is two quarter notes at this division.
            Dim evTime As Long = ev.Position * 4 * 4
            ' Each delta time is measured from the previous event.
            writer.Write(GetDeltaTime(evTime - lastTime))
            lastTime = evTime
            ' Message times 16 forms the status high nibble, and every event is written with two
            ' data bytes.
            writer.Write(New Byte() {CByte(ev.Message * 16 + channel), ev.Data1, ev.Data2})
        Next
        writer.Write(New Byte() {0, &HFF, &H2F, 0})

        Dim Bytes(3) As Byte
        ' Writes the chunk length in big-endian order using the class's SplitInt32.
        SplitInt32(trackStream.Length, Bytes(0), Bytes(1), Bytes(2), Bytes(3))
        StreamOut.Write(Bytes)
        trackStream.Position = 0
        StreamOut.Write(New IO.BinaryReader(trackStream).ReadBytes(trackStream.Length))

    End Sub

    ''' <summary>
    ''' Places each note once per copy of the part. Copy i starts at p.Start + i * p.Length, and
    ''' Repeats is the extra length past the first copy. With Length 1 and Repeats 1.5, copies 0 to
    ''' 2 are tried and the end is Start + 2.5. A note at 0.75 is skipped in copy 2, together with
    ''' its note-off. A note at 0.25 is kept, and its note-off is clipped to 2.5. All velocities are
    ''' 127.
    ''' </summary>
    Protected Sub AddMIDINoteEvents(ByVal mc As MIDIChannel, ByVal p As DOM.MIDIPart, ByVal writeEndings As Boolean)
        For Each n As DOM.Note In p.Notes
            For i As Integer = 0 To Math.Ceiling(p.Repeats / p.Length)
                Dim e As New MIDIEvent
                e.Message = MIDIStatusMessages.NoteOn
                e.Data1 = CByte(n.Pitch)
                e.Data2 = 127
                e.Position = p.Start + i * p.Length + n.Start
                If i = Math.Ceiling(p.Repeats / p.Length) Then
                    If e.Position < p.Start + p.Length + p.Repeats Then mc.Events.Add(e) Else Continue For
                Else
                    mc.Events.Add(e)
                End If
                If writeEndings Then
                    e = New MIDIEvent
                    e.Message = MIDIStatusMessages.NoteOff
                    e.Data1 = CByte(n.Pitch)
                    e.Data2 = 127
                    Dim endPos As Double = p.Start + i * p.Length + n.Start + n.Length
                    e.Position = IIf(endPos >= p.Start + p.Length + p.Repeats, p.Start + p.Length + p.Repeats, endPos)
                    mc.Events.Add(e)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Encodes time as a fixed four-byte variable-length quantity padded with &amp;H80 bytes,
    ''' masking off bits above the low 28. 200 becomes 80 80 81 48, which ReadVarLength reads back
    ''' as 200.
    ''' </summary>
    Protected Function GetDeltaTime(ByVal time As Long) As Byte()
        Dim bt1 As Byte = time And &H7F 'Remove highest bit as it is reserved for an extender.
        Dim bt2 As Byte = ((time And &H3F80) >> 7) Or &H80 '&H80 used to set the highest bit;
        Dim bt3 As Byte = ((time And &H1FC000) >> 14) Or &H80
        Dim bt4 As Byte = ((time And &HFE00000) >> 21) Or &H80
        Return New Byte() {bt4, bt3, bt2, bt1}
    End Function

    ''' <summary>
    ''' Unlike the module's SplitInt32, B1 receives the most significant byte on a little-endian
    ''' machine, giving big-endian order.
    ''' </summary>
    Protected Sub SplitInt32(ByVal Data As Integer, ByRef B1 As Byte, ByRef B2 As Byte, ByRef B3 As Byte, ByRef B4 As Byte)
        Dim bytes() As Byte = BitConverter.GetBytes(Data)
        B1 = bytes(3)
        B2 = bytes(2)
        B3 = bytes(1)
        B4 = bytes(0)
    End Sub

    ''' <summary>
    ''' B1 gets the high byte on little-endian machines, giving big-endian order.
    ''' </summary>
    Protected Sub SplitInt16(ByVal Data As Int16, ByRef B1 As Byte, ByRef B2 As Byte)
        Dim bytes() As Byte = BitConverter.GetBytes(Data)
        B1 = bytes(1)
        B2 = bytes(0)
    End Sub


End Class
