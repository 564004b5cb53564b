''' <summary>
''' Whether text wraps at the object's width.
''' </summary>
Public Enum GraphicsWordWrapping
    Wrap
    NoWrap
End Enum
