''' <summary>
''' </summary>
Public MustInherit Class DirectionBuilder
    Inherits GraphicsAnimationBuilder

#Region "Properties"
    ''' <summary>
    ''' </summary>
    Public Const DIRECTION_PROPERTY As String = "Direction"
#End Region

#Region "Public Methods - Accessors"
    ''' <summary>
    ''' </summary>
    Public Property Direction() As GraphicsDirection
        Get
            ' CInt accepts the value whether it is stored as the enumeration or as an integer, and
            ' the result converts back to GraphicsDirection.
            Return CInt(GetProperty(DIRECTION_PROPERTY).Value)
        End Get
        Set(ByVal Value As GraphicsDirection)
            GetProperty(DIRECTION_PROPERTY).Value = Value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        ' Registers Direction with Left as its default. Every derived transition therefore has a
        ' direction before BuildInternal reads it.
        AddProperty(DIRECTION_PROPERTY, GraphicsDirection.Left)
    End Sub
#End Region

End Class
