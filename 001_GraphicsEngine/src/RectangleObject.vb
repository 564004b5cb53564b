''' <summary>
''' Renders a filled and optionally outlined rectangle whose corners are shaped by the radius from
''' the base. It adds a corner style property, and changing the style requests a new render.
''' </summary>
<GraphicsXML("Rectangle", True)> _
Public Class RectangleObject
	Inherits RadiusObjectBase

	Public Const CORNER_STYLE_PROPERTY As String = "Style"

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		' New rectangles start with a red fill.
		Fill.Color = ColorF.Red
		AddProperty(RectangleObject.CORNER_STYLE_PROPERTY, GraphicsCornerStyle.Rounded)
	End Sub

	Public Property CornerStyle() As GraphicsCornerStyle
		Get
			Return GetProperty(RectangleObject.CORNER_STYLE_PROPERTY).Value
		End Get
		Set(ByVal value As GraphicsCornerStyle)
			GetProperty(RectangleObject.CORNER_STYLE_PROPERTY).Value = value
		End Set
	End Property

	Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
		If e.Property.Name = RectangleObject.CORNER_STYLE_PROPERTY Then
			Invalidate(InvalidatedType.Render)
		End If
		MyBase.OnPropertyChanged(e)
	End Sub

	Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
		Dim props As GraphicsRectangleProperties = Nothing
		props.Brush = Fill
		props.Rectangle.X = 0
		props.Rectangle.Y = 0
		props.Rectangle.Width = Width
		props.Rectangle.Height = Height
		props.Radius = Radius
		props.StrokeWidth = StrokeThickness
		props.StrokeStyle = StrokeStyle
		props.CornerStyle = CornerStyle
		' With a visible stroke, the rectangle is inset by half the stroke width on each side so
		' an outline centered on the edge stays inside the surface. Because the fill shares props,
		' it is inset too. Example: width 100 and stroke 4 give X 2 and width 96.
		If StrokeBrush <> Nothing AndAlso StrokeBrush.Type <> GraphicsBrushType.None AndAlso props.StrokeWidth > 0 Then
			props.Rectangle.X = props.StrokeWidth / 2
			props.Rectangle.Y = props.StrokeWidth / 2
			props.Rectangle.Width -= props.StrokeWidth
			props.Rectangle.Height -= props.StrokeWidth
		End If
		ctx.Clear(Surface, ColorF.Transparent)
		ctx.BeginRender(Surface)
		If props.Brush <> Nothing Then
			ctx.FillRectangle(props)
		End If
		If props.StrokeWidth > 0 Then
			' Reuses props with the stroke brush, so fill and outline share the same geometry and
			' corner settings.
			props.Brush = StrokeBrush
			If props.Brush <> Nothing Then
				ctx.DrawRectangle(props)
			End If
		End If
		ctx.EndRender()
	End Sub

End Class
