''' <summary>
''' State of a timeline. None sorts below every other state.
''' </summary>
Public Enum GraphicsTimelineState
    None = 0
    Running
    Holding
    Stopped
End Enum
