''' <summary>
''' A ToolStripButton subclass that adds no behaviour of its own.
''' </summary>
Public Class GraphiteToolStripButton
    Inherits ToolStripButton

End Class
