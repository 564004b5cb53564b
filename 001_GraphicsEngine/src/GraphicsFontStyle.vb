''' <summary>
''' Slant of a font face.
''' </summary>
Public Enum GraphicsFontStyle
    Normal
    Italic
End Enum
