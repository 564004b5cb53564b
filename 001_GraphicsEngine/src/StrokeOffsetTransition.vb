''' <summary>
''' Offset transition bound to "Stroke" by passing that name to the base constructor.
''' </summary>
<GraphicsAnimationBuilderXML("StrokeOffset", GraphicsAnimationBuilderType.Continuous, True)> _
	Public Class StrokeOffsetTransition
		Inherits OffsetTransition

		Public Sub New(ByVal c As GraphicsCompositionBase)
			MyBase.New(c, "Stroke")
		End Sub

	End Class
