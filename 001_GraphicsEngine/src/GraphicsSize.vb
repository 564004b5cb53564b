''' <summary>
''' A Basic Size Structure 
''' </summary>
Public Structure GraphicsSize
    ''' <summary>
    ''' Negative values are not rejected.
    ''' </summary>
    Public Width As Integer
    Public Height As Integer
    Public Shared Empty As GraphicsSize
    Shared Sub New()
        ' Empty is 0 by 0, the same as the default value of the structure.
        Empty = New GraphicsSize(0, 0)
    End Sub
    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(ByVal w As Integer, ByVal h As Integer)
        Width = w
        Height = h
    End Sub
    ''' <summary>
    ''' Returns a string that represents the current object.
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        Return "{Width=" & Width & ",Height=" & Height & "}"
    End Function
    Public Shared Operator <>(ByVal x As GraphicsSize, ByVal y As GraphicsSize) As Boolean
        Return Not (x = y)
    End Operator

    Public Shared Operator =(ByVal x As GraphicsSize, ByVal y As GraphicsSize) As Boolean
        ' Sizes are equal only when both dimensions match.
        Return x.Width = y.Width AndAlso x.Height = y.Height
    End Operator
End Structure
