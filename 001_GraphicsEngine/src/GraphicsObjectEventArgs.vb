''' <summary>
''' Event data that pairs a graphics object with the property change event that concerns it.
''' </summary>
Public Class GraphicsObjectEventArgs
    Inherits EventArgs
    Public [Object] As GraphicsObject
    Public PropertyEvent As GraphicsPropertyEventArgs

    Sub New(ByVal ob As GraphicsObject, ByVal e As GraphicsPropertyEventArgs)
        Me.Object = ob
        Me.PropertyEvent = e
    End Sub
End Class
