''' <summary>
''' GraphicsResource that defines a render target
''' </summary>
Public Class GraphicsRenderTarget
    Inherits GraphicsBase
    ''' <summary>
    ''' Wraps the surface it is given, along with the quality, alpha type, pan and zoom, and
    ''' background color used when rendering to it.
    ''' </summary>
    Protected m_Quality As GraphicsQuality
    Protected m_Surface As GraphicsSurface
    Protected m_AlphaType As GraphicsAlphaType
    Protected m_PanZoom As New GraphicsVector(0, 0, 1)
    ''' <summary>
    ''' The background is transparent unless it is set.
    ''' </summary>
    Protected m_BackgroundColor As ColorF = ColorF.Transparent
    ''' <summary>
    ''' This starts at 0 by 0 and is set only through ViewPortSize, independent of Surface.Size.
    ''' </summary>
    Protected m_ViewPortSize As GraphicsSize
    ''' <summary>
    ''' New instance
    ''' </summary>
    ''' <param name="s">Graphics surface that defines the rendering target image.</param>
    ''' <param name="quality">Quality of bitmaps that are rendered to this target.</param>
    ''' <param name="alphaType">Alpha mask of the target.</param>
    Public Sub New(ByVal s As GraphicsSurface, ByVal quality As GraphicsQuality, ByVal alphaType As GraphicsAlphaType)
        m_Surface = s
        ' Writing the alpha type into the surface makes the surface and the target report the same
        ' value.
        m_Surface.AlphaType = alphaType
        m_Quality = quality
        m_AlphaType = alphaType
        AddDisp(m_Surface)
    End Sub
    ''' <summary>
    ''' Gets the target size
    ''' </summary>
    Public Property ViewPortSize As GraphicsSize
        Get
            Return m_ViewPortSize
        End Get
        Set(ByVal value As GraphicsSize)
            m_ViewPortSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the alpha type of the RenderTarget
    ''' </summary>
    Public ReadOnly Property AlphaType As GraphicsAlphaType
        Get
            Return m_AlphaType
        End Get
    End Property
    ''' <summary>
    ''' Gets the GraphicsSurface that defines the image of the target
    ''' </summary>
    Public ReadOnly Property Surface As GraphicsSurface
        Get
            Return m_Surface
        End Get
    End Property
    ''' <summary>
    ''' Gets the quality of bitmaps to this target
    ''' </summary>
    Public ReadOnly Property [Quality] As GraphicsQuality
        Get
            Return m_Quality
        End Get
    End Property

    ''' <summary>
    ''' Gets the panzoom of the rendering
    ''' </summary>
    ''' <returns>GraphicsVector</returns>
    Public ReadOnly Property PanZoom As GraphicsVector
        Get
            Return m_PanZoom
        End Get
    End Property
    ''' <summary>
    ''' Sets the panzoom of the rendering
    ''' </summary>
    ''' <param name="z">Panzoom</param>
    Public Sub SetPanZoom(ByVal z As GraphicsVector)
        ' Replaces the whole value with no checks.
        m_PanZoom = z
    End Sub

    Public Property BackgroundColor As ColorF
        Get
            Return m_BackgroundColor
        End Get
        Set(ByVal value As ColorF)
            Me.m_BackgroundColor = value
        End Set
    End Property
End Class
