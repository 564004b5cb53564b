''' <summary>
''' </summary>
<GraphicsXMLAttribute("Ellipse", True)> _
Public Class EllipseObject
    Inherits StrokeObjectBase

#Region "Public Methods"
    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        ' The fill brush already exists from the base constructor, so only its color is set; new
        ' ellipses default to red.
        Fill.Color = ColorF.Red
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' </summary>
    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        Dim props As New GraphicsEllipseProperties()
        props.Brush = Fill
        ' The centre is the middle of the object's own surface, not its location; e.g. 200 by 100
        ' gives a centre of (100, 50).
        props.Point.X = Me.Width / 2.0F
        props.Point.Y = Me.Height / 2.0F
        props.Radius.X = Me.Width / 2.0F
        props.Radius.Y = Me.Height / 2.0F
        props.StrokeWidth = Me.StrokeThickness
        props.StrokeStyle = Me.StrokeStyle
        ' e.g. with width 100 and stroke 10, the radius drops from 50 to 45, so the stroke's outer
        ' edge lands at 50.
        If StrokeBrush IsNot Nothing AndAlso StrokeBrush.Type <> GraphicsBrushType.None AndAlso props.StrokeWidth > 0 Then
            'Because the stroke is drawn half inside, half outside the radius we need to adjust
            props.Radius.X -= props.StrokeWidth / 2
            props.Radius.Y -= props.StrokeWidth / 2
        End If
        ' Cleared to transparent first so pixels outside the ellipse don't keep earlier content.
        ctx.Clear(Me.Surface, ColorF.Transparent)
        ctx.BeginRender(Me.Surface)
        'First do the fill shape if one exists
        If props.Brush IsNot Nothing Then
            ctx.FillEllipse(props)
        End If
        'If stroke thickness is > 0, draw stroke
        If props.StrokeWidth > 0 Then
            ' props is reused with the stroke brush in place of the fill; the fill was drawn
            ' first, so the stroke lies on top.
            props.Brush = StrokeBrush
            If props.Brush IsNot Nothing Then
                ctx.DrawEllipse(props)
            End If
        End If
        ctx.EndRender()
    End Sub
#End Region

End Class
