''' <summary>
''' Use of a surface.
''' </summary>
Public Enum GraphicsSurfaceType
    ''' <summary>A copy the CPU can read.</summary>
    Read
    RenderTarget
End Enum
