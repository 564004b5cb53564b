''' <summary>
''' Geometry for a vertex buffer: positions with texture coordinates, and triangles as index
''' triples into them.
''' </summary>
Public Class GraphicsVertexDescription
    Public Positions() As GraphicsVector
    ''' <summary>
    ''' One per position; (0, 0) is the top-left of the surface, (1, 1) the bottom-right.
    ''' </summary>
    Public TextureCoordinates() As GraphicsVector2
    Public Indices() As Integer

    Public Sub New(ByVal p() As GraphicsVector, ByVal t() As GraphicsVector2, ByVal i() As Integer)
        Positions = p
        TextureCoordinates = t
        Indices = i
    End Sub
End Class
