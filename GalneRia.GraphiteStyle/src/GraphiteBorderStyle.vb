''' <summary>
''' Outset is declared first, so it is 0 and the default value.
''' </summary>
Public Enum GraphiteBorderStyle
    Outset
    Inset
    Flat
    SquaredInset
    ''' <summary>A raised panel with square corners.</summary>
    Panel
    ''' <summary>Filled with the workspace colour (as behind the editors), without a border.</summary>
    WorkspaceInactive
End Enum
