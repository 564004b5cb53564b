''' <summary>
''' References an existing object
''' </summary>
Public Class GraphicsPropertyReference
    Inherits GraphicsObjectReference

    ''' <summary>
    ''' Extends the object reference with a dotted property path, stored in the Property string, and
    ''' resolves that path against the resolved object into CurrentProperty. Changing Property
    ''' re-resolves the path, after the base has handled the event. RefreshObjectName works the
    ''' other way round: it rewrites Object to the current name of the cached object, which in turn
    ''' triggers a fresh lookup by that name.
    ''' </summary>
    Public Const PROPERTY_PROPERTY As String = "Property"
    Protected m_Property As GraphicsProperty

    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(PROPERTY_PROPERTY, "")
    End Sub

    Public Property [Property]() As String
        Get
            Return GetProperty(PROPERTY_PROPERTY).Value
        End Get
        Set(ByVal value As String)
            GetProperty(PROPERTY_PROPERTY).Value = value
        End Set
    End Property

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        ' The base runs first, so parents and subscribers receive the event before CurrentProperty
        ' is updated.
        MyBase.OnPropertyChanged(e)
        If e.Property.Name = PROPERTY_PROPERTY Then
            RefreshProperty()
        End If
    End Sub

    Public Sub RefreshProperty()
        ' When no object is resolved, the cached property is left as it was.
        If Not Me.m_Object Is Nothing Then
            Dim p As String = Me.Property
            m_Property = GetSubProperty(m_Object, p)
        End If
    End Sub

    Public Sub RefreshObjectName()
        If Not Me.m_Composition Is Nothing AndAlso TypeOf (m_Composition) Is GraphicsCompositionRenderBase Then
            Dim c As GraphicsCompositionRenderBase = DirectCast(m_Composition, GraphicsCompositionRenderBase)
            For i As Integer = 0 To c.Count - 1
                Dim o As GraphicsObject = c.Item(i)
                ' Matches by instance, so the stored name follows the cached object even if its
                ' name has changed. If the object isn't found, Object stays unchanged.
                If o Is m_Object Then
                    Me.Object = o.Name
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resolves the path one segment at a time. The first segment names a property of o. Further
    ''' segments descend into a nested property object, or into a vector through a
    ''' GraphicsVectorProperties wrapper around the property. For example, Origin.X finds Origin and
    ''' then X on the Point it holds. An empty path, an unknown or Nothing segment, or extra
    ''' segments under any other type give Nothing.
    ''' </summary>
    Private Function GetSubProperty(ByVal o As GraphicsProperties, ByVal path As String) As GraphicsProperty
        If Not String.IsNullOrEmpty(path) Then
            Dim ps As String() = path.Split(".")
            Dim p As GraphicsProperty = o.GetProperty(ps(0))
            If ps.Length = 1 Then
                Return p
            ElseIf Not p Is Nothing AndAlso Not p.Value Is Nothing Then
                If TypeOf (p.Value) Is GraphicsProperties Then
                    path = path.Substring(ps(0).Length + 1)
                    Dim v As GraphicsProperties = p.Value
                    Return GetSubProperty(v, path)
                ElseIf TypeOf (p.Value) Is GraphicsVector Then
                    path = path.Substring(ps(0).Length + 1)
                    If Not String.IsNullOrEmpty(path) Then
                        Dim v As New GraphicsVectorProperties(p)
                        Return GetSubProperty(v, path)
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

    Public ReadOnly Property CurrentProperty() As GraphicsProperty
        Get
            Return m_Property
        End Get
    End Property
End Class
