''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("Bounce", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class BounceTransition
    Inherits FlyTransition

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    ''' <summary>
    ''' </summary>
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        ' The inherited fly animation on Location is built first. This method then adds a second
        ' animation on Location.Y alone.
        MyBase.BuildInternal(t, e, o)
        Dim a As GraphicsAnimation

        a = CreateAnimation()

        Dim d As GraphicsVector = o.GetProperty("Dimensions").StaticValue
        Dim l As GraphicsVector = o.GetProperty("Location").StaticValue
        a.Property = "Location.Y"
        ' The drop starts a third of the object's height above its resting Y. For example, Y 300
        ' and height 90 give From 270 and To 300.
        a.From = l.Y - (d.Y / 3.0F)
        a.To = l.Y
        ' Reversed events use BounceIn with a post-hold and swap the ends. Forward events use
        ' BounceOut with a pre-hold, the same hold pattern the other transitions here use.
        If GetReverse(e) Then
            a.Interpolation = GraphicsInterpolation.BounceIn
            a.PostAction = GraphicsAnimationAction.Hold
            a.Reverse()
        Else
            a.Interpolation = GraphicsInterpolation.BounceOut
            a.PreAction = GraphicsAnimationAction.Hold
        End If
        t.Animations.Add(a)
    End Sub
End Class
