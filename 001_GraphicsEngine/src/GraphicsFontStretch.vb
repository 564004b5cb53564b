''' <summary>
''' Stretch of a font face.
''' </summary>
Public Enum GraphicsFontStretch
    Normal
End Enum
