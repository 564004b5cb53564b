''' <summary>
''' Base for builders that turn a few settings (delay, duration, reverse, interpolation, speed) into
''' GraphicsAnimation objects on a timeline for one graphics object. Build resolves the current
''' object and hands it to the subclass's BuildInternal. Subclasses use CreateAnimation, GetReverse
''' and GetSpeed to derive animation settings from these properties. The XML attribute class below
''' marks builder types with a type name and a builder type.
''' </summary>
Public MustInherit Class GraphicsAnimationBuilder
    Inherits GraphicsObjectReference
    Implements ICloneable

    Public Const DELAY_PROPERTY As String = "Delay"
    Public Const DURATION_PROPERTY As String = "Duration"
    Public Const REVERSE_PROPERTY As String = "Reverse"
    Public Const INTERPOLATION_PROPERTY As String = "Interpolation"
    Public Const SPEED_PROPERTY As String = "Speed"

    Protected MustOverride Sub BuildInternal(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType, ByVal o As GraphicsObject)

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(DELAY_PROPERTY, 0.0F)
        AddProperty(DURATION_PROPERTY, 1.0F)
        AddProperty(REVERSE_PROPERTY, False)
        AddProperty(INTERPOLATION_PROPERTY, GraphicsInterpolation.Linear)
        AddProperty(SPEED_PROPERTY, 1.0F)
    End Sub

    ''' <summary>
    ''' Copies only the five shared builder settings; subclass-specific properties are not included.
    ''' </summary>
    Public Sub CopyTo(ByVal b As GraphicsAnimationBuilder)
        b.Delay = Delay
        b.Duration = Duration
        b.Reverse = Reverse
        b.Interpolation = Interpolation
        b.Speed = Speed
    End Sub

    ''' <summary>
    ''' Refreshes the object reference first, so BuildInternal never receives a stale or missing
    ''' object.
    ''' </summary>
    Public Sub Build(ByVal t As GraphicsTimeline, ByVal e As GraphicsEventType)
        RefreshObject()
        Dim o As GraphicsObject = CurrentObject
        If o <> Nothing Then
            BuildInternal(t, e, o)
        End If
    End Sub

    Protected Function GetFPS() As Single
        Return m_Composition.GetClock().FPS.ToFPS()
    End Function

    Protected Function GetSpeed() As Single
        ' Speed divided by the clock's frame rate, for example Speed 2 at 50 fps gives 0.04.
        Return Speed / GetFPS()
    End Function

    Protected Function GetReverse(ByVal e As GraphicsEventType) As Boolean
        ' Outgoing transitions and incoming data changes flip the Reverse setting, so one builder
        ' plays the mirror image of its normal direction.
        If e = GraphicsEventType.TransitionOut OrElse e = GraphicsEventType.DataChangeIn Then Return Not Reverse
        Return Reverse
    End Function

    Protected Function CreateAnimation() As GraphicsAnimation
        ' The window opens after Delay and lasts Duration, for example Delay 0.5 and Duration 1
        ' give positions 0.5 to 1.5.
        Return New GraphicsAnimation(m_Composition) With {.Interpolation = Interpolation, .StartPosition = Delay, .StopPosition = Delay + Duration, .[Object] = CurrentObject.Name}
    End Function

    Public Property Interpolation() As GraphicsInterpolation
        Get
            Return CType(GetProperty(INTERPOLATION_PROPERTY).Value, GraphicsInterpolation)
        End Get
        Set(ByVal value As GraphicsInterpolation)
            GetProperty(INTERPOLATION_PROPERTY).Value = value
        End Set
    End Property

    Public Property Speed() As Single
        Get
            Return GetPropertySingle(SPEED_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(SPEED_PROPERTY, value)
        End Set
    End Property

    Public Property Delay() As Single
        Get
            Return GetPropertySingle(DELAY_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(DELAY_PROPERTY, value)
        End Set
    End Property

    Public Property Duration() As Single
        Get
            Return GetPropertySingle(DURATION_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(DURATION_PROPERTY, value)
        End Set
    End Property

    Public Property Reverse() As Boolean
        Get
            Return CType(GetProperty(REVERSE_PROPERTY).Value, Boolean)
        End Get
        Set(ByVal value As Boolean)
            GetProperty(REVERSE_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the XML type name registered on the builder's class when there is one, otherwise the
    ''' default .NET name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim a As GraphicsXMLAttribute = GraphicsXMLAttribute.GetAttribute(Me)
        If Not a Is Nothing Then
            Return a.TypeName
        End If
        Return MyBase.ToString()
    End Function


    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Clones through the XML layer, so every serialized property is duplicated.
        Return GraphicsXML.Clone(Me, m_Composition)
    End Function
End Class

Public Class GraphicsAnimationBuilderXMLAttribute
    Inherits GraphicsXMLAttribute
    Private m_Type As GraphicsAnimationBuilderType

    Public ReadOnly Property Type() As GraphicsAnimationBuilderType
        Get
            Return m_Type
        End Get
    End Property

    ''' <summary>
    ''' Builder type defaults to Fixed.
    ''' </summary>
    Public Sub New(ByVal szTypeName As String, Optional ByVal t As GraphicsAnimationBuilderType = GraphicsAnimationBuilderType.Fixed, Optional editorVisible As Boolean = True)
        MyBase.New(szTypeName, editorVisible)
        m_Type = t
    End Sub
End Class
