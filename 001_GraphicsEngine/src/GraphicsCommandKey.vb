''' <summary>
''' Command keys passed to GraphicsEditor.CommandPress.
''' </summary>
Public Enum GraphicsCommandKey
    ''' <summary>No command.</summary>
    None
    Left
    Right
    Up
    Down
    Delete
End Enum
