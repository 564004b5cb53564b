''' <summary>
''' Vertical alignment of text.
''' </summary>
Public Enum GraphicsVerticalAlign
    Top
    Center
    Bottom
End Enum
