''' <summary>
''' A device's vertex buffer, and the unit geometries the models are drawn on. Positions span 0
''' to 1 on each axis and are scaled by the model's Dimensions.
''' </summary>
Public Class GraphicsVertexBufferResource
    Inherits GraphicsResource

    ''' <summary>
    ''' A square of two triangles at Z = 0.
    ''' </summary>
    Public Shared Function CreatePlane() As GraphicsVertexDescription
        Return New GraphicsVertexDescription(
            {New GraphicsVector(0, 0, 0), New GraphicsVector(1, 0, 0), New GraphicsVector(1, 1, 0), New GraphicsVector(0, 1, 0)},
            {New GraphicsVector2(0, 0), New GraphicsVector2(1, 0), New GraphicsVector2(1, 1), New GraphicsVector2(0, 1)},
            {0, 1, 2, 0, 2, 3})
    End Function

    ''' <summary>
    ''' A triangle with its apex at the top centre, at Z = 0.
    ''' </summary>
    Public Shared Function CreateTriangle() As GraphicsVertexDescription
        Return New GraphicsVertexDescription(
            {New GraphicsVector(0.5, 0, 0), New GraphicsVector(1, 1, 0), New GraphicsVector(0, 1, 0)},
            {New GraphicsVector2(0.5, 0), New GraphicsVector2(1, 1), New GraphicsVector2(0, 1)},
            {0, 1, 2})
    End Function

    ''' <summary>
    ''' A cube of six faces, each with four vertices of its own so every face shows the whole
    ''' surface.
    ''' </summary>
    Public Shared Function CreateCube() As GraphicsVertexDescription
        ' Each face: four corners in the order top-left, top-right, bottom-right, bottom-left.
        Dim faces As Single()() = {
            New Single() {0, 0, 0, 1, 0, 0, 1, 1, 0, 0, 1, 0},
            New Single() {1, 0, 1, 0, 0, 1, 0, 1, 1, 1, 1, 1},
            New Single() {0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 1, 1},
            New Single() {1, 0, 0, 1, 0, 1, 1, 1, 1, 1, 1, 0},
            New Single() {0, 0, 1, 1, 0, 1, 1, 0, 0, 0, 0, 0},
            New Single() {0, 1, 0, 1, 1, 0, 1, 1, 1, 0, 1, 1}}
        Dim corners() As GraphicsVector2 = {New GraphicsVector2(0, 0), New GraphicsVector2(1, 0), New GraphicsVector2(1, 1), New GraphicsVector2(0, 1)}
        Dim p As New List(Of GraphicsVector)
        Dim t As New List(Of GraphicsVector2)
        Dim i As New List(Of Integer)
        For Each f In faces
            Dim b As Integer = p.Count
            For c = 0 To 3
                p.Add(New GraphicsVector(f(c * 3), f(c * 3 + 1), f(c * 3 + 2)))
                t.Add(corners(c))
            Next
            i.AddRange({b, b + 1, b + 2, b, b + 2, b + 3})
        Next
        Return New GraphicsVertexDescription(p.ToArray(), t.ToArray(), i.ToArray())
    End Function
End Class
