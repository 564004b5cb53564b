''' <summary>
''' Builds endless rotation animations on Transform.Rotate axes, each with an infinite stop position
''' and a Change of one full turn in radians scaled by the builder's speed. Direction picks the axes
''' and signs. Center spins Z, Top and Bottom spin Y, Left and Right spin X, and diagonals combine Y
''' and X.
''' </summary>
<GraphicsAnimationBuilderXML("RotateContinuous", GraphicsAnimationBuilderType.Continuous, True)> _
Public Class RotateContinuousTransition
	Inherits DirectionBuilder

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
	End Sub

	Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
		Dim animX As GraphicsAnimation = CreateAnimation()
		animX.Property = "Transform.Rotate.X"
		animX.StopPosition = GraphicsAnimation.INFINITE_DURATION
		Dim animY As GraphicsAnimation = CreateAnimation()
		animY.Property = "Transform.Rotate.Y"
		animY.StopPosition = GraphicsAnimation.INFINITE_DURATION
		Dim animZ As GraphicsAnimation = CreateAnimation()
		animZ.Property = "Transform.Rotate.Z"
		animZ.StopPosition = GraphicsAnimation.INFINITE_DURATION
		' Example: a speed of 0.5 gives a Change magnitude of pi radians, half a turn.
		Dim scale As Single = Me.GetSpeed * GraphicsHelper.DegreesToRadians(360)
		Select Case Direction
			Case GraphicsDirection.Center
				animZ.Change -= scale
				t.Animations.Add(animZ)
			Case GraphicsDirection.Top
				animY.Change = -scale
				t.Animations.Add(animY)
			Case GraphicsDirection.TopLeft
				animY.Change = -scale
				t.Animations.Add(animY)
				animX.Change = -scale
				t.Animations.Add(animX)
			Case GraphicsDirection.TopRight
				animY.Change = -scale
				t.Animations.Add(animY)
				animX.Change = scale
				t.Animations.Add(animX)
			Case GraphicsDirection.Bottom
				animY.Change = scale
				t.Animations.Add(animY)
			Case GraphicsDirection.BottomLeft
				animY.Change = scale
				t.Animations.Add(animY)
				animX.Change = -scale
				t.Animations.Add(animX)
			Case GraphicsDirection.BottomRight
				animY.Change = scale
				t.Animations.Add(animY)
				animX.Change = scale
				t.Animations.Add(animX)
			Case GraphicsDirection.Right
				animX.Change = scale
				t.Animations.Add(animX)
			' Covers Left and any unlisted direction, turning X negatively, the opposite of Right.
			Case Else
				animX.Change = -scale
				t.Animations.Add(animX)
		End Select
	End Sub


End Class
