''' <summary>
''' Draws an outline of width 2 in white on a transparent surface, inset 5% from each edge so it
''' frames the middle 90% of the width and height.
''' </summary>
<GraphicsXML("SafeArea", True)> _
Public Class SafeAreaObject
	Inherits GraphicsObject

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
	End Sub

	Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
		ctx.Clear(Surface, ColorF.Transparent)
		ctx.BeginRender(Surface)
		Using brush As New GraphicsBrush(m_Composition)
			brush.Type = GraphicsBrushType.Color
			brush.Color = ColorF.White
			Using border As New GraphicsStrokeStyle(m_Composition)
				' Example: a 1920x1080 surface gives the rectangle (96, 54, 1728, 972). The brush
				' and stroke style are disposed right after the draw.
				ctx.DrawRectangle(New GraphicsRectangleProperties With { _
					.StrokeStyle = border, .Brush = brush, _
					.StrokeWidth = 2, _
					.Rectangle = New GraphicsRectangleF(CSng(Surface.Size.Width * (5 / 100)), CSng(Surface.Size.Height * (5 / 100)), CSng(Surface.Size.Width * (90 / 100)), CSng(Surface.Size.Height * (90 / 100)))})
			End Using
		End Using
		ctx.EndRender()
	End Sub


End Class
