' Draws a straight line from StartPoint to EndPoint, both given as fractions of the object's
' dimensions, defaulting to (0,0) and (1,0). The brush, thickness and style come from
' StrokeObjectBase, and the constructor sets the line red with thickness 2. OnRender scales the
' fractional points into the surface inside a margin equal to the stroke width.
Imports System

<GraphicsXMLAttribute("Line", True)> _
Public Class LineObject
    Inherits StrokeObjectBase
    Public Const START_POINT_PROPERTY As String = "StartPoint"
    Public Const END_POINT_PROPERTY As String = "EndPoint"

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(START_POINT_PROPERTY, New GraphicsVector2(0, 0))
        AddProperty(END_POINT_PROPERTY, New GraphicsVector2(1, 0))

        StrokeBrush.Color = ColorF.Red
        StrokeThickness = 2
    End Sub

    Public Property StartPoint() As GraphicsVector2
        Get
            Dim p As Object = GetProperty(START_POINT_PROPERTY).Value
            If p Is Nothing Then Return Nothing
            Return CType(p, GraphicsVector2)
        End Get
        Set(ByVal Value As GraphicsVector2)
            GetProperty(START_POINT_PROPERTY).Value = Value
        End Set
    End Property

    Public Property EndPoint() As GraphicsVector2
        Get
            Dim p As Object = GetProperty(END_POINT_PROPERTY).Value
            If p Is Nothing Then Return Nothing
            Return CType(p, GraphicsVector2)
        End Get
        Set(ByVal Value As GraphicsVector2)
            GetProperty(END_POINT_PROPERTY).Value = Value
        End Set
    End Property

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        ctx.Clear(Surface, ColorF.Transparent)
        ctx.BeginRender(Surface)
        Dim lineProperties As GraphicsLineProperties = New GraphicsLineProperties()
        lineProperties.Brush = StrokeBrush
        lineProperties.StrokeWidth = StrokeThickness
        lineProperties.StrokeStyle = StrokeStyle

        Dim d As GraphicsVector = Dimensions
        ' The drawable area shrinks by the stroke width on each side, and each point is then
        ' offset by that width. On a 100x50 object with width 2, d is 96x46 and EndPoint (1,0)
        ' lands at (98, 2).
        d.X -= lineProperties.StrokeWidth * 2
        d.Y -= lineProperties.StrokeWidth * 2

        lineProperties.Point0 = StartPoint
        lineProperties.Point0.X *= d.X
        lineProperties.Point0.Y *= d.Y
        lineProperties.Point0.X += lineProperties.StrokeWidth
        lineProperties.Point0.Y += lineProperties.StrokeWidth

        lineProperties.Point1 = EndPoint
        lineProperties.Point1.X *= d.X
        lineProperties.Point1.Y *= d.Y
        lineProperties.Point1.X += lineProperties.StrokeWidth
        lineProperties.Point1.Y += lineProperties.StrokeWidth


        ' A zero-width stroke draws nothing, but the surface is still cleared.
        If lineProperties.StrokeWidth > 0 Then
            lineProperties.Brush = StrokeBrush

            If lineProperties.Brush IsNot Nothing Then
                ctx.DrawLine(lineProperties)
            End If
        End If

        ctx.EndRender()
    End Sub
End Class
