''' <summary>
''' Horizontal alignment of text.
''' </summary>
Public Enum GraphicsTextAlign
    Left
    Center
    Right
    Justify
End Enum
