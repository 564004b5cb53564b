Public Class VectorAnimatorAttribute
    Inherits GraphicsAnimatorAttribute
#Region " Public Methods "
    ''' <summary>
    ''' The same linear blend on each axis, including Z. From (0, 0, 4) to (8, 2, 0) at 0.5
    ''' gives (4, 1, 2).
    ''' </summary>
    Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
        Dim v1 As GraphicsVector = CType(fromValue, GraphicsVector)
        Dim v2 As GraphicsVector = CType(toValue, GraphicsVector)
        Dim new1 As New GraphicsVector
        new1.X = v1.X + ((v2.X - v1.X) * position)
        new1.Y = v1.Y + ((v2.Y - v1.Y) * position)
        new1.Z = v1.Z + ((v2.Z - v1.Z) * position)
        Return new1
    End Function
#End Region
End Class
