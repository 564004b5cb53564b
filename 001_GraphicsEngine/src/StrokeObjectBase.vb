''' <summary>
''' Adds an outline to brush-based objects through three properties: stroke brush, thickness and
''' style. New objects get a white brush and a default style, but thickness starts at 0, so no
''' outline shows until it is raised. A change to any of the three requests a new render, and all
''' changes still pass to the base.
''' </summary>
Public MustInherit Class StrokeObjectBase
	Inherits BrushObjectBase

	Public Const STROKE_BRUSH_PROPERTY As String = "Stroke"
	Public Const STROKE_THICKNESS_PROPERTY As String = "StrokeThickness"
	Public Const STROKE_STYLE_PROPERTY As String = "StrokeStyle"

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		' Brush and style are registered by type and then given instances below. The properties
		' must exist first because the setters look them up by name.
		AddProperty(StrokeObjectBase.STROKE_BRUSH_PROPERTY, GetType(GraphicsBrush))
		AddProperty(StrokeObjectBase.STROKE_THICKNESS_PROPERTY, 0.0F)
		AddProperty(StrokeObjectBase.STROKE_STYLE_PROPERTY, GetType(GraphicsStrokeStyle))

		StrokeBrush = New GraphicsBrush(c)
		' Sets the colour on the brush just stored, read back through the getter.
		StrokeBrush.Color = ColorF.White
		StrokeStyle = New GraphicsStrokeStyle(c)
	End Sub

	<System.ComponentModel.Category("Brush")> _
	Public Property StrokeThickness() As Single
		Get
			Return GetPropertySingle(StrokeObjectBase.STROKE_THICKNESS_PROPERTY)
		End Get
		Set(ByVal value As Single)
			SetPropertySingle(StrokeObjectBase.STROKE_THICKNESS_PROPERTY, value)
		End Set
	End Property

	<System.ComponentModel.Category("Brush")> _
	Public Property StrokeBrush() As GraphicsBrush
		Get
			Return CType(GetProperty(StrokeObjectBase.STROKE_BRUSH_PROPERTY).Value, GraphicsBrush)
		End Get
		Set(ByVal value As GraphicsBrush)
			GetProperty(StrokeObjectBase.STROKE_BRUSH_PROPERTY).Value = value
		End Set
	End Property

	<System.ComponentModel.Category("Brush")> _
	Public Property StrokeStyle() As GraphicsStrokeStyle
		Get
			Return CType(GetProperty(StrokeObjectBase.STROKE_STYLE_PROPERTY).Value, GraphicsStrokeStyle)
		End Get
		Set(ByVal value As GraphicsStrokeStyle)
			GetProperty(StrokeObjectBase.STROKE_STYLE_PROPERTY).Value = value
		End Set
	End Property

	Public Overloads Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
		Dim prop As GraphicsProperty = e.Property
		If prop.Name = StrokeObjectBase.STROKE_BRUSH_PROPERTY _
		Or prop.Name = StrokeObjectBase.STROKE_THICKNESS_PROPERTY _
		Or prop.Name = StrokeObjectBase.STROKE_STYLE_PROPERTY _
		Then
			Invalidate(InvalidatedType.Render)
		End If
		MyBase.OnPropertyChanged(e)
	End Sub

End Class
