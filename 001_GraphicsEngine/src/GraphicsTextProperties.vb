''' <summary>
''' Adds stroke and fill settings to the base text properties; the constructor fills font, stroke,
''' fill and box size from its arguments.
''' </summary>
Public Class GraphicsTextProperties
    Inherits GraphicsTextPropertiesBase
    Public StrokeBrush As GraphicsBrush
    ''' <summary>
    ''' The constructor shown overwrites this default with sWidth.
    ''' </summary>
    Public StrokeThickness As Single = 1.0F
    Public StrokeStyle As GraphicsStrokeStyle
    Public FillBrush As GraphicsBrush

    Public IgnoreOverhang As Boolean = False

    Public Sub New(ByVal name As String, ByVal sz As Single, ByVal weight As GraphicsFontWeight, ByVal style As GraphicsFontStyle, ByVal stretch As GraphicsFontStretch, ByVal sBrush As GraphicsBrush, ByVal sStyle As GraphicsStrokeStyle, ByVal sWidth As Single, ByVal fBrush As GraphicsBrush, ByVal w As Single, ByVal h As Single)
        FontFamily = name
        FontSize = sz
        FontWeight = weight
        FontStyle = style
        FontStretch = stretch
        StrokeBrush = sBrush
        StrokeThickness = sWidth
        StrokeStyle = sStyle
        FillBrush = fBrush
        Width = w
        Height = h
    End Sub
End Class
