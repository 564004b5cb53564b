' Easing curves that map a linear 0 to 1 progress value to an eased value. Interpolate selects the
' curve for a GraphicsInterpolation value. Values not listed in it, such as Linear, pass through
' unchanged.
Imports System.Runtime.CompilerServices

Public NotInheritable Class GraphicsAnimationHelper
    Public Shared Function Interpolate(ByVal i As GraphicsInterpolation, ByVal position As Single) As Single
        Select Case i
            Case GraphicsInterpolation.CubicEasingInOut
                Return CubicEasingInOut(position)
            Case GraphicsInterpolation.CubicEasingIn
                Return CubicEasingIn(position)
            Case GraphicsInterpolation.CubicEasingOut
                Return CubicEasingOut(position)
            Case GraphicsInterpolation.BounceIn
                Return Bounce(position)
            Case GraphicsInterpolation.BounceOut
                Return BounceOut(position)
        End Select
        Return position
    End Function

    ''' <summary>
    ''' Base 2, three levels: e = 7 + 4 = 11. Each position falls in arc n1 = floor(log2(11p + 1)),
    ''' which runs from (2^n1 - 1) / 11 to (2^(n1+1) - 1) / 11 and peaks at 1 / 2^(3 - n1). So arcs
    ''' grow wider and taller until the last peaks at 1 when p = 1. For example, p = 0.5 lies in arc
    ''' 2, giving 0.46875.
    ''' </summary>
    Public Shared Function Bounce(ByVal position As Single) As Single
        Dim level As Double = Math.Max(0, 3)
        Dim b As Double = 2.0
        Dim cc = Math.Pow(b, level)
        Dim d = 1 - b
        Dim e = (1 - cc) / d + cc * 0.5
        Dim n1 = Math.Floor(Math.Log(-(position * e) * (1 - b) + 1, b))
        Dim n2 = n1 + 1
        Dim ts = (1 - Math.Pow(b, n1)) / (d * e)
        Dim te = (1 - Math.Pow(b, n2)) / (d * e)
        Dim m = (ts + te) * 0.5
        Dim tt = position - m
        Dim r = m - ts
        Return CSng(-CSng(Math.Pow(1 / b, level - n1)) / (r * r) * (tt - r) * (tt + r))
    End Function

    ''' <summary>
    ''' Mirrors Bounce in both time and value: 1 - Bounce(1 - p).
    ''' </summary>
    Public Shared Function BounceOut(ByVal position As Single) As Single
        position = 1 - position
        Return 1 - Bounce(position)
    End Function

    ''' <summary>
    ''' Cubic on each half, meeting at 0.5; 0.25 gives 0.0625 and 0.75 gives 0.9375.
    ''' </summary>
    Public Shared Function CubicEasingInOut(ByVal position As Single) As Single
        If position >= 0.5 Then
            Dim p = (1 - position) * 2.0F
            p = p * p * p
            Return CSng((1.0F - p) * 0.5 + 0.5)
        Else
            Dim e = position * 2.0F
            e = e * e * e
            Return CSng(e * 0.5)
        End If
    End Function

    ''' <summary>
    ''' 1 - (1 - p)^3, fast at first; 0.5 gives 0.875.
    ''' </summary>
    Public Shared Function CubicEasingIn(ByVal position As Single) As Single
        Dim c = 1.0F - position
        c = c * c * c
        Return 1 - c
    End Function

    ''' <summary>
    ''' p^3, slow at first; 0.5 gives 0.125.
    ''' </summary>
    Public Shared Function CubicEasingOut(ByVal position As Single) As Single
        Return position * position * position
    End Function
End Class
