' Drives a list of GraphicsAnimation objects from a GraphicsClock. Each FrameTick calls Tick under
' m_Lock, which renders every animation at the current clock time, works out a combined Running,
' Holding or Stopped state, raises PositionChanged and moves the clock time on by one frame
' interval. Begin and Finish reset the clock time and forward to each animation. Entering Stopped
' or Holding sets a one-shot flag that CheckEventPending reads. The list is stored as the
' Animations property and mirrored in m_Animations, which the query methods scan by property,
' object or position.
Imports System.Reflection

<GraphicsXMLAttribute("Timeline", True)> _
Public Class GraphicsTimeline
    Inherits GraphicsProperties

    Public Event PositionChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Mirror of the Animations property value, kept in step by OnPropertyChanged; Begin, Finish
    ''' and the query methods iterate this field.
    ''' </summary>
    Private m_Animations As New GraphicsPropertiesList
    ''' <summary>
    ''' Seconds since Begin; Tick renders at this time and then adds m_Interval, and Begin and
    ''' Finish reset it to 0.
    ''' </summary>
    Private m_ClockTime As Single
    ''' <summary>
    ''' Seconds per frame; the constructor replaces this default with the clock's frame rate.
    ''' </summary>
    Private m_Interval As Single = 1 / 60
    Public Const ANIMATIONS_PROPERTY As String = "Animations"

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        ' When the whole Animations list is replaced, re-point the mirror so later scans see the
        ' new list rather than the old one.
        If e.Property.Name = ANIMATIONS_PROPERTY Then
            Me.m_Animations = Me.Animations
        End If
        MyBase.OnPropertyChanged(e)
    End Sub

    Public Sub New(ByVal c As GraphicsClock, ByVal e As GraphicsEventType)
        MyBase.New()
        ' Frame length is the inverse of the FPS ratio, e.g. 30/1 gives 1/30 s per tick.
        Me.m_Interval = c.FPS.Denominator / c.FPS.Numerator
        ' Registers the same list object that m_Animations holds, so both start out referring to
        ' one list.
        Me.AddProperty(ANIMATIONS_PROPERTY, Me.m_Animations)
        Me.m_Clock = c
        Me.m_EventType = e
    End Sub

    Private m_State As GraphicsTimelineState = GraphicsTimelineState.None
    Private m_EventType As GraphicsEventType = GraphicsEventType.None
    Public ReadOnly Property EventType() As GraphicsEventType
        Get
            Return Me.m_EventType
        End Get
    End Property


    Public WithEvents m_Clock As GraphicsClock
    Private m_ClockRestart As Boolean

    Public Property RestartOnClock() As Boolean
        Get
            Return Me.m_ClockRestart
        End Get
        Set(ByVal value As Boolean)
            Me.m_ClockRestart = value
        End Set
    End Property


    Public ReadOnly Property State() As GraphicsTimelineState
        Get
            Return Me.m_State
        End Get
    End Property

    Public ReadOnly Property StoppedOrHolding() As Boolean
        Get
            ' True when a frame tick should no longer advance the timeline, that is after it has
            ' fully stopped or is only holding finished animations.
            Return Me.m_State = GraphicsTimelineState.Holding Or Me.m_State = GraphicsTimelineState.Stopped
        End Get
    End Property


    Protected Sub SetState(ByVal s As GraphicsTimelineState)
        ' Only a real change counts, so setting the current state again does not raise a pending
        ' event.
        If Me.m_State <> s Then
            Me.m_State = s
            Me.OnStateChanged()
        End If
    End Sub

    Protected Sub OnPositionChanged()
        RaiseEvent PositionChanged(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnStateChanged()
        ' Only transitions into Stopped or Holding are reported; entering Running sets no flag.
        If Me.StoppedOrHolding Then
            Me.m_EventPending = True
        End If
    End Sub

    Private m_EventPending As Boolean = False
    ''' <summary>
    ''' Read-and-clear: returns True once per reported transition, then False until the next one.
    ''' </summary>
    Public Function CheckEventPending() As Boolean
        If Me.m_EventPending Then
            Me.m_EventPending = False
            Return True
        Else
            Return False
        End If
    End Function

    Friend m_ID As Guid = Guid.NewGuid()

    Public Function Find(ByVal prop As GraphicsProperty, ByVal pos As Single) As GraphicsAnimation()
        Dim result As New List(Of GraphicsAnimation)
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.CurrentProperty Is prop Then
                ' Inclusive range, so an animation that stops at pos and one that starts at pos
                ' both match; properties are matched by reference.
                If anim.StartPosition <= pos And anim.StopPosition >= pos Then
                    result.Add(anim)
                End If
            End If
        Next
        Return result.ToArray
    End Function

    Public Function GetNext(ByVal prop As GraphicsProperty, ByVal pos As Single) As GraphicsAnimation
        Dim result As GraphicsAnimation = Nothing
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.CurrentProperty Is prop Then
                ' Only animations starting strictly after pos count; the earliest start wins, and
                ' on a tie the first in the list is kept. With starts 2, 5 and 3 and pos 1 this
                ' returns the one starting at 2, or Nothing if none qualifies.
                If anim.StartPosition > pos Then
                    If result Is Nothing Then
                        result = anim
                    Else
                        If anim.StartPosition < result.StartPosition Then
                            result = anim
                        End If
                    End If
                End If
            End If
        Next
        Return result
    End Function

    Public Function GetPrevious(ByVal prop As GraphicsProperty, ByVal pos As Single) As GraphicsAnimation
        Dim result As GraphicsAnimation = Nothing
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.CurrentProperty Is prop Then
                ' Mirror of GetNext: the animation that ends last among those ending strictly
                ' before pos.
                If anim.StopPosition < pos Then
                    If result Is Nothing Then
                        result = anim
                    Else
                        If anim.StopPosition > result.StopPosition Then
                            result = anim
                        End If
                    End If
                End If
            End If
        Next
        Return result
    End Function


    Public Function FindAtKeyFrame(ByVal obj As GraphicsObject, ByVal pos As Single) As GraphicsAnimation()
        Dim result As New List(Of GraphicsAnimation)
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.CurrentObject Is obj Then
                ' Exact Single comparison, so pos must equal a stored start or stop value exactly.
                If anim.StartPosition = pos Or anim.StopPosition = pos Then
                    result.Add(anim)
                End If
            End If
        Next
        Return result.ToArray
    End Function

    Public Function Find(ByVal obj As GraphicsObject) As GraphicsAnimation()
        Dim result As New List(Of GraphicsAnimation)
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.CurrentObject Is obj Then
                result.Add(anim)
            End If
        Next
        Return result.ToArray
    End Function

    Public Function GetKeyFrames(ByVal obj As GraphicsObject, ByVal prop As String) As Single()
        Dim result As New List(Of Single)
        ' Position 0 is always present, even with no animations.
        result.Add(0)
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            ' A Nothing object or property name acts as a wildcard.
            If obj Is Nothing OrElse anim.CurrentObject Is obj Then
                If prop Is Nothing OrElse anim.Property = prop Then
                    ' Deduplicated by exact value and sorted afterwards, e.g. animations spanning
                    ' 1–3 and 3–5 give {0, 1, 3, 5}.
                    If Not result.Contains(anim.StartPosition) Then
                        result.Add(anim.StartPosition)
                    End If
                    If Not result.Contains(anim.StopPosition) Then
                        result.Add(anim.StopPosition)
                    End If
                End If
            End If
        Next
        result.Sort()
        Return result.ToArray
    End Function


    Public Function GetDurationByProperty(ByVal prop As String) As Single
        ' Starts at 0, so a property with no animations gives 0.
        Dim iPos As Single = 0
        Dim i As Integer
        For i = 0 To Me.m_Animations.Count - 1
            Dim anim As GraphicsAnimation = CType(Me.m_Animations.Item(i), GraphicsAnimation)
            If anim.Property = prop Then
                If anim.StopPosition > iPos Then
                    iPos = anim.StopPosition
                End If
            End If
        Next
        Return iPos
    End Function

    Public ReadOnly Property Animations() As GraphicsPropertiesList
        Get
            Return CType(Me.GetProperty(ANIMATIONS_PROPERTY).Value, GraphicsPropertiesList)
        End Get
    End Property

    Public Sub Begin()
        ' Holds the lock so a frame tick cannot render between the reset and the animations' own
        ' Begin calls.
        SyncLock m_Lock
            Me.m_ClockTime = 0
            Me.SetState(GraphicsTimelineState.Running)
            Dim i As Integer
            For i = 0 To Me.m_Animations.Count - 1
                CType(Me.m_Animations.Item(i), GraphicsAnimation).Begin()
            Next
        End SyncLock
    End Sub

    Public Sub Finish()
        SyncLock m_Lock
            Dim i As Integer
            For i = 0 To Me.m_Animations.Count - 1
                CType(Me.m_Animations.Item(i), GraphicsAnimation).Finish()
            Next
            ' Set after the animations finish so the pending event reflects the finished state;
            ' the clock time is then reset to 0.
            Me.SetState(GraphicsTimelineState.Stopped)
            Me.m_ClockTime = 0
        End SyncLock
    End Sub

    Public Sub Tick()
        ' Timestamp records the time of the frame about to be rendered, in .NET ticks, e.g. 0.5 s
        ' gives 5,000,000.
        Me.m_Timestamp = CLng(Me.m_ClockTime * TimeSpan.TicksPerSecond)
        ' Ticks are ignored before Begin (None) and after Finish (Stopped); Holding still renders.
        If Me.m_State <> GraphicsTimelineState.Stopped And Me.m_State > GraphicsTimelineState.None Then
            Dim props As GraphicsPropertiesList = Me.Animations
            ' The combined state starts as Stopped. Any animation that has not reached its stop,
            ' or has an infinite duration, makes it Running. An ended animation that is still
            ' active turns Stopped into Holding, but never overrides Running.
            Dim s As GraphicsTimelineState = GraphicsTimelineState.Stopped
            Dim i As Integer
            For i = 0 To props.Count - 1
                Dim anim As GraphicsAnimation = CType(props.Item(i), GraphicsAnimation)
                ' The first render after Begin happens at time 0, because the clock time is only
                ' advanced after rendering.
                anim.Render(Me, Me.m_ClockTime)
                If anim.StopPosition > Me.m_ClockTime Or anim.StopPosition = GraphicsAnimation.INFINITE_DURATION Then
                    s = GraphicsTimelineState.Running
                Else
                    If anim.IsActive Then
                        If s = GraphicsTimelineState.Stopped Then
                            s = GraphicsTimelineState.Holding
                        End If
                    End If
                End If
            Next

            If s = GraphicsTimelineState.Stopped Then
                ' When every animation has ended and none is active, Finish stops the timeline and
                ' resets the clock time; no PositionChanged is raised for that frame.
                Me.Finish()
            Else
                If Me.m_State <> s Then
                    ' Only a move into Holding is applied here; a Running result leaves the
                    ' current state as it is.
                    If s = GraphicsTimelineState.Holding Then
                        Me.SetState(GraphicsTimelineState.Holding)
                    End If
                End If
                Me.OnPositionChanged()
                ' Advances by one frame; at 1/60 s an animation stopping at 1.0 keeps the state
                ' Running until the clock time accumulates past that stop value.
                Me.m_ClockTime += Me.m_Interval
            End If
        End If

    End Sub

    Private m_Timestamp As Long = 0
    Public ReadOnly Property Timestamp() As Long
        Get
            Return Me.m_Timestamp
        End Get
    End Property

    Public Sub RefreshReferences()
        Dim props As GraphicsPropertiesList = Me.Animations
        Dim i As Integer
        For i = 0 To props.Count - 1
            CType(props.Item(i), GraphicsAnimation).RefreshProperty()
        Next
    End Sub

    Public Sub RefreshObjectNames()
        Dim props As GraphicsPropertiesList = Me.Animations
        Dim i As Integer
        For i = 0 To props.Count - 1
            CType(props.Item(i), GraphicsAnimation).RefreshObjectName()
        Next
    End Sub

    Protected Overrides Sub DisposeInternal()
        ' Finish takes m_Lock itself; it runs before the clock is released so every animation is
        ' finished first.
        Me.Finish()
        ' Clearing the WithEvents field detaches the clock handlers, and the handlers also check
        ' for Nothing.
        Me.m_Clock = Nothing
        SyncLock m_Lock
            MyBase.DisposeInternal()
        End SyncLock
    End Sub

    Private Sub m_Clock_FrameTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clock.FrameTick
        ' Tick itself takes no lock, so this handler is where frame rendering is serialised with
        ' Begin, Finish and disposal.
        SyncLock Me.m_Lock
            If Me.m_Clock IsNot Nothing Then
                Me.Tick()
            End If
        End SyncLock
    End Sub


    Private Sub m_Clock_RunningChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clock.RunningChanged
        SyncLock Me.m_Lock
            If Me.m_Clock IsNot Nothing Then
                ' Restart happens only when RestartOnClock is set and the clock has just started
                ' running: Finish, then Begin, so the timeline replays from time 0.
                If Me.m_ClockRestart Then
                    If Me.m_Clock.Running Then
                        Me.Finish()
                        Me.Begin()
                    End If
                End If
            End If
        End SyncLock
    End Sub
End Class
