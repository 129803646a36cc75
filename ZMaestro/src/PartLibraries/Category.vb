' Defines part-library categories as bit flags, so one value can hold several categories at once.
Namespace PartLibraries
<System.Flags()>
Public Enum Category
    ''' <summary>
    ''' Zero means no category; combining flags adds them, e.g. Calm Or Piano gives 6.
    ''' </summary>
    None = 0
    Intense = 1
    Calm = 2

    Piano = 4
    Guitar = 8
    Strings = 16

    Brass = 32
    Reeds = 64
    Pipes = 128

    Ensemble = 256
    Solo = 512

    Drums = 1024
End Enum
End Namespace
