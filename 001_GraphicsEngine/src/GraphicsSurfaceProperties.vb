''' <summary>
''' A surface properties
''' </summary>
Public Structure GraphicsSurfaceProperties
    ''' <summary>
    ''' A structure, so each assignment copies it, and editing a copy leaves the original unchanged.
    ''' </summary>
    Public Size As GraphicsSize
    Public Type As GraphicsSurfaceType
    Public AlphaType As GraphicsAlphaType
    Public PixelFormat As GraphicsPixelFormat
    Public Quality As GraphicsQuality
    Public Flags As GraphicsSurfaceFlags
    ''' <summary>
    ''' Creates a new structure
    ''' </summary>
    ''' <param name="sz">Size of the Surface</param>
    ''' <param name="t">Type of surface</param>
    Public Shared Function Create(ByVal sz As GraphicsSize, ByVal t As GraphicsSurfaceType) As GraphicsSurfaceProperties
        ' Fields that are not set keep their default values.
        Dim p As New GraphicsSurfaceProperties()
        p.Size = sz
        p.Type = t
        Return p
    End Function

    ''' <summary>
    ''' Creates a new structure
    ''' </summary>
    ''' <param name="sz">Size of the Surface</param>
    ''' <param name="t">Type of surface</param>
    Public Shared Function Create(ByVal sz As GraphicsSize, ByVal t As GraphicsSurfaceType, ByVal fmt As GraphicsPixelFormat) As GraphicsSurfaceProperties
        Dim p As New GraphicsSurfaceProperties()
        p.Size = sz
        p.Type = t
        p.PixelFormat = fmt
        Return p
    End Function
    ''' <summary>
    ''' Type is always RenderTarget, and Flags is left at its default.
    ''' </summary>
    Public Shared Function Create(ByVal props As GraphicsRenderTargetProperties) As GraphicsSurfaceProperties
        Dim p As New GraphicsSurfaceProperties()
        p.Type = GraphicsSurfaceType.RenderTarget
        p.Size = props.Size
        p.Quality = props.Quality
        p.PixelFormat = props.PixelFormat
        p.AlphaType = props.AlphaType
        Return p
    End Function
End Structure
