''' <summary>
''' Dash pattern of a stroke.
''' </summary>
Public Enum GraphicsDashStyle
    Solid
    Dash
    Dot
    DashDot
    DashDotDot
End Enum
