''' <summary>
''' Describes the shape to draw and builds its vertex buffer on the composition's device. The shape
''' is either one of the built-in types in the Type property or a custom vertex description, and the
''' custom description wins whenever it is set. The custom description is held in a plain field
''' outside the property table, so its setter calls Invalidate directly.
''' </summary>
<GraphicsXMLAttribute("Geometry", True)>
Public Class GraphicsGeometry
    Inherits GraphicsResourceProperties

    Public Const TYPE_PROPERTY As String = "Type"

    Private m_CustomVertexDescription As GraphicsVertexDescription

    Public Property CustomVertexDescription As GraphicsVertexDescription
        Get
            Return m_CustomVertexDescription
        End Get
        Set(value As GraphicsVertexDescription)
            ' Invalidate is called because this field is outside the property table and so does
            ' not change through it.
            m_CustomVertexDescription = value
            Invalidate()
        End Set
    End Property

    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(TYPE_PROPERTY, GraphicsGeometryType.Plane)
    End Sub

    Public Property Type As GraphicsGeometryType
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsGeometryType)
        End Get
        Set(value As GraphicsGeometryType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property

    Protected Overrides Function CreateResource() As GraphicsResource
        ' A custom description takes priority, so Type is ignored while one is set.
        If m_CustomVertexDescription IsNot Nothing Then
            Return m_Composition.Device.CreateVertexBuffer(m_CustomVertexDescription)
        End If

        Select Case Type
            Case GraphicsGeometryType.Triangle
                Return m_Composition.Device.CreateVertexBuffer(GraphicsVertexBufferResource.CreateTriangle)
            Case GraphicsGeometryType.Cube
                Return m_Composition.Device.CreateVertexBuffer(GraphicsVertexBufferResource.CreateCube)
            ' Plane and any other type value both produce the plane buffer.
            Case Else 'plane
                Return m_Composition.Device.CreateVertexBuffer(GraphicsVertexBufferResource.CreatePlane)
        End Select
    End Function

    ''' <summary>
    ''' The copy is made on the same composition and copies Type.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New GraphicsGeometry(m_Composition) With {
            .Type = Type
        }
    End Function

    Public Overrides Function ToString() As String
        Return Type.ToString
    End Function

End Class
