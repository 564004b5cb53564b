''' <summary>
''' GraphicsResource for shape properties
''' </summary>
Public MustInherit Class GraphicsShapeResource
    Inherits GraphicsResource
    ''' <summary>
    ''' Holds the reference passed in, so later edits to that object show through Properties.
    ''' </summary>
    Protected m_Properties As GraphicsShapeProperties
    ''' <summary>
    ''' save new properties
    ''' </summary>
    Public Sub New(ByVal props As GraphicsShapeProperties)
        m_Properties = props
    End Sub
    ''' <summary>
    ''' Gets the properties used to create the shape
    ''' </summary>
    Public ReadOnly Property Properties As GraphicsShapeProperties
        Get
            Return m_Properties
        End Get
    End Property

End Class
