''' <summary>
''' The exception the graphics engine raises for its own errors.
''' </summary>
Public Class GraphicsException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
