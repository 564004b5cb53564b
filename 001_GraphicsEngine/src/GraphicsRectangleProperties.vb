''' <summary>
''' What GraphicsContext.DrawRectangle draws.
''' </summary>
Public Structure GraphicsRectangleProperties
    Public Rectangle As GraphicsRectangleF
    Public Brush As GraphicsBrush
    Public StrokeWidth As Single
    Public StrokeStyle As GraphicsStrokeStyle
    ''' <summary>
    ''' Corner radius on each axis; zero gives square corners.
    ''' </summary>
    Public Radius As GraphicsVector2
    Public CornerStyle As GraphicsCornerStyle
End Structure
