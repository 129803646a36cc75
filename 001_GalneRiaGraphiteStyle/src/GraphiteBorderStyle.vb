''' <summary>
''' Outset is declared first, so it is 0 and the default value.
''' </summary>
Public Enum GraphiteBorderStyle
    Outset
    Inset
    Flat
    SquaredInset
End Enum
