''' <summary>
''' Properties used to create a shape
''' </summary>
Public Class GraphicsShapeProperties
    ''' <summary>
    ''' The points of the shape, in order. This may be Nothing, and GraphicsShape.FromProperties
    ''' accepts that as no points.
    ''' </summary>
    Public Points As GraphicsVector2()

    Public Sub New()
    End Sub
End Class
