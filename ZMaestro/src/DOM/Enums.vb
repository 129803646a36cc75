Namespace DOM
#Region "Track Parts"
''' <summary>The type of a Track Part</summary>
Public Enum TrackPartType
    ''' <summary>MIDI note sequence.</summary>
    MIDI
    ''' <summary>Audio</summary>
    Audio
    ''' <summary>MIDI note sequence formatted as drums (each octave is a different note)</summary>
    MIDIDrum
    ''' <summary>Video animation.</summary>
    Video
    ''' <summary>Text placement.</summary>
    [Text]
End Enum
#End Region

#Region "Timelines"
''' <summary>The type of a Timeline</summary>
Public Enum TimelineType
    ''' <summary>None</summary>
    None
    ''' <summary>How loud or quiet the track is. All points are measured as a multiplier of the track's set volume.  0 is silent, 1 is the track's set volume, higher values are louder.</summary> 
    Volume
    ''' <summary>Which ear certain sounds from the track should be coming out of; -1 for left to 1 for right.</summary>
    Pan
End Enum

''' <summary>Types of fades between keyframes on timelines.</summary> 
Public Enum FadeType
    ''' <summary>Gradual fade, progress doesn't change over time</summary> 
    Linear
    ''' <summary>Sharp change, then quick fade</summary> 
    Exponential
    ''' <summary>Immediate change, then gradual fade</summary> 
    Logarithmic
    ''' <summary>S shape, then reverse S</summary>
    Cosine
    ''' <summary>Immediate change</summary>
    Edge
End Enum
#End Region
End Namespace
