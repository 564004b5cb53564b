''' <summary>
''' Adds no animations for any event type, so the timeline is left unchanged; it is registered as
''' "None".
''' </summary>
<GraphicsAnimationBuilderXML("None", GraphicsAnimationBuilderType.All, True)> _
Public Class NoneTransition
    Inherits GraphicsAnimationBuilder
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
    End Sub

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
