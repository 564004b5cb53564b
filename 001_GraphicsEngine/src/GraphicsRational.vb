''' <summary>
''' Holds a frame rate as a numerator/denominator pair and stores it as text in the form "num/den".
''' FromString assigns only when the text has exactly one slash, and Integer.TryParse sets a part
''' that fails to parse to 0. ToFPS divides the numerator by the denominator. ToInterval inverts
''' that into ticks per frame: 30/1 gives 1/30 × 10,000,000, or about 333,333 ticks.
''' </summary>
Public Structure GraphicsRational
    Public Numerator As Integer
    Public Denominator As Integer
    Public Overrides Function ToString() As String
        Return Numerator & "/" & Denominator
    End Function
    Public Sub FromString(ByVal value As String)
        Dim parts() As String = value.Split("/"c)
        If parts.Length = 2 Then
            Integer.TryParse(parts(0), Numerator)
            Integer.TryParse(parts(1), Denominator)
        End If
    End Sub
    Public Sub New(ByVal num As Integer, ByVal den As Integer)
        Numerator = num
        Denominator = den
    End Sub
    Public Function ToInterval() As Integer
        Return CInt(CSng(Denominator / Numerator) * TimeSpan.TicksPerSecond)
    End Function
    Public Function ToFPS() As Single
        Return CSng(Numerator / Denominator)
    End Function
    Public Shared Operator <>(ByVal x As GraphicsRational, ByVal y As GraphicsRational) As Boolean
        Return Not (x = y)
    End Operator

    Public Shared Operator =(ByVal x As GraphicsRational, ByVal y As GraphicsRational) As Boolean
        Return x.Numerator = y.Numerator AndAlso x.Denominator = y.Denominator
    End Operator
End Structure
