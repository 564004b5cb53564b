''' <summary>
''' Gradient kinds. The values equal GraphicsBrushType.LinearGradient and RadialGradient.
''' </summary>
Public Enum GraphicsGradientType
    Linear = GraphicsBrushType.LinearGradient
    Radial = GraphicsBrushType.RadialGradient
End Enum
