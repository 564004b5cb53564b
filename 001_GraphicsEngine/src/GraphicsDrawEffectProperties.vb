''' <summary>
''' What GraphicsContext.DrawEffect draws: the output of an effect graph.
''' </summary>
Public Structure GraphicsDrawEffectProperties
    Public Surface As GraphicsEffectSurface
End Structure
