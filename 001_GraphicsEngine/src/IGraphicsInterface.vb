''' <summary>
''' Marks an interface that an object offers to a data item.
''' </summary>
Public Interface IGraphicsInterface
End Interface
