' Adds a fixed animation that sweeps an ImageObject's bitmap Position from 0 to 1 once, holding
' the end values outside the run. The sweep is reversed when GetReverse returns True for the
' event. Other objects get no animation.
Imports System

<GraphicsAnimationBuilderXML("ImageSequence", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class ImageSequenceTransition
    Inherits GraphicsAnimationBuilder
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        If Not o Is Nothing AndAlso TypeOf (o) Is ImageObject Then
            Dim io As ImageObject = CType(o, ImageObject)
            ' The cast throws if the image's Bitmap is not a GraphicsBitmapSource.
            Dim bitmap As GraphicsBitmapSource = CType(io.Bitmap, GraphicsBitmapSource)
            If Not bitmap Is Nothing Then
                Dim animation As GraphicsAnimation = CreateAnimation()
                Dim p As GraphicsProperty = bitmap.GetProperty("Position")
                animation.Property = "Bitmap." & p.Name
                animation.From = 0
                animation.To = 1
                animation.PreAction = GraphicsAnimationAction.Hold
                animation.PostAction = GraphicsAnimationAction.Hold

                If GetReverse(e) Then
                    animation.Reverse()
                End If

                t.Animations.Add(animation)
            End If
        End If
    End Sub

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
