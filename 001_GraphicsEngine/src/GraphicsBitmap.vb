' Bitmap resource base whose CreateResource returns the already held resource instead of building
' a new one.
Imports System.Drawing.Imaging

Public MustInherit Class GraphicsBitmap
    Inherits GraphicsResourceProperties

    Protected Overrides Function CreateResource() As GraphicsResource
        Return m_Resource
    End Function

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

End Class
