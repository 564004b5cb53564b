''' <summary>
''' Kind of brush.
''' </summary>
Public Enum GraphicsBrushType
    None = 0
    Color
    LinearGradient
    RadialGradient
    Bitmap
End Enum
