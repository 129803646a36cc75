''' <summary>
''' Contract for a scrollbar. It exposes the position, total, visible flag and size, and links to
''' the scrollable control it drives.
''' </summary>
Public Interface IScrollbar

    Property ScrollPosition() As Integer
    Property ScrollTotal() As Integer
    Property ScrollVisible() As Boolean
    Property ScrollSize() As Integer

    Property ScrollableControl() As CustomScrollableControl

End Interface
