''' <summary>
''' One decoration line of a text layout.
''' </summary>
Public Structure GraphicsTextDecorationProperties
    Public Location As GraphicsTextDecorationLocation
    Public FillBrush As GraphicsBrush
    Public StrokeBrush As GraphicsBrush
    Public StrokeStyle As GraphicsStrokeStyle
    Public StrokeThickness As Single
End Structure
