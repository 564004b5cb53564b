''' <summary>
''' Weight of a font face, on the usual 100 to 900 scale.
''' </summary>
Public Enum GraphicsFontWeight
    Regular = 400
    Bold = 700
End Enum
