''' <summary>
''' The font settings of a text object.
''' </summary>
Public Interface IGraphicsFont
    Inherits IGraphicsInterface
    Function GetDisplayFonts() As GraphicsFontBase()
    Property Name As String
    Property Size As Single
    Property Style As GraphicsFontStyle
    Property Stretch As GraphicsFontStretch
    Property Decorations As Boolean
    Property FillColor As ColorF
    Property Weight As GraphicsFontWeight
End Interface
