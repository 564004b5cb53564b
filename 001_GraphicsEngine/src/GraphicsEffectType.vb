''' <summary>
''' Kind of effect. None effects are skipped.
''' </summary>
Public Enum GraphicsEffectType
    None = 0
    ''' <summary>Joins two effect stages.</summary>
    Composite
    Shadow
    Reflection
    Rotate
    FlipHorizontal
    FlipVertical
End Enum
