''' <summary>
''' A two-coordinate point whose X and Y are Single entries in the base property table, both
''' starting at 0. Reads, writes, change events and XML attributes all go through GraphicsProperties
''' and GraphicsProperty.
''' </summary>
<GraphicsXMLAttribute("Point", True)> _
Public Class GraphicsPoint
    Inherits GraphicsProperties

    Public Const X_PROPERTY As String = "X"
    Public Const Y_PROPERTY As String = "Y"
    Sub New()
        AddProperty("X", 0.0F)
        AddProperty("Y", 0.0F)
    End Sub

    Public Property X() As Single
        Get
            Return GetPropertySingle("X")
        End Get
        Set(ByVal value As Single)
            SetPropertySingle("X", value)
        End Set
    End Property

    Public Property Y() As Single
        Get
            Return GetPropertySingle("Y")
        End Get
        Set(ByVal value As Single)
            SetPropertySingle("Y", value)
        End Set
    End Property
End Class
