''' <summary>
''' The kind of content on the clipboard.
''' </summary>
Public Enum GraphicsClipboardType
    None
    Text
    ''' <summary>Object XML.</summary>
    Objects
End Enum
