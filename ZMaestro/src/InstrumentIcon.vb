''' <summary>Determines the type of icon displayed for an instrument.</summary>
<Serializable()>
Public Enum InstrumentIcon
    ''' <summary>
    ''' Members are numbered from 0 in declaration order. Inserting or reordering members changes
    ''' the number behind each icon.
    ''' </summary>
    generic
    drum
    clarinet
    synthpad
    trumpet
    keyboard
    flute
    acousticguitar
    rockguitar
    audio
    cello
End Enum
