''' <summary>
''' </summary>
Public Structure GraphicsAlignSet
    Public Src As GraphicsVector2
    Public Dst As GraphicsVector2
    Public Adjustment As GraphicsVector2

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal s As GraphicsVector2, ByVal d As GraphicsVector2)
        Src = s
        Dst = d
        ' Adjustment is the offset that carries Src onto Dst, computed once at construction. For
        ' example, Src (10, 20) and Dst (30, 5) give (20, -15). Changing Src or Dst later does not
        ' recompute it.
        Adjustment = New GraphicsVector2(Dst.X - Src.X, Dst.Y - Src.Y)
    End Sub

    ''' <summary>
    ''' </summary>
    Public Shared ReadOnly Property Zero() As GraphicsAlignSet
        Get
            ' A default structure, so its Adjustment is never computed from its Src and Dst.
            Return New GraphicsAlignSet()
        End Get
    End Property
    ''' <summary>
    ''' </summary>
    Public Shared Operator =(ByVal x As GraphicsAlignSet, ByVal y As GraphicsAlignSet) As Boolean
        ' Compares all three fields, so two sets with equal Src and Dst but different Adjustment
        ' values are unequal.
        Return (x.Src = y.Src AndAlso x.Dst = y.Dst AndAlso x.Adjustment = y.Adjustment)
    End Operator

    ''' <summary>
    ''' </summary>
    Public Shared Operator <>(ByVal x As GraphicsAlignSet, ByVal y As GraphicsAlignSet) As Boolean
        Return Not (x = y)
    End Operator
End Structure
