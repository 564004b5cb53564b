''' <summary>
''' Reading direction of text. RightToLeft swaps left and right alignment.
''' </summary>
Public Enum GraphicsReadingDirection
    LeftToRight
    RightToLeft
End Enum
