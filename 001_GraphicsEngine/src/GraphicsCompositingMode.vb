''' <summary>
''' How a model is blended onto its target.
''' </summary>
Public Enum GraphicsCompositingMode
    Blend
End Enum
