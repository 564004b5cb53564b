''' <summary>
''' Interpolates Booleans as a single step: the start value before the halfway position, and the end
''' value from 0.5 on.
''' </summary>
Public Class BooleanAnimatorAttribute
    Inherits GraphicsAnimatorAttribute

    ''' <summary>
    ''' </summary>
    Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
        Dim f As Boolean = fromValue
        Dim t As Boolean = toValue

        If position >= 0.5 Then
            Return t
        End If
        Return f
    End Function
End Class
