''' <summary>
''' The settings of a ticker object.
''' </summary>
Public Interface IGraphicsTicker
    Inherits IGraphicsInterface
    Property Type As GraphicsTickerType
    Property Direction As GraphicsTickerDirection
    Property Speed As Single
End Interface
