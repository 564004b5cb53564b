''' <summary>
''' How much of a composition must be redone. A greater value includes the lesser.
''' </summary>
Public Enum InvalidatedType
    None = 0
    ''' <summary>Compose again.</summary>
    Composition
    ''' <summary>Render and compose again.</summary>
    Render
End Enum
