''' <summary>
''' What GraphicsContext.DrawLine draws: a line from Point0 to Point1.
''' </summary>
Public Structure GraphicsLineProperties
    Public Point0 As GraphicsVector2
    Public Point1 As GraphicsVector2
    Public Brush As GraphicsBrush
    Public StrokeWidth As Single
    Public StrokeStyle As GraphicsStrokeStyle
End Structure
