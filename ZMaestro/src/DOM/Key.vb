Namespace DOM
''' <summary>
''' The key of a project or a part. Members run in semitone order from C, so the difference of two
''' keys is the number of semitones between them (see Part.Transpose).
''' </summary>
<Serializable()> _
Public Enum Key
    C
    CSharp
    D
    DSharp
    E
    F
    FSharp
    G
    GSharp
    A
    ASharp
    B
End Enum
End Namespace
