''' <summary>
''' Easing of an animation.
''' </summary>
Public Enum GraphicsInterpolation
    Linear = 0
    CubicEasingIn
    CubicEasingOut
    CubicEasingInOut
    BounceIn
    BounceOut
End Enum
