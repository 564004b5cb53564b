''' <summary>
''' Linearly interpolates each of X, Y and Z between two 3D vectors, so position 0 gives fromValue
''' and 1 gives toValue. For example, 0.25 from (0,0,0) to (8,4,12) gives (2,1,3), and positions
''' outside 0 to 1 extrapolate.
''' </summary>
Public Class VectorAnimatorAttribute
    Inherits GraphicsAnimatorAttribute
#Region " Public Methods "
    Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
        Dim v1 As GraphicsVector = CType(fromValue, GraphicsVector)
        Dim v2 As GraphicsVector = CType(toValue, GraphicsVector)
        Dim result As New GraphicsVector
        result.X = v1.X + ((v2.X - v1.X) * position)
        result.Y = v1.Y + ((v2.Y - v1.Y) * position)
        result.Z = v1.Z + ((v2.Z - v1.Z) * position)
        Return result
    End Function
#End Region
End Class
