''' <summary>
''' Moves the object's Location across the whole composition, from fully outside one side to fully
''' outside the opposite side, so it enters and leaves in one pass. The start side follows
''' Direction, which defaults to Bottom. Z stays fixed, and straight directions keep the other
''' coordinate. Both ends hold, and reversed events run the path backwards.
''' </summary>
<GraphicsAnimationBuilderXML("Scroll", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class ScrollTransition
	Inherits DirectionBuilder

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		Direction = GraphicsDirection.Bottom
		' Marks Bottom as the property's default value, not only its current one.
		GetProperty(DirectionBuilder.DIRECTION_PROPERTY).SetAsDefault()
	End Sub

	Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
		Dim anim As GraphicsAnimation = CreateAnimation()
		anim.Property = "Location"
		' The display size decides how far off the composition the object starts and ends, so none
		' of it shows at either end.
		Dim d As GraphicsRectangleF = o.DisplayBounds
		Select Case Direction
			Case GraphicsDirection.Top
				anim.From = New GraphicsVector(o.X, -d.Height, o.Z)
				anim.To = New GraphicsVector(o.X, m_Composition.Height, o.Z)
			Case GraphicsDirection.TopLeft
				anim.From = New GraphicsVector(-d.Width, -d.Height, o.Z)
				anim.To = New GraphicsVector(m_Composition.Width, m_Composition.Height, o.Z)
			Case GraphicsDirection.TopRight
				anim.From = New GraphicsVector(m_Composition.Width, -d.Height, o.Z)
				anim.To = New GraphicsVector(-d.Width, m_Composition.Height, o.Z)
			Case GraphicsDirection.BottomLeft
				anim.From = New GraphicsVector(-d.Width, m_Composition.Height, o.Z)
				anim.To = New GraphicsVector(m_Composition.Width, -d.Height, o.Z)
			Case GraphicsDirection.BottomRight
				anim.From = New GraphicsVector(m_Composition.Width, m_Composition.Height, o.Z)
				anim.To = New GraphicsVector(-d.Width, -d.Height, o.Z)
			Case GraphicsDirection.Left
				anim.From = New GraphicsVector(-d.Width, o.Y, o.Z)
				anim.To = New GraphicsVector(m_Composition.Width, o.Y, o.Z)
			Case GraphicsDirection.Right
				anim.From = New GraphicsVector(m_Composition.Width, o.Y, o.Z)
				anim.To = New GraphicsVector(-d.Width, o.Y, o.Z)
			Case Else
				' Covers Bottom, Center and any unlisted direction. Example: composition height
				' 1080 and object height 100 move Y from 1080 up to -100.
				anim.From = New GraphicsVector(o.X, m_Composition.Height, o.Z)
				anim.To = New GraphicsVector(o.X, -d.Height, o.Z)
		End Select
		anim.PreAction = GraphicsAnimationAction.Hold
		anim.PostAction = GraphicsAnimationAction.Hold
		If GetReverse(e) Then anim.Reverse()
		t.Animations.Add(anim)
	End Sub


End Class
