''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("Fly", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class FlyTransition
    Inherits DirectionBuilder

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    ''' <summary>
    ''' </summary>
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim a As GraphicsAnimation

        a = CreateAnimation()
        Dim p As GraphicsProperty = o.GetProperty("Location")
        a.Property = p.Name
        Dim l As GraphicsVector = p.StaticValue
        Dim d As GraphicsVector = l
        ' The start point is placed outside the composition, using the object's transition bounds
        ' and display offset rather than its bare location.
        Dim s As GraphicsSize = o.OwnerComposition.Size
        Dim r As GraphicsRectangleF = o.GetTransitionBounds()
        Dim off As GraphicsRectangleF = o.GetTransitionDisplayOffset()
        ' The vertical and horizontal parts are chosen separately, so diagonals set both, and an
        ' axis the direction does not name keeps the resting coordinate. Center matches neither
        ' case, so From equals To. With composition width 800, bounds width 120 and offset X 10,
        ' Left starts at X = -130 and Right starts at X = 790.
        Select Case Me.Direction
            Case GraphicsDirection.Top, GraphicsDirection.TopLeft, GraphicsDirection.TopRight
                d.Y = -1 * r.Height - off.Y
            Case GraphicsDirection.Bottom, GraphicsDirection.BottomLeft, GraphicsDirection.BottomRight
                d.Y = s.Height - off.Y
        End Select
        Select Case Me.Direction
            Case GraphicsDirection.Left, GraphicsDirection.BottomLeft, GraphicsDirection.TopLeft
                d.X = -1 * r.Width - off.X
            Case GraphicsDirection.Right, GraphicsDirection.BottomRight, GraphicsDirection.TopRight
                d.X = s.Width - off.X
        End Select
        ' Flies in from the off-screen point to the resting location. Reversed events fly out
        ' instead.
        a.To = l
        a.From = d
        If GetReverse(e) Then
            a.PostAction = GraphicsAnimationAction.Hold
            a.Reverse()
        Else
            a.PreAction = GraphicsAnimationAction.Hold
        End If
        t.Animations.Add(a)
    End Sub
End Class
