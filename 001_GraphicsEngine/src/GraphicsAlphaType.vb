''' <summary>
''' Alpha mode of a surface or render target.
''' </summary>
Public Enum GraphicsAlphaType
    Premultiplied
End Enum
