''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("Fade", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class FadeTransition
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
        Dim p As GraphicsProperty = o.GetProperty("Opacity")
        x.Property = p.Name
        ' Fades from 0 up to the object's own static opacity rather than a fixed 1, so a partly
        ' transparent object ends at its set value.
        x.From = 0
        x.To = p.StaticValue

        ' Reversed events play from the set opacity down toward 0 with a post-hold. Forward events
        ' pre-hold.
        If GetReverse(e) Then
            x.PostAction = GraphicsAnimationAction.Hold
            x.Reverse()
        Else
            x.PreAction = GraphicsAnimationAction.Hold
        End If
        t.Animations.Add(x)
    End Sub
End Class
