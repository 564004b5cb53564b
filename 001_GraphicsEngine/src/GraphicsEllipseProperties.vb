''' <summary>
''' What GraphicsContext.DrawEllipse draws: an ellipse around Point with Radius on each axis.
''' </summary>
Public Structure GraphicsEllipseProperties
    Public Point As GraphicsVector2
    Public Radius As GraphicsVector2
    Public Brush As GraphicsBrush
    Public StrokeWidth As Single
    Public StrokeStyle As GraphicsStrokeStyle
End Structure
