''' <summary>
''' A Basic Vector Structure: a position, size, scale or rotation on three axes.
''' </summary>
<VectorAnimator()> _
Public Structure GraphicsVector
    Public X As Single
    Public Y As Single
    Public Z As Single

    Public Shared ReadOnly Zero As New GraphicsVector(0, 0, 0)
    ''' <summary>
    ''' One on X and Y, zero on Z: the smallest size of a flat object.
    ''' </summary>
    Public Shared ReadOnly One2D As New GraphicsVector(1, 1, 0)

    Public Sub New(ByVal xx As Single, ByVal yy As Single, ByVal zz As Single)
        X = xx
        Y = yy
        Z = zz
    End Sub

    ''' <summary>
    ''' Raises each component to at least the one of v: (0.5, 3, 0).Min(One2D) gives (1, 3, 0).
    ''' </summary>
    Public Sub Min(ByVal v As GraphicsVector)
        X = Math.Max(X, v.X)
        Y = Math.Max(Y, v.Y)
        Z = Math.Max(Z, v.Z)
    End Sub

    ''' <summary>
    ''' Three comma-separated values in invariant culture, the form FromString reads back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GraphicsXML.SingleToString(X) & "," & GraphicsXML.SingleToString(Y) & "," & GraphicsXML.SingleToString(Z)
    End Function

    ''' <summary>
    ''' Anything other than three comma-separated numbers leaves every field unchanged.
    ''' </summary>
    Public Sub FromString(ByVal value As String)
        Dim r As GraphicsVector
        If TryParse(value, r) Then
            X = r.X
            Y = r.Y
            Z = r.Z
        End If
    End Sub

    ''' <summary>
    ''' True only for three comma-separated numbers, so a plain number is not taken as a vector.
    ''' v is left unchanged when it returns False.
    ''' </summary>
    Public Shared Function TryParse(ByVal s As String, ByRef v As GraphicsVector) As Boolean
        If String.IsNullOrEmpty(s) Then Return False
        Dim parts() As String = s.Split(","c)
        If parts.Length <> 3 Then Return False
        Dim r As New GraphicsVector
        If GraphicsXML.SingleTryParse(parts(0), r.X) AndAlso GraphicsXML.SingleTryParse(parts(1), r.Y) AndAlso GraphicsXML.SingleTryParse(parts(2), r.Z) Then
            v = r
            Return True
        End If
        Return False
    End Function

    Public Shared Operator =(ByVal a As GraphicsVector, ByVal b As GraphicsVector) As Boolean
        Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
    End Operator

    Public Shared Operator <>(ByVal a As GraphicsVector, ByVal b As GraphicsVector) As Boolean
        Return Not (a = b)
    End Operator

    Public Shared Operator +(ByVal a As GraphicsVector, ByVal b As GraphicsVector) As GraphicsVector
        Return New GraphicsVector(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
End Structure
