''' <summary>
''' Stage of the effect graph; the stages run in this order.
''' </summary>
Public Enum GraphicsEffectMode
    ''' <summary>On the object.</summary>
    Replace
    ''' <summary>On the Replace result, composited under it.</summary>
    Shadow
    ''' <summary>On the combined result.</summary>
    Finish
End Enum
