''' <summary>
''' Cursors the editor asks the user interface for.
''' </summary>
Public Enum GraphicsCursor
    SizeNWSE
    SizeNS
    SizeNESW
    SizeWE
End Enum
