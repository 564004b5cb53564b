''' <summary>
''' Direction of a directional transition.
''' </summary>
Public Enum GraphicsDirection
    Left
    Right
    Top
    Bottom
    TopLeft
    TopRight
    BottomLeft
    BottomRight
    Center
End Enum
