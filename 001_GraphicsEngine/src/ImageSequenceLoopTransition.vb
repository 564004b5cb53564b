' Adds an endless animation that advances the Position of an ImageObject's GraphicsBitmapSource,
' so its frames play in a loop. The builder keeps both the source and the animation, because the
' change rate depends on the source's frame count. When the source raises SourceChanged,
' ConfigureAnimation recomputes the rate for the new count.
Imports System

<GraphicsAnimationBuilderXML("ImageSequenceLoop", GraphicsAnimationBuilderType.Continuous, True)> _
Public Class ImageSequenceLoopTransition
    Inherits GraphicsAnimationBuilder
    Private m_Animation As GraphicsAnimation = Nothing
    Public WithEvents m_Source As GraphicsBitmapSource = Nothing

    Private Sub m_Source_SourceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Source.SourceChanged
        ConfigureAnimation()
    End Sub

    Private Sub ConfigureAnimation()
        If Not m_Animation Is Nothing And Not m_Source Is Nothing Then
            Dim p As Single = Speed
            ' Change is Speed divided by the frame count; for example, Speed 2 with 10 frames
            ' gives 0.2. A zero or negative speed, or zero frames, leaves Change as it was.
            If p > 0 Then
                Dim fc As Single = m_Source.FrameCount
                If fc > 0 Then
                    m_Animation.Change = (1.0F / fc) * p
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim io As ImageObject = TryCast(o, ImageObject)
        If Not io Is Nothing Then
            ' The cast throws if Bitmap is not a GraphicsBitmapSource. Because m_Source is
            ' WithEvents, assigning it moves the SourceChanged handler onto the new source.
            m_Source = CType(io.Bitmap, GraphicsBitmapSource)
            If Not m_Source Is Nothing Then
                Dim animation As GraphicsAnimation = CreateAnimation()
                Dim p As GraphicsProperty = m_Source.GetProperty("Position")
                ' "Bitmap.Position" addresses the Position property inside the object's Bitmap
                ' property.
                animation.Property = "Bitmap." & p.Name
                animation.StartPosition = 0
                animation.StopPosition = GraphicsAnimation.INFINITE_DURATION
                m_Animation = animation

                ' This must come after m_Animation is set, because ConfigureAnimation does nothing
                ' while it is Nothing.
                ConfigureAnimation()

                t.Animations.Add(animation)
            End If
        End If
    End Sub

    Protected Overrides Sub DisposeInternal()
        ' Setting the WithEvents field to Nothing unhooks SourceChanged, so the source stops
        ' calling this builder.
        m_Source = Nothing
        MyBase.DisposeInternal()
    End Sub

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
