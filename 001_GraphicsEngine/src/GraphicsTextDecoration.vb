''' <summary>
''' Stores one text decoration as a set of named property entries. The constructor registers a
''' location that defaults to Underline, fill and stroke brushes, a stroke thickness of 0 and a
''' stroke style. Each accessor reads or writes its entry by name through the base class. The name
''' constants are shared by the constructor and the accessors, so an entry is found only under the
''' exact name it was registered with.
''' </summary>
<GraphicsXMLAttribute("TextDecoration", True)> _
Public Class GraphicsTextDecoration
    Inherits GraphicsProperties
    Public Const LOCATION_PROPERTY As String = "Location"
    Public Const FILL_PROPERTY As String = "Fill"
    Public Const STROKE_BRUSH_PROPERTY As String = "Stroke"
    Public Const STROKE_THICKNESS_PROPERTY As String = "StrokeThickness"
    Public Const STROKE_STYLE_PROPERTY As String = "StrokeStyle"

    ''' <summary>
    ''' The brushes and stroke style are registered by type instead of with a starting value.
    ''' </summary>
    Public Sub New()
        AddProperty(LOCATION_PROPERTY, GraphicsTextDecorationLocation.Underline)
        AddProperty(FILL_PROPERTY, GetType(GraphicsBrush))
        AddProperty(STROKE_BRUSH_PROPERTY, GetType(GraphicsBrush))
        AddProperty(STROKE_THICKNESS_PROPERTY, 0.0F)
        AddProperty(STROKE_STYLE_PROPERTY, GetType(GraphicsStrokeStyle))
    End Sub

    Public Property Location() As GraphicsTextDecorationLocation
        Get
            Return CType(GetProperty(LOCATION_PROPERTY).Value, GraphicsTextDecorationLocation)
        End Get
        Set(ByVal value As GraphicsTextDecorationLocation)
            GetProperty(LOCATION_PROPERTY).Value = value
        End Set
    End Property

    Public Property FillBrush() As GraphicsBrush
        Get
            ' DirectCast throws InvalidCastException unless the stored value is a GraphicsBrush or
            ' Nothing.
            Return DirectCast(GetProperty(FILL_PROPERTY).Value, GraphicsBrush)
        End Get
        Set(ByVal value As GraphicsBrush)
            GetProperty(FILL_PROPERTY).Value = value
        End Set
    End Property

    Public Property StrokeBrush() As GraphicsBrush
        Get
            Return DirectCast(GetProperty(STROKE_BRUSH_PROPERTY).Value, GraphicsBrush)
        End Get
        Set(ByVal value As GraphicsBrush)
            GetProperty(STROKE_BRUSH_PROPERTY).Value = value
        End Set
    End Property

    Public Property StrokeThickness() As Single
        Get
            Return GetPropertySingle(STROKE_THICKNESS_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(STROKE_THICKNESS_PROPERTY, value)
        End Set
    End Property

    Public Property StrokeStyle() As GraphicsStrokeStyle
        Get
            Return DirectCast(GetProperty(STROKE_STYLE_PROPERTY).Value, GraphicsStrokeStyle)
        End Get
        Set(ByVal value As GraphicsStrokeStyle)
            GetProperty(STROKE_STYLE_PROPERTY).Value = value
        End Set
    End Property
End Class
