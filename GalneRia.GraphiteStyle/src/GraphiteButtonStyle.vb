''' <summary>
''' Button kinds: a plain push button, a split button or a drop-down button.
''' </summary>
Public Enum GraphiteButtonStyle
    PushButton
    SplitButton
    DropDownButton
End Enum
