''' <summary>
''' How a bitmap brush is sized.
''' </summary>
Public Enum GraphicsSizeMode
    Stretch
End Enum
