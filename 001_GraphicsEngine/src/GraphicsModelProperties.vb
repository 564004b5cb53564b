''' <summary>
''' What GraphicsContext.DrawModel draws: a surface on a vertex buffer, placed by Location,
''' Dimensions and Transform.
''' </summary>
Public Structure GraphicsModelProperties
    Public Buffer As GraphicsVertexBufferResource
    Public Surface As GraphicsSurface
    Public Opacity As Single
    Public Transform As GraphicsTransform
    Public Location As GraphicsVector
    Public Dimensions As GraphicsVector
    Public Crop As GraphicsCrop
    Public Perspective As GraphicsPerspective
    Public CompositingMode As GraphicsCompositingMode
    Public MaskMode As GraphicsMaskMode
End Structure
