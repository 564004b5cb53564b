' A single named value owned by a property object. It holds a static value, a default value and a
' dynamic value supplied by a change source. Value reads the dynamic value while a source is
' linked and the static value otherwise. SetValue updates one or the other depending on whether a
' source is passed, disposes values it replaces or rejects, makes IChangeEvent values report to
' this property, and notifies the parent. When the linked source becomes inactive, the property
' falls back to its static value.
Imports System.ComponentModel

''' <summary>
''' A single value and type
''' </summary>
Public Class GraphicsProperty
    Inherits GraphicsBase
    Implements IChangeEvent

    Private m_Name As String
    Private m_Value As Object
    Private m_DefaultValue As Object
    Private m_Parent As IChangeEvent
    Private m_Type As System.Type


    ''' <summary>
    ''' The static value from before the last static change. It is disposed when a later change
    ''' overwrites it.
    ''' </summary>
    Private m_PreviousValue As Object
    Private m_DynamicValue As Object
    ''' <summary>
    ''' Declared WithEvents so that ActiveChanged from the linked source reaches the handler below.
    ''' While it is not Nothing, Value reads m_DynamicValue.
    ''' </summary>
    Public WithEvents m_ChangeSource As IChangeSource
    ''' <summary>
    ''' When set, changes from a source also overwrite the static value, so StaticValue and XML
    ''' output follow them.
    ''' </summary>
    Private m_StaticOnly As Boolean = False

    Public Property StaticOnly() As Boolean
        Get
            Return m_StaticOnly
        End Get
        Set(ByVal value As Boolean)
            m_StaticOnly = value
        End Set
    End Property

    Public Sub New(ByVal p As GraphicsProperties, ByVal name As String, ByVal value As Object)
        m_Parent = p
        m_Name = name
        m_Value = value
        ' An ICloneable initial value is cloned for the default, so the live value and the default
        ' are separate instances.
        If TypeOf (value) Is ICloneable Then
            Dim c As ICloneable = value
            m_DefaultValue = c.Clone
        Else
            m_DefaultValue = value
        End If
        ' The type comes from the initial value, so this constructor needs a value that is not
        ' Nothing.
        m_Type = m_Value.GetType
        ConfigureParent(m_Value)
    End Sub

    Public Sub New(ByVal p As GraphicsProperties, ByVal name As String, ByVal t As System.Type)
        m_Parent = p
        m_Name = name
        m_Value = Nothing
        m_DynamicValue = Nothing
        m_Type = t
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public Property Value() As Object
        Get
            If Not m_ChangeSource Is Nothing Then
                Return m_DynamicValue
            Else
                Return m_Value
            End If
        End Get
        Set(ByVal value As Object)
            SetValue(value, Nothing)
        End Set
    End Property
    ''' <summary>
    ''' Gets the value ignoring dynamic link sources
    ''' </summary>
    Public ReadOnly Property StaticValue() As Object
        Get
            Return m_Value
        End Get
    End Property

    ''' <summary>
    ''' The default value
    ''' </summary>
    ''' <remarks>Used to know when to feed it in the xml</remarks>
    Public ReadOnly Property DefaultValue() As Object
        Get
            Return m_DefaultValue
        End Get
    End Property

    Public ReadOnly Property Type() As System.Type
        Get
            Return m_Type
        End Get
    End Property

    ''' <summary>
    ''' With no default, the value counts as default only while the static value is Nothing.
    ''' Otherwise the two are compared with a late-bound =.
    ''' </summary>
    Public Function IsDefault() As Boolean
        If m_DefaultValue Is Nothing Then
            Return m_Value Is Nothing
        End If
        Return m_Value = m_DefaultValue
    End Function

    Public Sub SetAsDefault()
        ' The default shares the current instance rather than cloning it.
        m_DefaultValue = m_Value
    End Sub

    Public ReadOnly Property PreviousValue() As Object
        Get
            Return m_PreviousValue
        End Get
    End Property

    ''' <summary>
    ''' With a source, only the dynamic value changes (the static value too if StaticOnly is set),
    ''' the source becomes linked, and the event carries that source. Without a source, the old
    ''' static value becomes PreviousValue and the new one replaces it; the dynamic value follows
    ''' only when no source is linked. On both paths, a value equal to the current one is ignored,
    ''' and if it is a different instance it is disposed, so callers hand ownership of value to this
    ''' property.
    ''' </summary>
    Public Sub SetValue(ByVal value As Object, ByVal src As IChangeSource, Optional ByVal skipEvent As Boolean = False)
        If Not src Is Nothing Then 'if a source is defined then we are going to adjust the dynmic value
            If Not ValueEquals(m_DynamicValue, value) Then
                m_DynamicValue = value
                If m_StaticOnly Then
                    m_Value = m_DynamicValue
                End If
                m_ChangeSource = src
                ConfigureParent(m_DynamicValue)
                If Not skipEvent Then
                    DoPropertyChanged(src)
                End If

            ElseIf Not m_DynamicValue Is value Then 'they are equal in value but not instance so get rid of this one
                DisposeValue(value)
            End If
        Else 'the value shows a static change so we have to see if that differs
            If Not ValueEquals(m_Value, value) Then
                If Not m_PreviousValue Is value Then
                    ' The earlier previous value is disposed unless it is the very instance being
                    ' set, as when restoring the previous value.
                    DisposeValue(m_PreviousValue)
                End If
                m_PreviousValue = m_Value
                m_Value = value
                'if we are changing the static value then we have to break the linkage of any dynamic value
                If m_ChangeSource Is Nothing Then
                    m_DynamicValue = value
                End If
                ConfigureParent(m_Value)
                If Not skipEvent Then
                    DoPropertyChanged(Nothing)
                End If
            ElseIf Not m_Value Is value Then 'they are equal in value but not instance so get rid of this one
                DisposeValue(value)
            End If
        End If
    End Sub

    Public ReadOnly Property CurrentChangeSource() As IChangeSource
        Get
            Return m_ChangeSource
        End Get
    End Property

    ''' <summary>
    ''' Nothing equals only Nothing. Any other pair is compared with a late-bound =.
    ''' </summary>
    Public Shared Function ValueEquals(ByVal a As Object, ByVal b As Object) As Boolean
        If a Is Nothing Then
            Return b Is Nothing
        ElseIf b Is Nothing Then
            Return a Is Nothing
        End If
        Return a = b
    End Function

    Private Sub ConfigureParent(ByVal value As Object)
        ' A nested IChangeEvent value then reports to this property, which wraps its events, so
        ' its changes climb to the owner.
        If Not value Is Nothing AndAlso TypeOf (value) Is IChangeEvent Then
            DirectCast(value, IChangeEvent).SetParent(Me)
        End If
    End Sub

    Private Sub DoPropertyChanged(ByVal c As IChangeSource)
        If Not m_Parent Is Nothing Then
            m_Parent.OnPropertyChanged(New GraphicsPropertyEventArgs(Me, c))
        End If
    End Sub

#Region "IChangeEvent"
    ''' <summary>
    ''' Wraps a nested value's event with this property. For example, X changing inside a Point
    ''' stored in Origin arrives as Origin wrapping X, and GetSourceName reports it as Origin.X.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs) Implements IChangeEvent.OnPropertyChanged
        If Not m_Parent Is Nothing Then
            m_Parent.OnPropertyChanged(New GraphicsPropertyEventArgs(Me, e))
        End If
    End Sub

    Private Sub SetParent(ByVal e As IChangeEvent) Implements IChangeEvent.SetParent
        m_Parent = e
    End Sub
