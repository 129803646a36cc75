Namespace Playback.LowLevel
''' <summary>
''' At relevant times during playback, fired with additional data.
''' </summary>
Public Enum MIDIStatusMessages As Byte
    ''' <summary>
    ''' Values are the upper four bits of a MIDI status byte, with the channel in the lower four, so
    ''' NoteOn on channel index 2 is &amp;H92. ChannelModeMessage shares &amp;HB with
    ''' ControllerChange.
    ''' </summary>
    None = 0
    ''' <summary>Immediately stop a MIDI note.</summary>
    NoteOff = &H8
    ''' <summary>Play a MIDI note.</summary>
    NoteOn = &H9
    ''' <summary>Change velocity of a note.</summary>
    PolyphonicKeyPressure = &HA
    ''' <summary>Controller changes a property on the channel.</summary>
    ControllerChange = &HB
    ''' <summary>Change the instrument for all notes on the channel.</summary>
    ProgramChange = &HC
    ''' <summary>Change velocity of all notes on a channel.</summary>
    ChannelPressure = &HD
    ''' <summary>Bend all notes from the instrument on the channel.</summary>
    PitchBend = &HE
    ''' <summary>Status update message (see ControllerChange)</summary>
    ChannelModeMessage = &HB
End Enum

End Namespace
