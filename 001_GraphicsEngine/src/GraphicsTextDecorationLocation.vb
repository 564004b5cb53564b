''' <summary>
''' Where a text decoration line is drawn.
''' </summary>
Public Enum GraphicsTextDecorationLocation
    Underline
    StrikeThrough
End Enum
