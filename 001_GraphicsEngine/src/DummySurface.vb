''' <summary>
''' </summary>
Public Class DummySurface
    Inherits GraphicsSurface

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal props As GraphicsSurfaceProperties)
        ' Only forwards the properties to the base surface.
        MyBase.New(props)
    End Sub

End Class
