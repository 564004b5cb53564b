''' <summary>
''' Pairs a reflected Type with its GraphicsXMLAttribute and exposes the attribute's display name
''' and editor visibility. CreateObject scans the type's public constructors for one with a single
''' parameter whose type name equals that of GraphicsCompositionBase. It invokes that constructor
''' with the given composition and casts the result to GraphicsObject, returning Nothing when no
''' constructor matches. The match is by simple type name, not type identity.
''' </summary>
Public Class GraphicsType
    Private m_Attribute As GraphicsXMLAttribute
    Private m_Type As Type

    Public Sub New(ByVal t As Type, ByVal a As GraphicsXMLAttribute)
        MyBase.New()
        Me.m_Type = t
        Me.m_Attribute = a
    End Sub

    Public ReadOnly Property DisplayName() As String
        Get
            Return Me.m_Attribute.TypeName
        End Get
    End Property

    Public ReadOnly Property EditorVisible() As Boolean
        Get
            Return Me.m_Attribute.EditorVisible
        End Get
    End Property

    Public ReadOnly Property Attribute() As GraphicsXMLAttribute
        Get
            Return Me.m_Attribute
        End Get
    End Property

    Public Function CreateObject(ByVal c As GraphicsCompositionBase) As GraphicsObject
        For Each con As System.Reflection.ConstructorInfo In Me.m_Type.GetConstructors
            Dim pis() As System.Reflection.ParameterInfo = con.GetParameters
            If pis.Length = 1 Then
                If pis(0).ParameterType.Name = GetType(GraphicsCompositionBase).Name Then
                    Return CType(con.Invoke(New Object() {c}), GraphicsObject)
                End If
            End If
        Next
        Return Nothing
    End Function

End Class
