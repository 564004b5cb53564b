''' <summary>
''' Adds a fixed animation that keeps the object's Visible property at False. Hold before and after
''' the run keeps the object hidden outside the animated range as well. It is registered as
''' "Hidden".
''' </summary>
<GraphicsAnimationBuilderXML("Hidden", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class HiddenTransition
    Inherits GraphicsAnimationBuilder
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim animation As GraphicsAnimation = CreateAnimation()
        Dim p As GraphicsProperty = o.GetProperty("Visible")
        animation.Property = p.Name
        animation.From = False
        animation.To = False
        animation.PreAction = GraphicsAnimationAction.Hold
        animation.PostAction = GraphicsAnimationAction.Hold
        t.Animations.Add(animation)
    End Sub

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
