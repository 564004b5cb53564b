''' <summary>
''' Video frames of fixed size, plus an abstract destination that hands out frames and takes them
''' back. Frame dimensions are set at construction. Update overwrites the timestamp, event and
''' timeline state, so one frame object can be stamped again each time it is reused. Callers get
''' frames with GetNextFrame and give them back through ReturnFrame.
''' </summary>
Public MustInherit Class GraphicsFrame

    Private m_Width As Integer
    Private m_Height As Integer

    Private m_Timestamp As Long
    Private m_TimelineState As GraphicsTimelineState
    Private m_EventType As GraphicsEventType

    Public Sub New(ByVal w As Integer, ByVal h As Integer)
        m_Width = w
        m_Height = h
    End Sub

    Public ReadOnly Property Timestamp As Long
        Get
            Return m_Timestamp
        End Get
    End Property

    Public ReadOnly Property TimelineState As GraphicsTimelineState
        Get
            Return m_TimelineState
        End Get
    End Property

    Public ReadOnly Property EventType As GraphicsEventType
        Get
            Return m_EventType
        End Get
    End Property

    ''' <summary>
    ''' All three stamp values are replaced together, so a frame never mixes state from two updates.
    ''' </summary>
    Public Sub Update(ByVal t As Long, ByVal e As GraphicsEventType, ByVal s As GraphicsTimelineState)
        m_EventType = e
        m_Timestamp = t
        m_TimelineState = s
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            Return m_Width
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return m_Height
        End Get
    End Property

End Class

Public MustInherit Class GraphicsFrameDestination
    Inherits GraphicsDestination

    Public Sub New(ByVal dev As GraphicsDevice)
        MyBase.New(dev)
    End Sub

    ''' <summary>
    ''' Each frame taken here is meant to be handed back through ReturnFrame once the caller is done
    ''' with it.
    ''' </summary>
    Public MustOverride Function GetNextFrame() As GraphicsFrame
    Public MustOverride Sub ReturnFrame(ByVal s As GraphicsFrame)

End Class
