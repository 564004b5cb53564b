''' <summary>
''' How a bitmap brush fills beyond its bitmap.
''' </summary>
Public Enum GraphicsWrap
    Mirror
    Clamp
End Enum
