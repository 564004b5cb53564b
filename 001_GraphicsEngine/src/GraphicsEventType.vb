''' <summary>
''' Events that start a storyboard. TransitionIn, Page1 to Page10 and TransitionOut are consecutive.
''' </summary>
Public Enum GraphicsEventType
    None = 0
    TransitionIn = 1
    Page1
    Page2
    Page3
    Page4
    Page5
    Page6
    Page7
    Page8
    Page9
    Page10
    TransitionOut
    Continuous
    DataChangeIn
    DataChangeOut
End Enum
