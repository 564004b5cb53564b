''' <summary>
''' Perspective of a model.
''' </summary>
Public Enum GraphicsPerspective
    Offset
End Enum
