''' <summary>
''' A timeline event, made of its type and an optional data name, with a readable label for display
''' lists.
''' </summary>
Public Class GraphicsEventItem
    Public EventType As GraphicsEventType = GraphicsEventType.TransitionIn
    Public DataName As String = ""

    Public Sub New(ByVal e As GraphicsEventType, Optional ByVal dn As String = "")
        EventType = e
        DataName = dn
    End Sub

    Public Overrides Function ToString() As String
        Dim d As String
        ' A non-empty data name is appended in parentheses, for example "TransitionIn (Title)".
        If (Not String.IsNullOrEmpty(DataName)) Then
            d = EventType.ToString & " (" & DataName & ")"
        Else
            d = EventType.ToString
        End If
        Return d
    End Function
End Class
