''' <summary>
''' Sizes and places a destination object over a referenced object, enlarged by a padding on each of
''' its four sides. Render copies the object's location and dimensions, adjusted by Padding, onto
''' the destination and reports whether the size changed. It also registers the destination with the
''' object's own bounding, so GetBoundedObjects there lists it.
''' </summary>
<GraphicsXMLAttribute("Bounding", True)>
Public Class GraphicsBounding
    Inherits GraphicsObjectReference
    Implements ICloneable
    Public Const PADDING_PROPERTY As String = "Padding"



    Private m_BoundedObjects As List(Of GraphicsObject) = New List(Of GraphicsObject)


    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(PADDING_PROPERTY, New GraphicsRange(0, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Copies the referenced object name and the padding; the list of bounded destinations is not
    ''' copied.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New GraphicsBounding(m_Composition) With {.Object = Me.Object, .Padding = Padding}
    End Function
    Public Property Padding() As GraphicsRange
        Get
            Dim v = GetProperty(PADDING_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            Else
                Return CType(v, GraphicsRange)
            End If
        End Get
        Set(ByVal value As GraphicsRange)
            GetProperty(PADDING_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' With the object at (10, 20), size (100, 50), and padding X0 5, Y0 5, X1 10, Y1 0, the
    ''' destination moves to (5, 15) and becomes (115, 55). Returns True only when the dimensions
    ''' change; a move alone returns False, and so does a missing object.
    ''' </summary>
    Public Function Render(ByVal destination As GraphicsObject) As Boolean
        If m_Object Is Nothing Then
            RefreshObject()
        End If
        Dim so = m_Object
        If so IsNot Nothing Then
            Dim soBounding = so.Bounding()
            If soBounding IsNot Nothing Then
                If String.IsNullOrEmpty(soBounding.Object) = False Then
                    Return False ' dont bound a bounding box if it is linked
                End If
                ' This is how the object's own bounding learns of each destination that follows
                ' it.
                soBounding.AddDestination(destination)
            End If
            Dim pad As GraphicsRange = Padding
            Dim soLoc As GraphicsVector = so.Location
            Dim soDim As GraphicsVector = so.Dimensions
            Dim dstLoc As GraphicsVector = destination.Location
            Dim dstDim As GraphicsVector = destination.Dimensions
            soLoc.X -= pad.X0
            soLoc.Y -= pad.Y0
            soDim.X += pad.X0 + pad.X1
            soDim.Y += pad.Y0 + pad.Y1
            ' Negative padding can push a dimension to zero or below; it is then set to 1.
            If soDim.X <= 0 Then soDim.X = 1.0F
            If soDim.Y <= 0 Then soDim.Y = 1.0F

            If soLoc <> dstLoc Then
                destination.Location = soLoc
            End If
            If soDim <> dstDim Then
                destination.Dimensions = soDim
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Ignores Nothing and duplicates; the list is locked here and in GetBoundedObjects.
    ''' </summary>
    Public Sub AddDestination(ByVal dst As GraphicsObject)
        If dst IsNot Nothing Then
            SyncLock m_BoundedObjects
                If m_BoundedObjects.Contains(dst) = False Then
                    m_BoundedObjects.Add(dst)
                End If
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Returns a copy, so callers can iterate it while destinations are being added.
    ''' </summary>
    Public Function GetBoundedObjects() As GraphicsObject()
        SyncLock m_BoundedObjects
            Return m_BoundedObjects.ToArray
        End SyncLock
    End Function
End Class
