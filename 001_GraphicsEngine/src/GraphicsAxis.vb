''' <summary>
''' The axis a centre reveal opens along.
''' </summary>
Public Enum GraphicsAxis
    Both
    X
    Y
End Enum
