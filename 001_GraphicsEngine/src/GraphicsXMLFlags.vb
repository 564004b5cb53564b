''' <summary>
''' What ToXML writes. Without FullProperties only values that differ from their defaults are written.
''' </summary>
<Flags()> _
Public Enum GraphicsXMLFlags
    None = 0
    FullProperties = 1
    IncludeAnimations = 2
    ''' <summary>Full snapshot of an animation builder.</summary>
    IncludeDefault = 4 Or FullProperties
    Settings = 8
    IncludeAll = FullProperties Or IncludeAnimations Or IncludeDefault
End Enum
