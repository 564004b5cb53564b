''' <summary>
''' Drives one named property of a graphics object over a time window, turning a timeline position
''' into a new value for that property. Render maps a timeline position onto a 0 to 1 fraction of
''' the StartPosition to StopPosition window, optionally wrapping it for looping. Animate eases that
''' fraction and writes the result either by adding Change to the current value or through a
''' type-specific animator working from From to To. Begin, Render and Finish share the m_Active and
''' m_RenderCompleted flags. Finish raises ActiveChanged through IChangeSource.
''' </summary>
<GraphicsXMLAttribute("Animation", True)>
Public Class GraphicsAnimation
    Inherits GraphicsPropertyReference
    Implements ICloneable
    Implements IChangeSource

    ''' <summary>
    ''' True while the animation is writing values; set by Render and cleared only by Finish, and
    ''' reported by IsActive.
    ''' </summary>
    Private m_Active As Boolean = False
    ''' <summary>
    ''' Set once Animate has received exactly 1.0 and cleared by Begin; after that, frames past the
    ''' end do not reactivate the animation.
    ''' </summary>
    Private m_RenderCompleted As Boolean = False
    Public Const STARTPOSITION_PROPERTY As String = "StartPosition"
    Public Const STOPPOSITION_PROPERTY As String = "StopPosition"
    Public Const LOOP_PROPERTY As String = "Loop"
    Public Const FROM_PROPERTY As String = "From"
    Public Const TO_PROPERTY As String = "To"
    Public Const INTERPOLATION_PROPERTY As String = "Interpolation"
    Public Const PREACTION_PROPERTY As String = "PreAction"
    Public Const POSTACTION_PROPERTY As String = "PostAction"
    Public Const CHANGE_PROPERTY As String = "Change"
    Public Const CHANGE_MAXIMUM_PROPERTY As String = "ChangeMaximum"
    ''' <summary>
    ''' A StopPosition equal to this value makes Render skip normalization and pass the raw timeline
    ''' position straight to Animate.
    ''' </summary>
    Public Const INFINITE_DURATION As Single = 1000

    ''' <summary>
    ''' Cached copy of the Interpolation property, kept in step by OnPropertyChanged so Animate
    ''' avoids a property lookup on each frame.
    ''' </summary>
    Private m_Interpolation As GraphicsInterpolation = GraphicsInterpolation.Linear
    ''' <summary>
    ''' Optional; when set, relative Change animations combine the current value and Change through
    ''' it instead of the + operator.
    ''' </summary>
    Private m_ChangeConverter As GraphicsChangeConverter

    Public Property ChangeConverter() As GraphicsChangeConverter
        Get
            Return m_ChangeConverter
        End Get
        Set(value As GraphicsChangeConverter)
            m_ChangeConverter = value
        End Set
    End Property

    ''' <summary>
    ''' Registers each animation setting as a property of the reference, so the accessors below read
    ''' and write these entries by name.
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(STARTPOSITION_PROPERTY, 0.0F)
        AddProperty(STOPPOSITION_PROPERTY, 0.0F)
        AddProperty(LOOP_PROPERTY, 0)
        AddProperty(FROM_PROPERTY, GetType(Object))
        AddProperty(TO_PROPERTY, GetType(Object))
        AddProperty(INTERPOLATION_PROPERTY, GraphicsInterpolation.Linear)
        AddProperty(PREACTION_PROPERTY, GraphicsAnimationAction.None)
        AddProperty(POSTACTION_PROPERTY, GraphicsAnimationAction.None)
        AddProperty(CHANGE_PROPERTY, GetType(Object))
    End Sub

    ''' <summary>
    ''' Call before replaying so a completed animation can become active again past its end
    ''' position.
    ''' </summary>
    Public Sub Begin()
        m_RenderCompleted = False
    End Sub

    Public Property PreAction() As GraphicsAnimationAction
        Get
            Return CType(GetProperty(PREACTION_PROPERTY).Value, GraphicsAnimationAction)
        End Get
        Set(ByVal value As GraphicsAnimationAction)
            GetProperty(PREACTION_PROPERTY).Value = value
        End Set
    End Property

    Public Property PostAction() As GraphicsAnimationAction
        Get
            Return CType(GetProperty(POSTACTION_PROPERTY).Value, GraphicsAnimationAction)
        End Get
        Set(ByVal value As GraphicsAnimationAction)
            GetProperty(POSTACTION_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Swaps From and To, so the animator runs the same range backwards.
    ''' </summary>
    Public Sub Reverse()
        Dim oValue = From
        Dim eValue = [To]
        From = eValue
        [To] = oValue
    End Sub

    ''' <summary>
    ''' Caches the interpolation before the base handling runs, so Animate always uses the newest
    ''' easing.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(e As GraphicsPropertyEventArgs)
        If e.Property.Name = INTERPOLATION_PROPERTY Then
            m_Interpolation = CType(e.Property.Value, GraphicsInterpolation)
        End If
        MyBase.OnPropertyChanged(e)
    End Sub

    ''' <summary>
    ''' Gives "ObjectName.PropertyName" once both the object and the property are resolved,
    ''' otherwise the generic label.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            If m_Object <> Nothing AndAlso m_Property <> Nothing Then
                Return m_Object.Name + "." + m_Property.Name
            End If
            Return "Animation"
        End Get
    End Property

    Public Property Interpolation() As GraphicsInterpolation
        Get
            Return CType(GetProperty(INTERPOLATION_PROPERTY).Value, GraphicsInterpolation)
        End Get
        Set(ByVal value As GraphicsInterpolation)
            GetProperty(INTERPOLATION_PROPERTY).Value = value
        End Set
    End Property

    Public Property [Loop]() As Integer
        Get
            Return CType(GetProperty(LOOP_PROPERTY).Value, Integer)
        End Get
        Set(ByVal value As Integer)
            GetProperty(LOOP_PROPERTY).Value = value
        End Set
    End Property

    Public Property StartPosition() As Single
        Get
            Return CType(GetProperty(STARTPOSITION_PROPERTY).Value, Single)
        End Get
        Set(ByVal value As Single)
            GetProperty(STARTPOSITION_PROPERTY).Value = value
        End Set
    End Property

    Public Property StopPosition() As Single
        Get
            Return CType(GetProperty(STOPPOSITION_PROPERTY).Value, Single)
        End Get
        Set(ByVal value As Single)
            GetProperty(STOPPOSITION_PROPERTY).Value = value
        End Set
    End Property

    Public Property From() As Object
        Get
            Return GetProperty(FROM_PROPERTY).Value
        End Get
        Set(ByVal value As Object)
            GetProperty(FROM_PROPERTY).Value = value
        End Set
    End Property

    Public Property Change() As Object
        Get
            Return GetProperty(CHANGE_PROPERTY).Value
        End Get
        Set(ByVal value As Object)
            GetProperty(CHANGE_PROPERTY).Value = value
        End Set
    End Property

    Public Property [To]() As Object
        Get
            Return GetProperty(TO_PROPERTY).Value
        End Get
        Set(ByVal value As Object)
            GetProperty(TO_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Expects a fraction from Render; 0 is the start of the window and 1 is its end.
    ''' </summary>
    Protected Sub Animate(ByVal position As Single)
        ' Checked before easing, because easing curves need not map 1 to exactly 1.
        If position = 1.0F Then m_RenderCompleted = True
        position = GraphicsAnimationHelper.Interpolate(m_Interpolation, position)
        Dim prop As GraphicsProperty = m_Property
        If Not prop Is Nothing Then
            ' A non-null Change makes the animation relative: each call adds Change to the
            ' property's current value regardless of position, so the total change grows with the
            ' number of frames rendered.
            Dim changeValue = Me.Change
            If Not changeValue Is Nothing Then
                Dim value = prop.Value
                If Not value Is Nothing Then
                    If Not m_ChangeConverter Is Nothing Then
                        m_Property.SetValue(m_ChangeConverter.Convert(value, changeValue), Me, False)
                    Else
                        m_Property.SetValue(value + changeValue, Me, False)
                    End If
                End If
            Else
                ' Otherwise the value is absolute, built from the eased position between From and
                ' To; property types with no animator are left unchanged.
                Dim animator As GraphicsAnimatorAttribute = GraphicsAnimatorAttribute.GetAnimator(prop.Type)
                If Not animator Is Nothing Then
                    Dim value = animator.Animate(position, From, [To])
                    If Not value Is Nothing Then
                        m_Property.SetValue(value, Me, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zero when both positions are equal; Render then never reaches its dividing branch, so no
    ''' division by zero happens.
    ''' </summary>
    Public ReadOnly Property Duration As Single
        Get
            Return StopPosition - StartPosition
        End Get
    End Property

    ''' <summary>
    ''' Example: StartPosition 1, StopPosition 3, position 2 gives (2 - 1) / 2 = 0.5, which is
    ''' passed to Animate.
    ''' </summary>
    Public Sub Render(ByVal t As GraphicsTimeline, ByVal position As Single)
        If StopPosition = INFINITE_DURATION Then
            m_Active = True
            Animate(position)
            Return
        End If
        ' With Loop > 0 the position wraps inside the property's total timeline duration. Example:
        ' Loop 2, duration 4, position 9 gives 9 / 4 = 2.25, which does not exceed 3, so 9 wraps
        ' to 1; position 13 gives 3.25 and the call returns without rendering.
        Dim loopCount As Integer = Me.Loop
        If loopCount > 0 Then
            Dim InTime = t.GetDurationByProperty([Property])
            If (position / InTime) > (loopCount + 1) Then Return
            position = position Mod InTime
        End If
        Dim dEnd As Single = StopPosition
        If position >= StartPosition AndAlso position < dEnd Then
            m_Active = True
            Dim dd As Single = position - StartPosition
            dd /= Duration
            ' Clamped so a rounding error cannot push the fraction outside 0 to 1.
            If dd < 0.0F Then dd = 0.0F
            If dd > 1.0F Then dd = 1.0F
            Animate(dd)
        ElseIf position >= dEnd Then
            If Not m_RenderCompleted Then
                m_Active = True
            End If
            ' Landing exactly on the end writes the final value but leaves the animation active;
            ' the next frame past the end finishes it.
            If position = dEnd Then
                Animate(1.0F)
            ElseIf m_Active Then
                Animate(1.0F)
                If PostAction <> GraphicsAnimationAction.Hold Then
                    Finish()
                End If
            End If
        ElseIf position < StartPosition Then
            If PreAction = GraphicsAnimationAction.Hold Then
                Animate(0.0F)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the animation and notifies IChangeSource listeners that the active state changed.
    ''' </summary>
    Public Sub Finish()
        m_Active = False
        OnAnimationStopped()
    End Sub

    ''' <summary>
    ''' Copies the target, range, positions and loop count; the other settings start from the
    ''' constructor defaults.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New GraphicsAnimation(m_Composition) With {.[Object] = Me.Object, .[Property] = Me.Property, .From = Me.From, .[To] = Me.[To], .StartPosition = Me.StartPosition, .StopPosition = Me.StopPosition, .Loop = Me.Loop}
    End Function

    Protected Sub OnAnimationStopped()
        RaiseEvent ActiveChanged(Me, EventArgs.Empty)
    End Sub

    Public Function IsActive() As Boolean Implements IChangeSource.IsActive
        Return m_Active
    End Function

    Private Event ActiveChanged As IChangeSource.ActiveChangedEventHandler Implements IChangeSource.ActiveChanged
End Class
