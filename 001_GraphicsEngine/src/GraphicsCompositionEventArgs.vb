''' <summary>
''' Event data pairing a render target with its graphics context, both set by the constructor.
''' </summary>
Public Class GraphicsCompositionEventArgs
 Inherits EventArgs

 Public RenderTarget As GraphicsRenderTarget
 Public Context As GraphicsContext

 Public Sub New(rt As GraphicsRenderTarget, ctx As GraphicsContext)
  Me.RenderTarget = rt
  Me.Context = ctx
 End Sub


End Class
