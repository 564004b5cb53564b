''' <summary>
''' Corners of a rectangle with a radius.
''' </summary>
Public Enum GraphicsCornerStyle
    Rounded
    Square
End Enum
