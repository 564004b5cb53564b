''' <summary>
''' Creation flags of a surface.
''' </summary>
<Flags()> _
Public Enum GraphicsSurfaceFlags
    None = 0
End Enum
