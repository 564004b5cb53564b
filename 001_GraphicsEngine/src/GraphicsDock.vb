''' <summary>
''' Where Dock places objects in the composition.
''' </summary>
Public Enum GraphicsDock
    Fill
    Top
    Left
    Right
    Bottom
End Enum
