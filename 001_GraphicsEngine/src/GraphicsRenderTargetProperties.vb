''' <summary>
''' What GraphicsContext.CreateRenderTarget creates.
''' </summary>
Public Structure GraphicsRenderTargetProperties
    Public Size As GraphicsSize
    Public Quality As GraphicsQuality
    ''' <summary>
    ''' Premultiplied is the only value GraphicsAlphaType offers.
    ''' </summary>
    Public AlphaType As GraphicsAlphaType
    Public PixelFormat As GraphicsPixelFormat
End Structure
