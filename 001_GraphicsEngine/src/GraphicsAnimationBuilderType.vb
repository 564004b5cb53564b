''' <summary>
''' The storyboards an animation builder fits: Fixed for the timed events, Continuous for the Continuous event, All for every event.
''' </summary>
Public Enum GraphicsAnimationBuilderType
    Fixed
    Continuous
    All
End Enum
