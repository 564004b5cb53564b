''' <summary>
''' Carries a message to the user interface and, for a confirmation, the answer back.
''' </summary>
Public Class GraphicsUserInterfaceEventArgs
    Inherits EventArgs
    Public Property Message As String
    Public Property Source As String
    ''' <summary>
    ''' Set by the handler of ShowConfirmation; False when nobody answers.
    ''' </summary>
    Public Property Confirmed As Boolean

    Public Sub New(ByVal msg As String, ByVal src As String)
        Message = msg
        Source = src
    End Sub
End Class