#End Region

#Region "Equality"
    Public Shared Operator <>(ByVal x As GraphicsProperty, ByVal y As GraphicsProperty) As Boolean
        Return Not (x = y)
    End Operator

    Public Shared Operator =(ByVal x As GraphicsProperty, ByVal y As GraphicsProperty) As Boolean
        Return x.Name = y.Name AndAlso x.Value = y.Value
    End Operator
#End Region

    Private Sub m_ChangeSource_ActiveChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ChangeSource.ActiveChanged
        ' When the source becomes inactive, the dynamic value resets to the static one and the
        ' link is cleared. Clearing the WithEvents field also unhooks this handler. The parent
        ' then gets an event that has no source.
        If Not m_ChangeSource.IsActive Then
            m_DynamicValue = m_Value
            m_ChangeSource = Nothing
            If Not m_Parent Is Nothing Then
                m_Parent.OnPropertyChanged(New GraphicsPropertyEventArgs(Me))
            End If
        End If
    End Sub

    Protected Overrides Sub DisposeInternal()
        ' Disposes the static, previous and default values, clearing the first two fields through
        ' ByRef.
        Me.DisposeValue(m_Value)
        DisposeValue(m_PreviousValue)
        DisposeValue(m_DefaultValue)
        m_ChangeSource = Nothing
        MyBase.DisposeInternal()
    End Sub

    ''' <summary>
    ''' Because v is ByRef, passing a field clears that field to Nothing, and passing a parameter
    ''' clears only the local copy.
    ''' </summary>
    Private Sub DisposeValue(ByRef v As Object)
        If Not v Is Nothing Then
            If TypeOf (v) Is IDisposable Then
                DirectCast(v, IDisposable).Dispose()
            End If
            v = Nothing
        End If
    End Sub
End Class
