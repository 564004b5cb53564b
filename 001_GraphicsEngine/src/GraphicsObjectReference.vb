''' <summary>
''' Holds an object's name in the string property Object and resolves it to the live object.
''' Whenever that property changes, OnPropertyChanged calls RefreshObject, and RefreshObject asks
''' the owning composition to find the object by name, but only when that composition is a
''' GraphicsCompositionRenderBase. The result is cached in m_Object and exposed as CurrentObject. It
''' is Nothing for an empty name, for a missing composition or for any other kind of composition.
''' </summary>
Public Class GraphicsObjectReference
    Inherits GraphicsCompositionProperties

    Public Const OBJECT_PROPERTY As String = "Object"
    Protected m_Object As GraphicsObject
    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(OBJECT_PROPERTY, "")
    End Sub

    Public Property [Object]() As String
        Get
            Return GetProperty(OBJECT_PROPERTY).Value
        End Get
        Set(ByVal value As String)
            GetProperty(OBJECT_PROPERTY).Value = value
        End Set
    End Property

    Public ReadOnly Property CurrentObject() As GraphicsObject
        Get
            Return m_Object
        End Get
    End Property

    Protected Function GetObject() As GraphicsProperties
        If Not m_Composition Is Nothing AndAlso TypeOf (m_Composition) Is GraphicsCompositionRenderBase Then
            Dim n As String = Me.Object
            If Not String.IsNullOrEmpty(n) Then
                Return DirectCast(m_Composition, GraphicsCompositionRenderBase).FindObject(n)
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        If e.Property.Name = OBJECT_PROPERTY Then
            RefreshObject()
        End If
        ' The lookup runs before the base call, so parents and PropertyChanged handlers already
        ' see the new CurrentObject.
        MyBase.OnPropertyChanged(e)
    End Sub

    Public Sub RefreshObject()
        m_Object = GetObject()
    End Sub

End Class
