''' <summary>
''' The kind of value a data item carries.
''' </summary>
Public Enum GraphicsDataType
    Text
    Image
End Enum
