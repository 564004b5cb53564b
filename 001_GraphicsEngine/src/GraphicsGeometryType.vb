''' <summary>
''' The model an object is drawn on.
''' </summary>
Public Enum GraphicsGeometryType
    Plane
    Triangle
    Cube
End Enum
