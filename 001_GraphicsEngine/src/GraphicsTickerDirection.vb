''' <summary>
''' Direction a ticker moves. Bottom and the values after it are vertical.
''' </summary>
Public Enum GraphicsTickerDirection
    Left
    Right
    Bottom
    Top
End Enum
