''' <summary>
''' How an image object places its bitmap.
''' </summary>
Public Enum GraphicsBitmapSizeMode
    ''' <summary>Keeps the aspect ratio.</summary>
    Centered
    ''' <summary>Pixel size from the top-left.</summary>
    Normal
    ''' <summary>Fills the object.</summary>
    Stretch
End Enum
