''' <summary>
''' A GraphicsFrame created with both base constructor arguments set to zero.
''' </summary>
Public Class NullFrame
    Inherits GraphicsFrame
    Public Sub New()
        MyBase.New(0, 0)
    End Sub

End Class
