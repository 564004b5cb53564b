''' <summary>
''' The part of an object that a data item can set.
''' </summary>
Public Interface IGraphicsObject
    Inherits IGraphicsInterface
    Property Visible As Boolean
End Interface
