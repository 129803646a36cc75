''' <summary>
''' Reads a Standard MIDI File from a stream into a DOM.Project. MIDIToProject scans for the MThd
''' header and reads the format, track count and ticks-per-quarter division. For each declared track
''' it scans for MTrk, reads the chunk length and walks the events until the chunk ends, using
''' ReadVarLength for delta times and a saved status byte when a status is omitted. Note-on and
''' note-off pairs become DOM.Note values whose start and length are tick counts divided by division
''' and then by 4, and only tracks that end up with notes are added. Malformed input raises
''' FileFormatException, but MIDIToProject catches every exception, returns the project built so far
''' and closes the stream.
''' </summary>
<Serializable()> _
Public Class FileFormatException
    Inherits Exception

    Public Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub
End Class

Public Module MIDIReader

    ''' <summary>
    ''' Status byte that opens a meta event inside a track. It shares &amp;HFF with
    ''' SysRealtimeType.Reset, and the meta branch is tested first.
    ''' </summary>
    Public Const MetaCommand As Byte = &HFF

    ''' <summary>
    ''' Packs two 4-bit values into one byte, nib1 high and nib2 low, so 9 and 3 give &amp;H93. Bits
    ''' of nib1 above its low nibble are shifted out of the byte.
    ''' </summary>
    Function StuffByte(ByVal nib1 As Byte, ByVal nib2 As Byte) As Byte
        Return CByte(nib1 << 4) + (nib2 And &HF)
    End Function

    ''' <summary>
    ''' Reverses StuffByte: &amp;H93 gives nib1 9 and nib2 3.
    ''' </summary>
    Sub SplitByte(ByVal oneByte As Byte, ByRef nib1 As Byte, ByRef nib2 As Byte)
        nib1 = oneByte \ 16
        nib2 = oneByte And &HF
    End Sub

    ''' <summary>
    ''' Builds a big-endian 32-bit value with b1 most significant, so 0, 0, 1, &amp;H2C give 300.
    ''' </summary>
    Function StuffInt32(ByVal b1 As Byte, ByVal b2 As Byte, _
        ByVal b3 As Byte, ByVal b4 As Byte) As UInteger
        Return (CUInt(b1) << 24) Or (CUInt(b2) << 16) Or (CUInt(b3) << 8) Or CUInt(b4)
    End Function

    ''' <summary>
    ''' Copies the bytes in machine order, so on a little-endian machine b1 receives the least
    ''' significant byte, the reverse of StuffInt32's order.
    ''' </summary>
    Sub SplitInt32(ByVal data As Integer, ByRef b1 As Byte, _
        ByRef b2 As Byte, ByRef b3 As Byte, ByRef b4 As Byte)
        Dim bytes() As Byte = BitConverter.GetBytes(data)
        b1 = bytes(0)
        b2 = bytes(1)
        b3 = bytes(2)
        b4 = bytes(3)
    End Sub

    ''' <summary>
    ''' High nibbles of channel-message status bytes. The low nibble carries the channel, so
    ''' &amp;H93 is NoteOn on channel 3.
    ''' </summary>
    Enum ChannelCommand As Byte
        None = &H0
        NoteOff = &H80
        NoteOn = &H90
        PolyPressure = &HA0
        Controller = &HB0
        ProgramChange = &HC0
        ChannelPressure = &HD0
        PitchWheel = &HE0
    End Enum

    Enum SysExType As Byte
        None = &H0
        Start = &HF0
        Continuation = &HF7
    End Enum

    ''' <summary>
    ''' MIDIToProject skips 1, 2, 1 and 0 data bytes after these statuses, in that order.
    ''' </summary>
    Enum SysCommonType As Byte
        None = &H0
        MidiTimeCode = &HF1
        SongPositionPointer = &HF2
        SongSelect = &HF3
        TuneRequest = &HF6
    End Enum

    Enum SysRealtimeType As Byte
        None = &H0
        Clock = &HF8
        Tick = &HF9
        Start = &HFA
        [Continue] = &HFB
        [Stop] = &HFC
        ActiveSense = &HFE
        Reset = &HFF
    End Enum

    Enum MetaType
        SequenceNumber = &H0
        Text = &H1
        Copyright
        TrackName
        InstrumentName
        Lyric
        Marker
        CuePoint
        ProgramName
        DeviceName

        EndOfTrack = &H2F
        Tempo = &H51
        SmpteOffset = &H54
        TimeSignature = &H58
        KeySignature = &H59
        ProprietaryEvent = &H7F
    End Enum

    ''' <summary>
    ''' Reads four bytes and decodes them as ASCII, the shape of a chunk identifier such as MTrk.
    ''' </summary>
    Private Function ReadChunk(ByVal reader As IO.BinaryReader) As String
        Dim chunkID As Byte() = New Byte(3) {}
        reader.Read(chunkID, 0, chunkID.Length)
        Return Text.Encoding.ASCII.GetString(chunkID, 0, chunkID.Length)
    End Function

    ''' <summary>
    ''' True when no byte has its high bit set. An empty array yields True.
    ''' </summary>
    Private Function IsAsciiString(ByVal bytes As Byte()) As Boolean
        For Each b As Byte In bytes
            If (b And &H80) <> 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads two bytes as a big-endian unsigned value, reversing them first on little-endian
    ''' machines. A short read leaves BitConverter too few bytes, and it throws.
    ''' </summary>
    Private Function ReadProperty(ByVal b As IO.BinaryReader) As Integer
        Dim data As Byte() = b.ReadBytes(2)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(data)
        End If
        Return BitConverter.ToUInt16(data, 0)
    End Function

    ''' <summary>
    ''' Consumes bytes one at a time until M, T, r, k are read in sequence, leaving the stream at
    ''' the four-byte chunk length. At the end of the stream ReadByte throws EndOfStreamException,
    ''' which MIDIToProject's Catch absorbs.
    ''' </summary>
    Private Sub FindTrack(ByVal b As IO.BinaryReader)
        Dim found As Boolean = False
        While Not found
            Dim byt As Integer = b.ReadByte()
            If Chr(byt) = "M" Then
                byt = b.ReadByte()
                If Chr(byt) = "T" Then
                    byt = b.ReadByte()
                    If Chr(byt) = "r" Then
                        byt = b.ReadByte()
                        If Chr(byt) = "k" Then
                            found = True
                        End If
                    End If
                End If
            End If
            If byt < 0 Then
                Throw New FileFormatException("Error finding MIDI track.")
            End If
        End While
    End Sub

    ''' <summary>
    ''' Runs the same scan as FindTrack but for MThd. It then reads and discards the four-byte
    ''' header length, leaving the stream at the format field that MIDIToProject reads next.
    ''' </summary>
    Private Sub FindHeader(ByVal b As IO.BinaryReader)
        Dim found As Boolean = False
        While Not found
            Dim byt As Integer = b.ReadByte()
            If Chr(byt) = "M" Then
                byt = b.ReadByte()
                If Chr(byt) = "T" Then
                    byt = b.ReadByte()
                    If Chr(byt) = "h" Then
                        byt = b.ReadByte()
                        If Chr(byt) = "d" Then
                            found = True
                        End If
                    End If
                End If
            End If
            If byt < 0 Then
                Throw New FileFormatException("Error finding MIDI track.")
            End If
        End While
        'Read in the remaining MIDI header.
        For i As Integer = 0 To 3
            Dim byt As Integer = b.ReadByte()
            If byt < 0 Then
                Throw New FileFormatException("Error finding MIDI track.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads a big-endian 32-bit chunk length, so bytes 00 00 01 2C give 300.
    ''' </summary>
    Private Function ReadTrackLen(ByVal b As IO.BinaryReader) As UInt32
        Dim data As Byte() = b.ReadBytes(4)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(data)
        End If
        Return BitConverter.ToUInt32(data, 0)
    End Function

    Private Function ReadFileProperty(ByVal b As IO.BinaryReader) As UInt16
        Dim data As Byte() = b.ReadBytes(2)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(data)
        End If
        Return BitConverter.ToUInt16(data, 0)
    End Function

    ''' <summary>
    ''' After the optional reversal, b(0) is the high byte on either byte order. The test therefore
    ''' checks bit 15 of division, which marks SMPTE timing instead of ticks per quarter note.
    ''' </summary>
    Private Function IsSmpte(ByVal division As Integer) As Boolean
        Dim b As Byte() = BitConverter.GetBytes(CShort(division))
        If BitConverter.IsLittleEndian Then
            Array.Reverse(b)
        End If
        If (b(0) And &H80) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ParseMessage(ByVal bin As IO.BinaryReader, ByVal p As DOM.Project)

    End Sub

    ''' <summary>
    ''' Reads the header fields in a fixed order, then one track chunk per declared track. Errors
    ''' raised while parsing are not passed to the caller.
    ''' </summary>
    Function MIDIToProject(ByVal s As IO.Stream) As DOM.Project
        Dim proj As New DOM.Project
        Try
            Dim bin As New IO.BinaryReader(s)
            FindHeader(bin)
            Dim format As UInt16 = ReadFileProperty(bin)
            Dim tracks As UInt16 = ReadFileProperty(bin)
            Dim division As UInt16 = ReadFileProperty(bin)

            If format > 3 Then Throw New FileFormatException("Invalid MIDI file format.")
            ' Format 0 keeps everything in one track, so a larger track count is rejected.
            If tracks > 1 AndAlso format = 0 Then Throw New FileFormatException("Invalid track count for this format.")
            ' Positions are later divided by division as ticks per quarter note, which holds only
            ' for metrical timing.
            If IsSmpte(division) Then Throw New FileFormatException("SMPTE timing not supported.")

            ' Shared across all tracks, so only the first positive tempo found in any track sets
            ' proj.Tempo.
            Dim tempoFound As Boolean = False

            ' tracks - 1 is computed as Integer, so a track count of 0 gives 0 To -1 and no track
            ' is read.
            For t As Long = 0 To tracks - 1
                FindTrack(bin)
                Dim trackLen As UInt32 = ReadTrackLen(bin)
                ' p is the first byte after the length field, so p + trackLen is where this chunk
                ' ends and the event loop stops.
                Dim p As Long = s.Position

                Dim track As New DOM.MIDITrack()
                Dim part As New DOM.MIDIPart()
                part.Start = 0
                ' Absolute tick count from the start of the track: the sum of all delta times read
                ' so far.
                Dim position As Long = 0

                ' Start tick of the sounding note for each pitch, with -1 meaning silent. One slot
                ' per pitch serves every channel in the track.
                Dim noteStart(127) As Long
                Dim noteVelocity(127) As Byte
                For i As Integer = 0 To noteStart.Length - 1
                    noteStart(i) = -1
                Next

                ' Nothing gives 0, whose clear high bit makes a data byte before any channel
                ' message fail the running-status check.
                Dim runningStatus As Byte = Nothing
                Dim endOfTrack As Boolean = False

                While s.Position < p + trackLen AndAlso Not endOfTrack
                    Dim diff As Integer = ReadVarLength(bin)
                    position += diff
                    ' Part length follows the latest event time in note units. With division 480,
                    ' a position of 3840 ticks gives 3840 / 480 / 4 = 2.
                    part.Length = position / division / 4
                    Dim status As Byte = bin.ReadByte
                    ' A byte with its high bit clear is a data byte, meaning the status was
                    ' omitted and the previous channel status repeats.
                    If (status And &H80) = 0 Then
                        'Invalid command type or data, but treat it as running status.
                        If (runningStatus And &H80) = 0 Then
                            Throw New FileFormatException("Invalid status and running status.")
                        Else
                            status = runningStatus
                            ' Steps back one byte so the byte just read is read again as data1.
                            s.Seek(-1, IO.SeekOrigin.Current)
                        End If
                    End If

                    'Messages.
                    If status >= &H80 AndAlso status <= &HEF Then
                        'Channel message.
                        Dim cc As ChannelCommand = CType(status And &HFF And &HF0, ChannelCommand)
                        Dim channel As Byte = CByte(status And &HF)

                        ' Only channel messages set running status. SysEx and system common
                        ' messages clear it to 0, and meta events leave it unchanged.
                        runningStatus = status
                        ' Any message on channel 9 turns the track into a drum track. The new
                        ' track and part start empty, so notes or instrument already stored are
                        ' dropped; only the track and part names are copied.
                        If channel = 9 AndAlso track.Type <> DOM.TrackPartType.MIDIDrum Then
                            track = New DOM.MIDIDrumTrack() With {.Name = track.Name}
                            part = New DOM.MIDIDrumPart(part.Name, 0, 1, 0)
                        End If
                        Dim data1 As Byte = bin.ReadByte
                        Dim data2 As Byte
                        ' Program change and channel pressure carry one data byte and every other
                        ' channel message carries two. data2 stays 0 when it is not read.
                        If cc <> ChannelCommand.ChannelPressure AndAlso cc <> ChannelCommand.ProgramChange Then data2 = bin.ReadByte

                        Select Case cc
                            Case ChannelCommand.NoteOff
                                Dim note As Byte = data1
                                ' A note-off ends only a note whose start was recorded, and the
                                ' note keeps its note-on velocity. With division 480, a note-on at
                                ' tick 960 and a note-off at 1440 give start 0.5 and length 0.25.
                                If note < 128 AndAlso noteStart(note) >= 0 Then
                                    part.Notes.Add(New DOM.Note(noteStart(note) / division / 4, (position - noteStart(note)) / division / 4, note, noteVelocity(note)))
                                    noteStart(note) = -1
                                End If

                            Case ChannelCommand.NoteOn
                                Dim note As Byte = data1
                                Dim velocity As Byte = data2
                                If note < 128 Then
                                    ' A second note-on for a pitch that is already sounding first
                                    ' closes the earlier note at this tick. A velocity of 0 then
                                    ' leaves the pitch silent, so it acts as a note-off.
                                    If noteStart(note) >= 0 Then
                                        part.Notes.Add(New DOM.Note(noteStart(note) / division / 4, (position - noteStart(note)) / division / 4, note, noteVelocity(note)))
                                        noteStart(note) = -1
                                    End If
                                    If velocity > 0 Then
                                        noteStart(note) = position
                                        noteVelocity(note) = velocity
                                    End If
                                End If

                            ' These messages' data bytes were already consumed above. Nothing from
                            ' them reaches the project.
                            Case ChannelCommand.PolyPressure
                                Dim note As Byte = data1
                                Dim pressure As Byte = data2
                            Case ChannelCommand.Controller
                                Dim controller As Byte = data1
                                Dim value As Byte = data2
                            Case ChannelCommand.ProgramChange
                                Dim program As Byte = data1 And &H7F
                                ' The program number becomes the track's instrument, and a later
                                ' program change in the same track overwrites it.
                                track.InstrumentCode = program
                            Case ChannelCommand.ChannelPressure
                                Dim pressure As Byte = data1
                            Case ChannelCommand.PitchWheel
                                Dim lsb As Byte = data1 And &H7F
                                Dim msb As Byte = data2 And &H7F

                        End Select
                    ElseIf status = MetaCommand Then
                        'Meta event (possibly non-MIDI)
                        Dim metaKind As MetaType = CType(bin.ReadByte, MetaType)
                        ' A meta event is a type byte, a variable-length size and that many data
                        ' bytes.
                        Dim len As Integer = ReadVarLength(bin)
                        ' The size may not run past the end of the current chunk.
                        If len < 0 OrElse len > p + trackLen - s.Position Then Throw New FileFormatException("Invalid meta event length.")
                        Dim data As Byte() = bin.ReadBytes(len)

                        Select Case metaKind
                            Case MetaType.Copyright
                                proj.Comments = Text.Encoding.ASCII.GetString(data)
                            Case MetaType.TrackName
                                track.Name = Text.Encoding.ASCII.GetString(data)
                            Case MetaType.EndOfTrack
                                'track end
                                If len <> 0 Then
                                    Throw New FileFormatException("Invalid end of track length.")
                                End If
                            Case MetaType.Tempo
                                ' Tempo data is three big-endian bytes giving microseconds per
                                ' quarter note.
                                If len <> 3 Then Throw New FileFormatException("Invalid tempo length.")
                                If Not tempoFound Then
                                    Dim usPerQuarter(3) As Byte
                                    ' Copying into bytes 1 to 3 of a four-byte buffer leaves a
                                    ' zero high byte, so the value converts as a UInt32. For
                                    ' example, 07 A1 20 gives 500000 microseconds, and 60000000 /
                                    ' 500000 = 120 bpm.
                                    Array.Copy(data, 0, usPerQuarter, 1, 3)
                                    If BitConverter.IsLittleEndian Then Array.Reverse(usPerQuarter)
                                    Dim usValue As UInteger = BitConverter.ToUInt32(usPerQuarter, 0)
                                    Dim bpm As Integer = 0
                                    ' A zero value leaves bpm at 0, so the tempo is not taken.
                                    ' CInt rounds the quotient to a whole number.
                                    If usValue > 0 Then bpm = CInt(60000000.0 / usValue)
                                    If bpm > 0 Then
                                        proj.Tempo = bpm
                                        tempoFound = True
                                    End If
                                End If
                            Case MetaType.TimeSignature
                                'ignore time signature
                                If len <> 4 Then Throw New FileFormatException("Invalid time signature length.")
                            Case MetaType.KeySignature
                                'ignore key signature
                                If len <> 2 Then Throw New FileFormatException("Invalid key signature length.")
                            Case MetaType.SmpteOffset
                                'ignore time stamps.
                                If len <> 5 Then Throw New FileFormatException("Invalid SMPTE offset length.")
                        End Select
                    ElseIf status = SysExType.Start OrElse status = SysExType.Continuation Then
                        'SysEx. A start (F0) and a continuation or escape (F7) are both a length and
                        'that many data bytes.
                        runningStatus = 0
                        Dim len As Integer = ReadVarLength(bin)
                        ' SysEx data gets the same chunk-bounds check as meta events and is then
                        ' read and dropped.
                        If len < 0 OrElse len > p + trackLen - s.Position Then Throw New FileFormatException("Invalid SysEx length.")
                        bin.ReadBytes(len)
                    ElseIf status >= 241 AndAlso status <= 246 Then
                        'System common messages, not supported.
                        runningStatus = 0
                        Select Case status
                            Case SysCommonType.MidiTimeCode
                                bin.ReadByte()
                            Case SysCommonType.SongPositionPointer
                                bin.ReadBytes(2)
                            Case SysCommonType.SongSelect
                                bin.ReadByte()
                            Case SysCommonType.TuneRequest
                            ' F4 and F5 carry no data bytes here, so nothing more is read.
                            Case Else

                        End Select
                    ElseIf status >= 248 AndAlso status <= 255 Then
                        'System realtime messages, not supported.
                    Else
                        'Unknown message.
                        Throw New FileFormatException("Unknown MIDI message.")
                    End If
                End While

                ' Notes still sounding at the end of the track, such as drum notes written without
                ' a note-off, end there.
                For i As Integer = 0 To noteStart.Length - 1
                    ' Lengths run to the tick of the last event read in the chunk.
                    If noteStart(i) >= 0 Then part.Notes.Add(New DOM.Note(noteStart(i) / division / 4, (position - noteStart(i)) / division / 4, i, noteVelocity(i)))
                Next

                ' Tracks without notes, such as a tempo-only or name-only track, are not added, so
                ' the project can hold fewer tracks than the header declared.
                If part.Notes.Count <> 0 Then
                    track.Parts.Add(part)
                    ' Drum tracks keep their own icon. Other tracks take the icon listed for their
                    ' InstrumentCode.
                    If track.Type = DOM.TrackPartType.MIDI Then track.Icon = Instruments.Instruments(track.InstrumentCode).Icon
                    proj.Tracks.Add(track)
                End If
            Next
            Return proj
        Catch
            ' The track being parsed when an error occurs is lost, because tracks are added only
            ' after their event loop completes. Earlier tracks stay in the returned project.
            Return proj
        Finally
            ' Runs on every path, so the caller's stream is closed even after a successful read.
            s.Close()
        End Try
    End Function

    ''' <summary>
    ''' Decodes a variable-length quantity. Each byte contributes 7 bits, most significant first,
    ''' and a set high bit means another byte follows. Bytes 81 48 give 1 * 128 + 72 = 200. A fifth
    ''' continuation byte raises FileFormatException, so at most five bytes are accepted.
    ''' </summary>
    Private Function ReadVarLength(ByVal b As IO.BinaryReader) As Int64
        Dim total As Int64 = 0
        Dim i As Integer = 0
        While True
            Dim byt As Byte = b.ReadByte()
            ' The partial sum is shifted before the next byte is added, so the final byte needs no
            ' shift.
            If byt And &H80 Then
                total = (total Or (byt And &H7F)) << 7
            Else
                total = total + byt
                Exit While
            End If
            i += 1
            If i > 4 Then
                Throw New FileFormatException("Invalid variable time difference.")
            End If
        End While
        Return total
    End Function
End Module
