Namespace Playback.LowLevel
''' <summary>
''' MIDI controller numbers, sent as the first data byte of a ControllerChange message.
''' </summary>
Public Enum MIDIControllers As Byte
    BankSelect = 0
    Modulation = 1
    MainVolume = 7
    Pan = 10
    Expression = 11
    Sustain = 64
    ReverbDepth = 91
    ChorusDepth = 93
    AllSoundOff = 120
    ResetAllControllers = 121
    AllNotesOff = 123
End Enum
End Namespace
