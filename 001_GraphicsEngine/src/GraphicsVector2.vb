''' <summary>
''' A Basic Two-Dimensional Vector Structure: a point, offset or radius.
''' </summary>
<Vector2Animator()> _
Public Structure GraphicsVector2
    Public X As Single
    Public Y As Single

    Public Shared ReadOnly Zero As New GraphicsVector2(0, 0)

    Public Sub New(ByVal xx As Single, ByVal yy As Single)
        X = xx
        Y = yy
    End Sub

    ''' <summary>
    ''' Two comma-separated values in invariant culture, the form FromString reads back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GraphicsXML.SingleToString(X) & "," & GraphicsXML.SingleToString(Y)
    End Function

    ''' <summary>
    ''' Anything other than two comma-separated numbers leaves both fields unchanged.
    ''' </summary>
    Public Sub FromString(ByVal value As String)
        If String.IsNullOrEmpty(value) Then Return
        Dim parts() As String = value.Split(","c)
        If parts.Length <> 2 Then Return
        Dim xx, yy As Single
        If GraphicsXML.SingleTryParse(parts(0), xx) AndAlso GraphicsXML.SingleTryParse(parts(1), yy) Then
            X = xx
            Y = yy
        End If
    End Sub

    Public Shared Operator =(ByVal a As GraphicsVector2, ByVal b As GraphicsVector2) As Boolean
        Return a.X = b.X AndAlso a.Y = b.Y
    End Operator

    Public Shared Operator <>(ByVal a As GraphicsVector2, ByVal b As GraphicsVector2) As Boolean
        Return Not (a = b)
    End Operator

    Public Shared Operator +(ByVal a As GraphicsVector2, ByVal b As GraphicsVector2) As GraphicsVector2
        Return New GraphicsVector2(a.X + b.X, a.Y + b.Y)
    End Operator
End Structure
