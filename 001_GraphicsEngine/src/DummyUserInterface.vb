''' <summary>
''' </summary>
Public Class DummyUserInterface
    Inherits GraphicsUserInterface

    ''' <summary>
    ''' </summary>
    Public Overrides Sub SetCursor(ByVal c As GraphicsCursor)
    End Sub

    ''' <summary>
    ''' </summary>
    Public Overrides Sub SetClipboard(ByVal value As String)
    End Sub

    ''' <summary>
    ''' </summary>
    Public Overrides Function GetClipboard() As String
        ' Always returns an empty string, and SetClipboard keeps nothing, so a value that is set
        ' is never read back.
        Return ""
    End Function
End Class
