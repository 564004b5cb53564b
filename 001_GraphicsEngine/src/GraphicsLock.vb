''' <summary>
''' Declares a class that defines no members and holds no state.
''' </summary>
Public Class GraphicsLock

End Class
