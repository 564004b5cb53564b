''' <summary>
''' Caches a device resource built from its property values and rebuilds it lazily. A property
''' change only sets a dirty flag. The next GetResource call runs the subclass's CreateResource,
''' swaps in the result, and then disposes the old resource unless it is marked Shared. The flag
''' starts as True, so the first GetResource always creates a resource. Disposal releases the cached
''' resource under the same Shared rule.
''' </summary>
Public MustInherit Class GraphicsResourceProperties
    Inherits GraphicsCompositionProperties
    Implements ICloneable

    Protected m_Resource As GraphicsResource
    Private m_ResoureChanged As Boolean = True

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    Public ReadOnly Property Composition As GraphicsCompositionBase
        Get
            Return m_Composition
        End Get
    End Property

    Protected MustOverride Function CreateResource() As GraphicsResource

    Public Function [GetResource]() As GraphicsResource
        If m_ResoureChanged Then
            m_ResoureChanged = False
            Dim previous As GraphicsResource = m_Resource
            m_Resource = CreateResource()
            If previous IsNot Nothing AndAlso Not previous.Shared Then
                previous.Dispose()
            End If

        End If
        Return m_Resource
    End Function
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Invalidate()
        MyBase.OnPropertyChanged(e)
    End Sub
    Protected Sub Invalidate()
        m_ResoureChanged = True


    End Sub

    Protected Overrides Sub DisposeInternal()
        If m_Resource IsNot Nothing Then
            If Not m_Resource.Shared Then
                m_Resource.Dispose()
            End If
            m_Resource = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub

    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

End Class
