''' <summary>
''' Document formats. GraphicsHelper.GetSizeFromFormat maps them by name; Screen gets 1280 x 720.
''' </summary>
Public Enum GraphicsFormat
    LANDSCAPE_HD720
    LANDSCAPE_HD1080
    LANDSCAPE_UHD2160
    PORTRAIT_HD1280
    PORTRAIT_HD1920
    Screen
End Enum
