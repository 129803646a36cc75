' Names interpolation kinds; the members take implicit values 0 to 3 in declared order.
Namespace Playback
Public Enum InterpolationType
    None
    Linear
    Cubic
    SeventhOrder
End Enum
End Namespace
