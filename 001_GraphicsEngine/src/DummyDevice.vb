''' <summary>
''' A graphics device that hands out placeholder resources instead of real ones. One DummyContext
''' and one DummyUserInterface are created with the device and returned on every request. Surfaces
''' are DummySurface objects built from the given properties. Bitmaps are resources with a fixed 100
''' by 100 size, except generated bitmaps, which take the requested size. The vertex buffer,
''' transform, text, brush, swap chain, stroke style, effect, effects surface, text vertex and shape
''' factories return Nothing, and the font and font-family queries return empty arrays.
''' </summary>
Public Class DummyDevice
    Inherits GraphicsDevice

    ''' <summary>
    ''' The field initializer passes Me, so the context is bound to this device as soon as the
    ''' device is constructed.
    ''' </summary>
    Private m_Context As New DummyContext(Me)
    Private m_UI As New DummyUserInterface()

    ''' <summary>
    ''' The frame rate is only forwarded to the base device.
    ''' </summary>
    Public Sub New(ByVal fps As GraphicsRational)
        MyBase.New(fps)
    End Sub

#Region "Base Methods"
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateSurface(ByVal props As GraphicsSurfaceProperties) As GraphicsSurface
        Return New DummySurface(props)
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateVertexBuffer(ByVal v As GraphicsVertexDescription) As GraphicsVertexBufferResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateTransform(ByVal props As GraphicsTransformProperties) As GraphicsTransformResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function GetContext() As GraphicsContext
        Return m_Context
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateBitmap(ByVal filename As String) As GraphicsBitmapResource
        ' The file name is recorded but nothing is read from it, and the size is 100 by 100
        ' regardless of the file.
        Return New GraphicsBitmapResource(New GraphicsSize(100, 100), filename)
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateBitmap(ByVal filename As String, ByVal s As System.IO.Stream) As GraphicsBitmapResource
        ' The stream is ignored, and the result matches the file-name overload.
        Return New GraphicsBitmapResource(New GraphicsSize(100, 100), filename)
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateBitmap(ByVal s As GraphicsSurface) As GraphicsBitmapResource
        ' The source surface is ignored, and the result has no file name and the fixed 100 by 100
        ' size.
        Return New GraphicsBitmapResource(New GraphicsSize(100, 100), Nothing)
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateBitmap(ByVal props As GraphicsBitmapGeneratorProperties) As GraphicsBitmapResource
        ' Only this overload uses the requested size. For example, props.Size of 64 by 32 gives a
        ' 64 by 32 resource.
        Return New GraphicsBitmapResource(New GraphicsSize(props.Size.Width, props.Size.Height), Nothing)
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateText(ByVal props As GraphicsTextProperties) As GraphicsText
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateBrush(ByVal props As GraphicsBrushProperties) As GraphicsBrushResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateSwapChain(ByVal w As GraphicsWindow) As GraphicsSwapChain
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateStrokeStyle(ByVal props As GraphicsStrokeStyleProperties) As GraphicsStrokeStyleResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateEffect(ByVal props As GraphicsEffectProperties) As GraphicsEffectResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateEffectsSurface(ByVal s As GraphicsSurface) As GraphicsEffectSurface
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function GetFontFamilyNames() As String()
        ' Returns an empty array rather than Nothing, so callers can loop over it without a null
        ' check.
        Return {}
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateTextVertex(ByVal props As GraphicsTextPropertiesBase, ByVal text As String) As GraphicsVertexDescription
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function GetUserInterface() As GraphicsUserInterface
        ' Returns the same instance on every call.
        Return m_UI
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateShape(ByVal props As GraphicsShapeProperties) As GraphicsShapeResource
        Return Nothing
    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Function GetFonts() As GraphicsFont()
        ' Also empty rather than Nothing.
        Return {}
    End Function
#End Region
End Class
