''' <summary>
''' This is a plain holder with no validation, so any field may be Nothing and StrokeWidth defaults
''' to 0.
''' </summary>
Public Class GraphicsDrawShapeProperties
    ''' <summary>The shape to draw</summary>
    Public Shape As GraphicsShape

    ''' <summary>The brush with which the shape will be filled</summary>
    Public FillBrush As GraphicsBrush

    ''' <summary>The brush with which the outline will be drawn</summary>
    Public StrokeBrush As GraphicsBrush

    ''' <summary>The stroke width of the outline</summary>
    Public StrokeWidth As Single

    ''' <summary>Defines how the outline will look</summary>
    Public StrokeStyle As GraphicsStrokeStyle

    Public Sub New()
    End Sub
End Class
