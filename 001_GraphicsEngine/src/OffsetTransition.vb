''' <summary>
''' Base for builders that scroll a brush: it adds an endless animation on the
''' "&lt;brushName&gt;.Offset" property, whose per-step change is a vector set by Direction and
''' GetSpeed. Subclasses supply the brush property's name. An object that lacks that property, or
''' whose value is Nothing, gets no animation.
''' </summary>
Public MustInherit Class OffsetTransition
    Inherits DirectionBuilder
    Private m_BrushName As String

    Public Sub New(ByVal c As GraphicsCompositionBase, ByVal brushName As String)
        MyBase.New(c)
        m_BrushName = brushName
    End Sub

    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim p As GraphicsProperty = o.GetProperty(m_BrushName)
        If p IsNot Nothing AndAlso p.Value IsNot Nothing Then
            Dim a As GraphicsAnimation = CreateAnimation()
            a.Property = m_BrushName & ".Offset"
            Dim s As Single = GetSpeed()
            Dim v2 As GraphicsVector2 = GraphicsVector2.Zero

            ' Top gives (0, s), Bottom gives (0, -s) and Right gives (-s, 0). Every other
            ' direction, Left included, gives (s, 0). The diagonals combine these, so with s =
            ' 0.5, TopRight gives (-0.5, 0.5).
            Select Case Direction
                Case GraphicsDirection.Top
                    v2 = New GraphicsVector2(0, s)
                    Exit Select
                Case GraphicsDirection.TopLeft
                    v2 = New GraphicsVector2(s, s)
                    Exit Select
                Case GraphicsDirection.TopRight
                    v2 = New GraphicsVector2(-s, s)
                    Exit Select
                Case GraphicsDirection.Bottom
                    v2 = New GraphicsVector2(0, -s)
                    Exit Select
                Case GraphicsDirection.BottomLeft
                    v2 = New GraphicsVector2(s, -s)
                    Exit Select
                Case GraphicsDirection.BottomRight
                    v2 = New GraphicsVector2(-s, -s)
                    Exit Select
                Case GraphicsDirection.Right
                    v2 = New GraphicsVector2(-s, 0)
                    Exit Select
                Case Else
                    v2 = New GraphicsVector2(s, 0)
                    Exit Select
            End Select

            a.Change = v2
            ' The animation runs from position 0 with no end.
            a.StartPosition = 0
            a.StopPosition = GraphicsAnimation.INFINITE_DURATION
            t.Animations.Add(a)
        End If
    End Sub
End Class
