''' <summary>
''' </summary>
<GraphicsXMLAttribute("Color", True)> _
Public Class ColorObject
    Inherits GraphicsObject

#Region "Properties"
    ''' <summary>
    ''' </summary>
    Public Const COLOR_PROPERTY As String = "Color"
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(COLOR_PROPERTY, GetType(ColorF))
        ' New objects draw blue until a color is set.
        Me.Color = ColorF.Blue
    End Sub
#End Region

#Region "Public Methods - Accessors"
    ''' <summary>
    ''' </summary>
    Public Property Color() As ColorF
        Get
            Dim v As Object = GetProperty(COLOR_PROPERTY).Value
            ' An unset property yields Nothing, which for this structure is a ColorF with every
            ' channel zero.
            If v Is Nothing Then Return Nothing
            Return CType(v, ColorF)
        End Get
        Set(ByVal Value As ColorF)
            GetProperty(COLOR_PROPERTY).Value = Value
        End Set
    End Property
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        ' Only a Color change marks the object for re-render. Every change, Color or not, still
        ' reaches the base handler.
        If e.Property.Name = COLOR_PROPERTY Then Me.Invalidate(InvalidatedType.Render)
        MyBase.OnPropertyChanged(e)
    End Sub
    ''' <summary>
    ''' </summary>
    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        ' Rendering is just a clear of the whole surface to the current color, with no BeginRender
        ' or EndRender pair.
        ctx.Clear(Me.Surface, Me.Color)
    End Sub
    ''' <summary>
    ''' </summary>
    Protected Overrides ReadOnly Property RenderWidth() As Integer
        Get
            ' The render size is a fixed 32 by 32, whatever the object's dimensions are.
            Return 32
        End Get
    End Property
    ''' <summary>
    ''' </summary>
    Protected Overrides ReadOnly Property RenderHeight() As Integer
        Get
            Return 32
        End Get
    End Property
#End Region

    ' Return the color which the object is drawn with
    Public Overrides Function GenerateColor() As ColorF
        ' Returns the same value that OnRender clears the surface with.
        Return Color
    End Function
End Class
