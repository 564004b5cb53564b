''' <summary>
''' How an image sequence advances.
''' </summary>
Public Enum GraphicsBitmapPositionMode
    Stretched
    Looped
End Enum
