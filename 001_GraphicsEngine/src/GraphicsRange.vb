''' <summary>
''' A Basic Range Structure 
''' </summary>
<RangeAnimator()> _
Public Structure GraphicsRange
    Public X0 As Single
    Public Y0 As Single
    Public X1 As Single
    Public Y1 As Single

    ''' <summary>
    ''' Returns a string that represents the current object.
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        ' Writes the four values as X0,Y0,X1,Y1 separated by commas, which is the layout
        ' FromString splits back apart.
        Return GraphicsXML.SingleToString(X0) & "," & GraphicsXML.SingleToString(Y0) & "," & GraphicsXML.SingleToString(X1) & "," & GraphicsXML.SingleToString(Y1)
    End Function

    ''' <summary>
    ''' Accepts text in the ToString layout. Null, empty, or text that does not split into exactly
    ''' four comma-separated parts leaves every field unchanged; otherwise each part goes to
    ''' GraphicsXML.SingleTryParse separately.
    ''' </summary>
    Public Sub FromString(ByVal value As String)
        If Not String.IsNullOrEmpty(value) Then
            Dim parts() As String = value.Split(","c)
            If parts.Length = 4 Then
                GraphicsXML.SingleTryParse(parts(0), X0)
                GraphicsXML.SingleTryParse(parts(1), Y0)
                GraphicsXML.SingleTryParse(parts(2), X1)
                GraphicsXML.SingleTryParse(parts(3), Y1)
            End If
        End If
    End Sub

    Public Sub New(ByVal xx0 As Single, ByVal yy0 As Single, ByVal xx1 As Single, ByVal yy1 As Single)
        X0 = xx0
        Y0 = yy0
        X1 = xx1
        Y1 = yy1
    End Sub

    Public Shared Operator <>(ByVal x As GraphicsRange, ByVal y As GraphicsRange) As Boolean
        Return Not (x = y)
    End Operator

    ''' <summary>
    ''' Compares the floats exactly, with no tolerance, so values that differ only by rounding are
    ''' unequal.
    ''' </summary>
    Public Shared Operator =(ByVal x As GraphicsRange, ByVal y As GraphicsRange) As Boolean
        Return x.X0 = y.X0 AndAlso x.Y0 = y.Y0 AndAlso x.X1 = y.X1 AndAlso x.Y1 = y.Y1
    End Operator
End Structure
