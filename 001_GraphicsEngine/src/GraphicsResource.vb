''' <summary>
''' Base Graphics class for Resources
''' </summary>
Public Class GraphicsResource
    Inherits GraphicsBase
    ''' <summary>
    ''' A shared resource is never disposed by GraphicsResourceProperties, either when it is
    ''' replaced or when its owner is disposed.
    ''' </summary>
    Private m_Shared As Boolean
    ''' <summary>
    ''' Creates a new instance of the GraphicsResource class.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' If the resource is shared
    ''' </summary>
    Public Property [Shared] As Boolean
        Get
            Return m_Shared
        End Get
        Set(ByVal value As Boolean)
            m_Shared = value
        End Set
    End Property

End Class
