''' <summary>
''' A rendering context that accepts every render, compose and draw call and does nothing with it,
''' so the engine's render path can run with no graphics output. DummyDevice creates one instance
''' and returns it from GetContext. The Begin and End methods keep no state, so calls succeed in any
''' order.
''' </summary>
Public Class DummyContext
    Inherits GraphicsContext

    Public Sub New(ByVal dev As DummyDevice)
        MyBase.New(dev)
    End Sub

#Region "Base Methods"

    ''' <summary>
    ''' </summary>
    Public Overrides Sub BeginRender(ByVal s As GraphicsSurface)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub EndRender()
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub BeginCompose(ByVal rt As GraphicsRenderTarget)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub EndCompose()
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub Clear(ByVal s As GraphicsSurface, ByVal c As ColorF)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub CopySurface(ByVal src As GraphicsSurface, ByVal dst As GraphicsSurface)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawBitmap(ByVal props As GraphicsBitmapProperties)
    End Sub
    ''' <summary>
    ''' Text drawing is ignored like every other draw call here.
    ''' </summary>
    Public Overrides Sub DrawText(ByVal t As GraphicsText, ByVal x As Single, ByVal y As Single)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawRectangle(ByVal props As GraphicsRectangleProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub FillRectangle(ByVal props As GraphicsRectangleProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawModel(ByVal props As GraphicsModelProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawEllipse(ByVal props As GraphicsEllipseProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub FillEllipse(ByVal props As GraphicsEllipseProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawLine(ByVal props As GraphicsLineProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawEffect(ByVal props As GraphicsDrawEffectProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Sub DrawFillShape(ByVal props As GraphicsDrawShapeProperties)
    End Sub
    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateRenderTarget(ByVal props As GraphicsRenderTargetProperties) As GraphicsRenderTarget
        ' No render target is created. Callers that compose into a new target receive Nothing.
        Return Nothing
    End Function
#End Region
End Class
