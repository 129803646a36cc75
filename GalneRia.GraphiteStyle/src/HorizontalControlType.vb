''' <summary>
''' [Single] is bracketed because Single is a Visual Basic type keyword.
''' </summary>
Public Enum HorizontalControlType
    Middle
    Right
    Left
    [Single]
    ''' <summary>A free-standing button that shows its frame only while hovered, pushed or checked.</summary>
    Popup
End Enum
