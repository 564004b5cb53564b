''' <summary>
''' The generator that draws a generated bitmap.
''' </summary>
Public Enum GraphicsBitmapGeneratorType
    QRCode
End Enum
