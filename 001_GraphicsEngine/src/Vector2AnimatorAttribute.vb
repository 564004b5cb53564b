''' <summary>
''' Linearly interpolates between two 2D vectors, so position 0 gives fromValue and 1 gives toValue.
''' For example, 0.5 between (0,0) and (10,4) gives (5,2), and positions outside 0 to 1 extrapolate.
''' </summary>
Public Class Vector2AnimatorAttribute
    Inherits GraphicsAnimatorAttribute
#Region " Public Methods "
    Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
        Dim v1 As GraphicsVector2 = CType(fromValue, GraphicsVector2)
        Dim v2 As GraphicsVector2 = CType(toValue, GraphicsVector2)
        Dim result As New GraphicsVector2
        result.X = v1.X + ((v2.X - v1.X) * position)
        result.Y = v1.Y + ((v2.Y - v1.Y) * position)
        Return result
    End Function
#End Region
End Class
