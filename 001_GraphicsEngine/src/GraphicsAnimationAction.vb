''' <summary>
''' What an animation does outside its own time span.
''' </summary>
Public Enum GraphicsAnimationAction
    None
    ''' <summary>Keeps the From value before the start or the To value after the end.</summary>
    Hold
End Enum
