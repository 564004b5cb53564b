''' <summary>
''' Linearly interpolates between two ColorF values, channel by channel and alpha included. Either
''' end may also be an #AARRGGBB string. For example, at position 0.25 from Black to White, each
''' color channel becomes 0.25.
''' </summary>
Public Class ColorFAnimatorAttribute
    Inherits GraphicsAnimatorAttribute

    ''' <summary>
    ''' </summary>
    Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
        Dim f As ColorF
        Dim t As ColorF

        ' Handle a string value for fromvalue or tovalue too
        If TypeOf (fromValue) Is ColorF Then
            f = DirectCast(fromValue, ColorF)
        Else
            ' A string that does not parse leaves this local at all zeros.
            f.FromString(CStr(fromValue))
        End If

        If TypeOf (toValue) Is ColorF Then
            t = DirectCast(toValue, ColorF)
        Else
            t.FromString(CStr(toValue))
        End If

        Return New ColorF() With {.R = f.R + (t.R - f.R) * position, _
            .G = f.G + (t.G - f.G) * position, _
            .B = f.B + (t.B - f.B) * position, _
            .A = f.A + (t.A - f.A) * position}
    End Function
End Class
