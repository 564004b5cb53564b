''' <summary>
''' Renders text as extruded 3D geometry with a default depth of 20 over a blue fill. Each render
''' paints the fill rectangle on the surface. It then builds text vertices on the device from the
''' font and layout properties and the formatted text held in m_Text.
''' </summary>
<GraphicsXML("Text3D", True)> _
Public Class Text3DObject
	Inherits TextObjectBase

	Private m_Text As String

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		Depth = 20
		Fill.Color = ColorF.Blue
	End Sub

	Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
		Dim rect As GraphicsRectangleProperties = Nothing
		rect.Brush = Fill
		rect.Rectangle.X = 0
		rect.Rectangle.Y = 0
		rect.Rectangle.Width = Width
		rect.Rectangle.Height = Height
		ctx.Clear(Surface, ColorF.Transparent)
		ctx.BeginRender(Surface)
		If rect.Brush <> Nothing Then ctx.FillRectangle(rect)
		ctx.EndRender()

		Dim Props As New GraphicsTextPropertiesBase
		Props.FontFamily = FontFamily
		Props.FontSize = FontSize
		Props.FontStyle = FontStyle
		Props.FontWeight = FontWeight
		Props.VerticalAlign = VerticalAlign
		Props.TextAlign = TextAlign
		Props.Width = Width
		Props.Height = Height
		Props.Depth = Depth
		Props.Effect = TextEffect
		Props.LineSpacing = LineSpacing
		Props.ImportDecorations(TextDecorations)
		Props.WordWrapping = WordWrapping
		Props.ReadingDirection = ReadingDirection
		Geometry.CustomVertexDescription = m_Composition.Device.CreateTextVertex(Props, m_Text)
	End Sub

	''' <summary>
	''' Stores the formatted text and requests a render only when it differs from the current value,
	''' so repeated assignments do no work.
	''' </summary>
	Protected Overrides Sub SetText(ByVal value As String)
		Dim t As String = FormatText(value)
		If t <> m_Text Then
			m_Text = t
			Invalidate(InvalidatedType.Render)
		End If
	End Sub

	Protected Overrides Sub ResetText()
		Invalidate(InvalidatedType.Render)
	End Sub

End Class
