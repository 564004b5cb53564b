''' <summary>
''' Base transform resource whose default projection ignores the viewport and returns an
''' origin-anchored rectangle of size sz.
''' </summary>
Public Class GraphicsTransformResource
    Inherits GraphicsResource

    Public Overridable Function ProjectRectangle(ByVal vp As GraphicsSize, ByVal sz As GraphicsSize) As GraphicsRectangleF
        Return New GraphicsRectangleF(0, 0, sz.Width, sz.Height)
    End Function

End Class
