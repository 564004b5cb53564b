''' <summary>
''' Supplies countdown formatting for composite format strings. A format item of the form
''' "target|pattern" whose target parses as a date is rendered as the time left until that moment:
''' the remaining ticks are clamped at zero and formatted with the pattern, so 90 minutes left with
''' "HH:mm" gives "01:30". Any other format item falls back to ordinary formatting of the argument.
''' GetFormattedText passes the current time as argument 0 and returns the input unchanged if
''' formatting throws.
''' </summary>
Public Class TitleFormatter
    Implements ICustomFormatter
    Implements IFormatProvider
    Public Function Format(ByVal format1 As String, ByVal arg As Object, ByVal formatProvider As System.IFormatProvider) As String Implements System.ICustomFormatter.Format
        If format1 IsNot Nothing AndAlso format1.Contains("|") Then
            Dim ss() As String = format1.Split("|"c)
            Dim d As Date
            If Date.TryParse(ss(0), d) Then
                Dim td As TimeSpan = d.Subtract(Now)
                Dim newTicks As Long = td.Ticks
                If newTicks < 0 Then
                    newTicks = 0
                End If
                Dim nd As New Date(newTicks)
                Return nd.ToString(ss(1))
            End If
        End If
        Return String.Format("{0:" & format1 & "}", arg)
    End Function
    Public Function GetFormat(ByVal formatType As System.Type) As Object Implements System.IFormatProvider.GetFormat
        If formatType Is GetType(ICustomFormatter) Then
            Return Me
        End If
        Return Nothing
    End Function
    Public Function GetFormattedText(ByVal input As String) As String
        Try
            Return String.Format(Me, input, Now)
        Catch
            Return input
        End Try
    End Function
End Class
