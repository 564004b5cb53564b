''' <summary>
''' Work queued to run on the render thread.
''' </summary>
Public Interface IGraphicsTask
    Sub Process()
End Interface
