''' <summary>
''' </summary>
Public Class BlinkChangeConverter
    Inherits GraphicsChangeConverter

    ''' <summary>
    ''' Running phase for the blink. Each Convert call that gets a Single change adds to it, so one
    ''' instance carries its phase from call to call.
    ''' </summary>
    Private m_Value As Single = 0.0F

    ''' <summary>
    ''' </summary>
    Public Overrides Function Convert(ByVal value As Object, ByVal change As Object) As Object
        If TypeOf value Is Boolean AndAlso TypeOf change Is Single Then
            m_Value += change
            ' The result is True for the first half of each whole unit of the accumulated value.
            ' For example, 2.3 has fraction 0.3 and gives True, while 2.7 has fraction 0.7 and
            ' gives False.
            If m_Value - Math.Truncate(m_Value) >= 0.5 Then
                Return False
            End If
            Return True
        Else
            ' Any other pair of types falls back to late-bound addition of value and change.
            Return value + change
        End If
    End Function

End Class
