Namespace ZPixel
    Public Module GraphicsUtils
    End Module
End Namespace
