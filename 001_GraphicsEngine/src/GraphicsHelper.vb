''' <summary>
''' Shared math and format helpers. They convert angles, map output formats to pixel sizes and back,
''' and turn a gradient angle into start and end points. One AngleToPoints overload works in a unit
''' square and clips its endpoints to the square. The other works in a w by h rectangle and extends
''' the line past the edges. PointsToAngle goes the other way and returns degrees in the range [0,
''' 360).
''' </summary>
Public Class GraphicsHelper
    Public Shared Function RadiansToDegrees(ByVal radians As Single) As Single
        Return CSng(radians * 180.0F / Math.PI)
    End Function

    Public Shared Function DegreesToRadians(ByVal degrees As Single) As Single
        Return CSng(degrees * Math.PI / 180)
    End Function

    Public Shared Function GetSizeFromFormat(ByVal fmt As GraphicsFormat) As GraphicsSize
        ' Matches on the enum member's name. Any format that matches none of these names falls
        ' back to 1280 by 720.
        If fmt.ToString.Contains("LANDSCAPE_HD1080") Then
            Return New GraphicsSize(1920, 1080)
        ElseIf fmt.ToString.Contains("LANDSCAPE_UHD2160") Then
            Return New GraphicsSize(3840, 2160)
        ElseIf fmt.ToString.Contains("PORTRAIT_HD1280") Then
            Return New GraphicsSize(720, 1280)
        ElseIf fmt.ToString.Contains("PORTRAIT_HD1920") Then
            Return New GraphicsSize(1080, 1920)
        Else 'Landscape 720p
            Return New GraphicsSize(1280, 720)
        End If
    End Function

    Public Shared Function GetFormatFromSize(ByVal sz As GraphicsSize) As GraphicsFormat
        ' Only the height decides the format; the width is ignored. Example: 720 by 1280 has
        ' height 1280 and gives PORTRAIT_HD1280, and any unlisted height gives LANDSCAPE_HD720.
        Select Case sz.Height
            Case 720
                Return GraphicsFormat.LANDSCAPE_HD720
            Case 1080
                Return GraphicsFormat.LANDSCAPE_HD1080
            Case 2160
                Return GraphicsFormat.LANDSCAPE_UHD2160
            Case 1280
                Return GraphicsFormat.PORTRAIT_HD1280
            Case 1920
                Return GraphicsFormat.PORTRAIT_HD1920
            Case Else 'Landscape720
                Return GraphicsFormat.LANDSCAPE_HD720
        End Select
    End Function

    ''' <summary>
    ''' A lower bound that also maps NaN to min. Example: MinSingle(-2, 0) returns 0, and
    ''' MinSingle(3, 0) returns 3.
    ''' </summary>
    Public Shared Function MinSingle(ByVal inp As Single, ByVal min As Single) As Single
        If Single.IsNaN(inp) Then
            Return min
        Else
            If inp < min Then
                Return min
            Else
                Return inp
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes a line of length √2 at the given angle, centers it on the unit square, then slides
    ''' each end along the line until it lies inside 0..1. Example: angle 0 gives x ≈ 1.414, x0 ≈
    ''' 0.207, x1 ≈ -0.207 and x2 ≈ 1.207. Both ends are then clipped to give {0, 0, 1, 0}.
    ''' </summary>
    Public Shared Function AngleToPoints(ByVal angle As Single) As Single()
        Dim rads As Single = DegreesToRadians(angle)
        Dim x As Single = CSng((Math.Cos(rads) * Math.Sqrt(2)))
        Dim y As Single = CSng((Math.Sin(rads) * Math.Sqrt(2)))
        Dim x0 As Single = (x / 2)
        Dim y0 As Single = (y / 2)
        If x0 <> 0 Then
            x0 = CSng((x0 - 0.5))
        End If
        If y0 <> 0 Then
            y0 = CSng((y0 - 0.5))
        End If
        Dim x1 As Single = -x0
        Dim y1 As Single = -y0
        Dim x2 As Single = (x - x0)
        Dim y2 As Single = (y - y0)
        ' The slope uses the angle reduced mod 180, because a line's tangent repeats every 180
        ' degrees.
        Dim gradientRads As Single = DegreesToRadians(angle Mod 180)
        If x1 < 0 Then
            Dim newy1 As Single = CSng(y1 - Math.Tan(gradientRads) * x1)
            x1 = 0
            y1 = newy1
        End If
        If (x1 > 1) Then
            Dim newy1 As Single = CSng(y1 + Math.Tan(gradientRads) * (1 - x1))
            x1 = 1
            y1 = newy1
        End If
        If (x2 < 0) Then
            Dim newy2 As Single = CSng(y2 - Math.Tan(gradientRads) * x2)
            x2 = 0
            y2 = newy2
        End If
        If (x2 > 1) Then
            Dim newy2 As Single = CSng(y2 + Math.Tan(gradientRads) * (1 - x2))
            x2 = 1
            y2 = newy2
        End If
        If (y1 < 0) Then
            Dim newx1 As Single = CSng(x1 - Math.Cos(gradientRads) * y1)
            y1 = 0
            x1 = newx1
        End If
        If (y1 > 1) Then
            Dim newx1 As Single = CSng(x1 + Math.Cos(gradientRads) * (1 - y1))
            y1 = 1
            x1 = newx1
        End If
        If (y2 < 0) Then
            Dim newx2 As Single = CSng(x2 - Math.Cos(gradientRads) * y2)
            y2 = 0
            x2 = newx2
        End If
        If (y2 > 1) Then
            Dim newx2 As Single = CSng(x2 + Math.Cos(gradientRads) * (1 - y2))
            y2 = 1
            x2 = newx2
        End If
        Return New Single() {x1, y1, x2, y2}
    End Function

    Private Shared Function Clamp(ByVal input As Single) As Single
        If (input < 0) Then Return 0
        If (input > 1) Then Return 1
        Return input
    End Function

    ''' <summary>
    ''' Gives a line through the rectangle's center that is as long as the diagonal, with no
    ''' clipping. Example: angle 0 with w 100 and h 50 gives length ≈ 111.80, x1 ≈ 5.90, and a
    ''' result of {-5.90, 0, 105.90, 0}. That line is centered on x = 50.
    ''' </summary>
    Public Shared Function AngleToPoints(ByVal angle As Single, ByVal w As Single, ByVal h As Single) As Single()
        Dim gradientRads As Single = DegreesToRadians(angle)

        ' This holds the squared diagonal; the square root is taken below.
        Dim diagonal As Single = CSng((Math.Pow(w, 2) + Math.Pow(h, 2)))

        Dim x As Single = CSng((Math.Cos(gradientRads) * Math.Sqrt(diagonal)))
        Dim y As Single = CSng((Math.Sin(gradientRads) * Math.Sqrt(diagonal)))

        Dim x1 As Single = (x / 2)
        Dim y1 As Single = (y / 2)

        ' Center on rectangle
        If x1 <> 0 Then x1 -= w / 2
        If y1 <> 0 Then y1 -= h / 2

        ' Extend line to two points
        Dim x0 As Single = -x1
        Dim y0 As Single = -y1
        Dim x2 As Single = x - x1
        Dim y2 As Single = y - y1

        Return New Single() {x0, y0, x2, y2}
    End Function

    ''' <summary>
    ''' Returns the direction from the first point to the second in degrees, with negative results
    ''' moved into [0, 360). Example: (0, 0) to (1, 0) gives 0, and (0, 0) to (0, -1) gives 270.
    ''' </summary>
    Public Shared Function PointsToAngle(ByVal x0 As Single, ByVal y0 As Single, ByVal x1 As Single, ByVal y1 As Single) As Single
        Dim x As Single = x1 - x0
        Dim y As Single = y1 - y0
        Dim angle As Single = RadiansToDegrees(CSng(Math.Atan2(y, x)))
        If (angle < 0) Then angle += 360
        Return angle
    End Function

End Class
