''' <summary>
''' Render quality of a surface.
''' </summary>
Public Enum GraphicsQuality
    High
    Low
End Enum
