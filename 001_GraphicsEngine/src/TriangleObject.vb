''' <summary>
''' Draws a triangle that fills the object's render area. TriangleObject is the concrete type,
''' registered for XML as "Triangle", and all behaviour sits in the base class. The base's
''' constructor sets the fill colour to green. When m_RightAngle is False the base draws an
''' isosceles triangle with its base along the bottom edge and its apex at the top centre. When
''' m_RightAngle is True it draws a right triangle with the right angle at the bottom-left corner.
''' Rendering is skipped when the width or height is zero or negative. Otherwise the surface is
''' cleared to transparent and the shape is drawn with the fill brush, stroke brush, stroke width
''' and stroke style.
''' </summary>
<GraphicsXMLAttribute("Triangle", True)> Public Class TriangleObject
    Inherits TriangleObjectBase
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
Public MustInherit Class TriangleObjectBase
    Inherits StrokeObjectBase
    Protected m_RightAngle As Boolean = False
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        Fill.Color = ColorF.Green
    End Sub
    Private Function CalculatePadding(ByVal r As GraphicsRectangleF, ByVal sw As Single) As GraphicsRectangleF
        sw = sw / 2
        Dim angle As Single = CType(Math.Atan2(r.Width / 2, r.Height), Single)
        Dim h As Single = sw
        h = CType(h / Math.Sin(angle), Single)
        Dim x1 As Double = System.Math.PI / 2 - angle
        Dim w As Single = sw
        w = CType(w / Math.Sin(x1), Single)
        Return New GraphicsRectangleF(w, h, w * 2, h + sw)
    End Function

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        Dim s As New GraphicsDrawShapeProperties
        s.FillBrush = Fill
        s.StrokeBrush = StrokeBrush
        s.StrokeWidth = StrokeThickness
        s.StrokeStyle = StrokeStyle
        Dim r As New GraphicsRectangleF(0, 0, RenderWidth, RenderHeight)
        If Not (r.Width <= 0 Or r.Height <= 0) Then
            Using pth As New GraphicsShape(m_Composition)
                Dim ps As New GraphicsShapeProperties
                If m_RightAngle Then
                    ps.Points = New GraphicsVector2() _
                       {New GraphicsVector2(r.Left, r.Top), _
                        New GraphicsVector2(r.Left, r.Bottom), _
                        New GraphicsVector2(r.Right, r.Bottom)}
                Else
                    ps.Points = New GraphicsVector2() _
                      {New GraphicsVector2(r.Left, r.Bottom), _
                       New GraphicsVector2(r.Right, r.Bottom), _
                       New GraphicsVector2(r.X + (r.Width / 2), r.Top)}
                End If
                pth.FromProperties(ps)
                s.Shape = pth
                ctx.Clear(Surface, ColorF.Transparent)
                ctx.BeginRender(Surface)
                ctx.DrawFillShape(s)
                ctx.EndRender()
            End Using
        End If

    End Sub
End Class
