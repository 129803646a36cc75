Namespace DOM
''' <summary>
''' Represents a method that returns void and takes nothing.
''' </summary>
Public Delegate Sub EmptyMethod()
End Namespace
