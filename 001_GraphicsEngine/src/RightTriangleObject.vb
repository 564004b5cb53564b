''' <summary>
''' A triangle with m_RightAngle set. All geometry comes from TriangleObjectBase.
''' </summary>
<GraphicsXML("RightTriangle", True)> _
Public Class RightTriangleObject
	Inherits TriangleObjectBase

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		m_RightAngle = True
	End Sub
End Class
