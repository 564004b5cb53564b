''' <summary>
''' Whether a new ticker item replaces the current one or is added after it.
''' </summary>
Public Enum GraphicsTickerType
    Replace
    Add
End Enum
