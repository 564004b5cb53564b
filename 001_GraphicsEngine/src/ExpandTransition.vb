''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("Expand", GraphicsAnimationBuilderType.Fixed, True)> _
Public Class ExpandTransition
    Inherits DirectionBuilder

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    ''' <summary>
    ''' </summary>
    Protected Overrides Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)
        Dim x As GraphicsAnimation

        ' The first animation grows Dimensions from a collapsed size to the full static size.
        x = CreateAnimation()
        ' Dimensions
        Dim prop As GraphicsProperty
        prop = o.GetProperty("Dimensions")
        Dim fullDimensions As GraphicsVector = prop.StaticValue
        Dim d As GraphicsVector
        Dim f As GraphicsVector = GraphicsVector.Zero
        x.Property = prop.Name
        ' Top and Bottom collapse only the height, and Left and Right collapse only the width. The
        ' diagonal directions and Center leave From at GraphicsVector.Zero, so they grow on both
        ' axes. For example, full size (200, 100) with Top starts at (200, 0).
        Select Case Me.Direction
            ' Vertical
            Case GraphicsDirection.Top, GraphicsDirection.Bottom
                Dim di As GraphicsVector = fullDimensions
                di.Y = 0.0F
                f = di
                ' Horizontal
            Case GraphicsDirection.Left, GraphicsDirection.Right
                Dim di As GraphicsVector = fullDimensions
                di.X = 0.0F
                f = di
        End Select
        d = fullDimensions
        x.From = f
        x.To = d

        ' Reversed events swap the ends, so the object shrinks, and use a post-hold. Forward
        ' events use a pre-hold.
        If GetReverse(e) Then
            x.PostAction = GraphicsAnimationAction.Hold
            x.Reverse()
        Else
            x.PreAction = GraphicsAnimationAction.Hold
        End If
        t.Animations.Add(x)

        ' Location
        prop = o.GetProperty("Location")
        Dim l As GraphicsVector = prop.StaticValue
        f = l
        ' The second animation moves Location alongside the size change, so growth appears to
        ' start from the chosen side.
        x = CreateAnimation()
        x.Property = prop.Name
        ' Top, TopLeft and Left start at the resting location. The right and bottom variants start
        ' offset by the full width or height, and Center starts at the middle. For example,
        ' location (50, 40) and size (200, 100) with Center start at (150, 90).
        Select Case Me.Direction
            Case GraphicsDirection.Top, GraphicsDirection.TopLeft, GraphicsDirection.Left
            Case GraphicsDirection.TopRight, GraphicsDirection.Right
                f.X = l.X + d.X
            Case GraphicsDirection.BottomLeft, GraphicsDirection.Bottom
                f.Y = l.Y + d.Y
            Case GraphicsDirection.BottomRight
                f.X = l.X + d.X
                f.Y = l.Y + d.Y
            Case GraphicsDirection.Center
                f.X = l.X + d.X / 2.0F
                f.Y = l.Y + d.Y / 2.0F
        End Select
        x.From = f
        x.To = l
        If GetReverse(e) Then
            x.PostAction = GraphicsAnimationAction.Hold
            x.Reverse()
        Else
            x.PreAction = GraphicsAnimationAction.Hold
        End If
        t.Animations.Add(x)
    End Sub
End Class
