''' <summary>
''' Whether a model writes the mask, is clipped by it, or neither.
''' </summary>
Public Enum GraphicsMaskMode
    None = 0
    Write
    Read
End Enum
