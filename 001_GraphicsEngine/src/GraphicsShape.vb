''' <summary>
''' Stores a shape's outline as a Points list of GraphicsPoint items and turns it into a device
''' shape resource. ToProperties copies each point's X and Y into a GraphicsVector2 array in list
''' order, and gives an empty array when the list is Nothing. FromProperties does the reverse and
''' always builds a fresh list. Clone round-trips through these two methods, so the copy on the same
''' composition has new point objects. CreateResource passes the array form to the composition's
''' device.
''' </summary>
<GraphicsXMLAttribute("Shape", True)> Public Class GraphicsShape
        Inherits GraphicsResourceProperties
        Public Const POINTS_PROPERTY As String = "Points"

        Public Sub New(ByVal c As GraphicsCompositionBase)
            MyBase.New(c)

            AddProperty(POINTS_PROPERTY, New GraphicsPropertiesList())

        End Sub

        Public Property Points As GraphicsPropertiesList
            Get
                Return CType(GetProperty(POINTS_PROPERTY).Value, GraphicsPropertiesList)
            End Get
            Set(ByVal value As GraphicsPropertiesList)
                GetProperty(POINTS_PROPERTY).Value = value
            End Set
        End Property
        Public Function ToProperties() As GraphicsShapeProperties
            Dim p As New GraphicsShapeProperties
            Dim list As New List(Of GraphicsVector2)
            Dim pointList As GraphicsPropertiesList = Me.Points
            If pointList IsNot Nothing Then
                For n As Integer = 0 To pointList.Count - 1
                    Dim item As GraphicsPoint = CType(pointList.Item(n), GraphicsPoint)
                    list.Add(New GraphicsVector2() With {.X = item.X, .Y = item.Y})
                Next
            End If
            p.Points = list.ToArray()

            Return p
        End Function
        Public Sub FromProperties(ByVal p As GraphicsShapeProperties)
            Dim l As New GraphicsPropertiesList
            If p.Points IsNot Nothing Then
                For Each v As GraphicsVector2 In p.Points
                    l.Add(New GraphicsPoint() With {.X = v.X, .Y = v.Y})
                Next
            End If
            Points = l
        End Sub
        Public Overrides Function Clone() As Object
            Dim g As New GraphicsShape(m_Composition)
            g.FromProperties(Me.ToProperties())
            Return g
        End Function
        Protected Overrides Function CreateResource() As GraphicsResource
            Return m_Composition.Device.CreateShape(Me.ToProperties())
        End Function

    End Class
