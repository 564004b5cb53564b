''' <summary>
''' Builds a one-turn spin that ends at the object's current rotation. Two separate Select blocks
''' let diagonal directions add both a Y and an X animation. Top and Bottom add only Y, Left and
''' Right only X, and Center only Z.
''' </summary>
<GraphicsAnimationBuilderXML("Rotate", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class RotateTransition
	Inherits DirectionBuilder

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
	End Sub

	Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
		' Static rotation per axis, in radians since a converted angle is added to it; each
		' animation returns to this value.
		Dim r As GraphicsVector = o.Transform.GetProperty("Rotate").StaticValue
		Select Case Direction
			Case GraphicsDirection.Top, GraphicsDirection.TopLeft, GraphicsDirection.TopRight
				t.Animations.Add(CreateRotateAnimation(e, o, "Y", r.Y, 360))
			Case GraphicsDirection.Bottom, GraphicsDirection.BottomLeft, GraphicsDirection.BottomRight
				t.Animations.Add(CreateRotateAnimation(e, o, "Y", r.Y, -360))
		End Select
		Select Case Direction
			Case GraphicsDirection.Center
				t.Animations.Add(CreateRotateAnimation(e, o, "Z", r.Z, 360))
			Case GraphicsDirection.TopLeft, GraphicsDirection.BottomLeft, GraphicsDirection.Left
				t.Animations.Add(CreateRotateAnimation(e, o, "X", r.X, 360))
			Case GraphicsDirection.TopRight, GraphicsDirection.BottomRight, GraphicsDirection.Right
				t.Animations.Add(CreateRotateAnimation(e, o, "X", r.X, -360))
		End Select
	End Sub

	Private Function CreateRotateAnimation(ByVal e As GraphicsEventType, ByVal o As GraphicsObject, ByVal propName As String, ByVal value As Single, ByVal degrees As Single) As GraphicsAnimation
		Dim anim As GraphicsAnimation = CreateAnimation()
		anim.Property = "Transform.Rotate." & propName
		' Starts one full turn away from the rest angle. Example: r.Y 0.5 with 360 degrees gives
		' From about 6.78 and To 0.5. Reversed events swap this so the object spins away and holds
		' the end.
		anim.From = value + GraphicsHelper.DegreesToRadians(degrees)
		anim.To = value
		If GetReverse(e) Then
			anim.PostAction = GraphicsAnimationAction.Hold
			anim.Reverse()
		Else
			anim.PreAction = GraphicsAnimationAction.Hold
		End If
		Return anim
	End Function

End Class
