''' <summary>
''' Cap of each dash.
''' </summary>
Public Enum GraphicsDashCap
    Square
End Enum
