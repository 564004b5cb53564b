''' <summary>
''' Defines the abstract drawing back end tied to a GraphicsDevice. Subclasses supply render-target
''' creation, the BeginRender and EndRender pair around drawing to a surface, and the BeginCompose
''' and EndCompose pair around composing onto a render target. They also supply primitive drawing
''' commands, each taking a properties object that describes what to draw. Flush does nothing unless
''' a subclass overrides it, and SyncRoot is a public lock object callers can share to serialise use
''' of one context.
''' </summary>
Public MustInherit Class GraphicsContext
    Inherits GraphicsBase

    Public MustOverride Function CreateRenderTarget(props As GraphicsRenderTargetProperties) As GraphicsRenderTarget

    Public MustOverride Sub BeginRender(s As GraphicsSurface)
    Public MustOverride Sub EndRender()

    Protected m_Device As GraphicsDevice
    Public SyncRoot As Object = New Object

#Region "Composition"
    Public MustOverride Sub BeginCompose(rt As GraphicsRenderTarget)
    Public MustOverride Sub EndCompose()
#End Region

#Region "Drawing Commands"
    Public MustOverride Sub Clear(s As GraphicsSurface, c As ColorF)
    Public MustOverride Sub CopySurface(src As GraphicsSurface, dst As GraphicsSurface)
    Public MustOverride Sub DrawBitmap(props As GraphicsBitmapProperties)
    Public MustOverride Sub DrawText(t As GraphicsText, x As Single, y As Single)
    Public MustOverride Sub DrawRectangle(props As GraphicsRectangleProperties)
    Public MustOverride Sub FillRectangle(props As GraphicsRectangleProperties)
    Public MustOverride Sub DrawModel(props As GraphicsModelProperties)
    Public MustOverride Sub DrawEllipse(props As GraphicsEllipseProperties)
    Public MustOverride Sub FillEllipse(props As GraphicsEllipseProperties)
    Public MustOverride Sub DrawLine(props As GraphicsLineProperties)

    Public MustOverride Sub DrawEffect(props As GraphicsDrawEffectProperties)
    Public MustOverride Sub DrawFillShape(props As GraphicsDrawShapeProperties)

#End Region

#Region "Constructors"
    Public Sub New(dev As GraphicsDevice)
        m_Device = dev
    End Sub
#End Region

#Region "Methods"
    Public Overridable Sub Flush()
    End Sub
#End Region
End Class
