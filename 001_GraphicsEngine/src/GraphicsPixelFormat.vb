''' <summary>
''' Pixel format of a surface.
''' </summary>
Public Enum GraphicsPixelFormat
    BGRA
End Enum
