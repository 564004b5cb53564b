''' <summary>
''' Which edges of an object the editor's alignment guides follow while it is moved or resized.
''' </summary>
Public Enum GraphicsAlignmentMode
    None
    Location
    TopSize
    BottomSize
    LeftSize
    RightSize
    TopLeftSize
    TopRightSize
    BottomLeftSize
    BottomRightSize
End Enum
