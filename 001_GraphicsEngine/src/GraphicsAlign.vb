''' <summary>
''' How GraphicsCompositionRenderBase.Align places objects in the composition.
''' </summary>
Public Enum GraphicsAlign
    Left
    ''' <summary>Horizontal centre.</summary>
    Center
    Right
    Top
    ''' <summary>Vertical centre.</summary>
    Middle
    Bottom
End Enum
