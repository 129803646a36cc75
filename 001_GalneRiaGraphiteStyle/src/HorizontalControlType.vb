''' <summary>
''' [Single] is bracketed because Single is a Visual Basic type keyword.
''' </summary>
Public Enum HorizontalControlType
    Middle
    Right
    Left
    [Single]
End Enum
