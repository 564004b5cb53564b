''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("Blink", GraphicsAnimationBuilderType.Continuous, True)> _
Public Class BlinkContinuousTransition
    Inherits GraphicsAnimationBuilder

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    ''' <summary>
    ''' </summary>
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim x As GraphicsAnimation

        x = CreateAnimation()
        ' The animation drives the Visible property and has no stop position, so it blinks until
        ' something else ends it.
        x.Property = "Visible"
        x.StopPosition = GraphicsAnimation.INFINITE_DURATION
        Dim spd As Single = GetSpeed()
        ' The speed becomes the change fed to the converter. Because the converter flips at each
        ' half unit of accumulated change, a larger speed flips Visible more often.
        x.Change = spd
        ' Each build gets a new converter, because a converter keeps its own accumulated phase.
        x.ChangeConverter = New BlinkChangeConverter()
        t.Animations.Add(x)
    End Sub
End Class
