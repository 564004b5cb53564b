''' <summary>
''' Which dimensions of a text object follow its text.
''' </summary>
Public Enum GraphicsAutoSize
    Fixed
    Width
    Height
    WidthAndHeight
End Enum
