''' <summary>
''' What GraphicsContext.DrawBitmap draws. Source and Destination are fractions (0 to 1) of the
''' bitmap and of the target.
''' </summary>
Public Structure GraphicsBitmapProperties
    Public Bitmap As GraphicsBitmapResource
    Public Source As GraphicsRectangleF
    Public Destination As GraphicsRectangleF
    Public Opacity As Single
End Structure
