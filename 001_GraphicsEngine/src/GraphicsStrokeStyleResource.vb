''' <summary>
''' A stroke style resource
''' </summary>
Public Class GraphicsStrokeStyleResource
    Inherits GraphicsResource

    ''' <summary>
    ''' Declares no fields or members beyond those of GraphicsResource.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
