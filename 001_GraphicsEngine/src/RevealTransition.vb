''' <summary>
''' Builds a reveal by animating the object's Crop.Range from a collapsed range on the chosen edge,
''' corner or center to the crop range the object already has. The Center direction also animates
''' Crop.Feather from zero to its current value. CenterAxis chooses whether the center start is a
''' line along one axis or a single point. Reversed events reverse the animations and hold the end
''' value; otherwise each animation holds its start value until it begins.
''' </summary>
<GraphicsAnimationBuilderXML("Reveal", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class RevealTransition
	Inherits DirectionBuilder

	Public Const CENTER_AXIS_PROPERTY As String = "CenterAxis"

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		AddProperty(RevealTransition.CENTER_AXIS_PROPERTY, GraphicsAxis.Both)
	End Sub

	Public Property CenterAxis() As GraphicsAxis
		Get
			Return GetProperty(RevealTransition.CENTER_AXIS_PROPERTY).Value
		End Get
		Set(ByVal value As GraphicsAxis)
			GetProperty(RevealTransition.CENTER_AXIS_PROPERTY).Value = value
		End Set
	End Property

	Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
		Dim anim As GraphicsAnimation = CreateAnimation()
		anim.Property = "Crop.Range"
		' The object's static range is the end state, so the reveal finishes exactly at the crop
		' the object is set to.
		Dim toValue As GraphicsRange = o.Crop.GetProperty("Range").StaticValue
		anim.To = toValue
		Select Case Direction
			Case GraphicsDirection.Center
				Select Case CenterAxis
					Case GraphicsAxis.Y
						anim.From = New GraphicsRange(0, 0.5, 1, 0.5)
					Case GraphicsAxis.X
						anim.From = New GraphicsRange(0.5, 0, 0.5, 1)
					Case Else
						' Both axes, the default, start from the single middle point.
						anim.From = New GraphicsRange(0.5, 0.5, 0.5, 0.5)
				End Select
				Dim pfeather As GraphicsProperty = o.Crop.GetProperty("Feather")
				Dim fanim As GraphicsAnimation = CreateAnimation()
				fanim.Property = "Crop.Feather"
				fanim.To = pfeather.StaticValue
				fanim.From = New GraphicsRange(0, 0, 0, 0)
				If GetReverse(e) Then
					fanim.PostAction = GraphicsAnimationAction.Hold
					fanim.Reverse()
				Else
					fanim.PreAction = GraphicsAnimationAction.Hold
				End If
				t.Animations.Add(fanim)
			Case GraphicsDirection.Top
				anim.From = New GraphicsRange(0, 0, 1, 0)
			Case GraphicsDirection.TopLeft
				anim.From = New GraphicsRange(0, 0, 0, 0)
			Case GraphicsDirection.TopRight
				anim.From = New GraphicsRange(1, 0, 1, 0)
			Case GraphicsDirection.Bottom
				anim.From = New GraphicsRange(0, 1, 1, 1)
			Case GraphicsDirection.BottomLeft
				anim.From = New GraphicsRange(0, 1, 0, 1)
			Case GraphicsDirection.BottomRight
				anim.From = New GraphicsRange(1, 1, 1, 1)
			Case GraphicsDirection.Right
				anim.From = New GraphicsRange(1, 0, 1, 1)
			' Covers Left and any direction not listed above.
			Case Else
				anim.From = New GraphicsRange(0, 0, 0, 1)
		End Select
		If GetReverse(e) Then
			anim.PostAction = GraphicsAnimationAction.Hold
			anim.Reverse()
		Else
			anim.PreAction = GraphicsAnimationAction.Hold
		End If
		t.Animations.Add(anim)
	End Sub

End Class
