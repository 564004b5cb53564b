''' <summary>
''' Maps a property type to the object that computes its animated value from a position and From/To
''' values. Single, String and Boolean get shared built-in instances. Any other type must carry a
''' GraphicsAnimatorAttribute, inherited ones included, and the first one found is used. Nothing is
''' returned when no animator is found, and GraphicsAnimation then leaves the property untouched.
''' </summary>
Public MustInherit Class GraphicsAnimatorAttribute
    Inherits Attribute

    Private Shared ReadOnly m_SingleAnimator As SingleAnimatorAttribute = New SingleAnimatorAttribute()
    Private Shared ReadOnly m_SimpleAnimator As SimpleAnimatorAttribute = New SimpleAnimatorAttribute()
    Private Shared ReadOnly m_BooleanAnimator As BooleanAnimatorAttribute = New BooleanAnimatorAttribute()

    Public MustOverride Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object

    Public Shared Function GetAnimator(ByVal t As Type) As GraphicsAnimatorAttribute
        If t Is GetType(Single) Then Return m_SingleAnimator
        If t Is GetType(String) Then Return m_SimpleAnimator
        If t Is GetType(Boolean) Then Return m_BooleanAnimator
        Dim o = t.GetCustomAttributes(GetType(GraphicsAnimatorAttribute), True)
        If o Is Nothing OrElse o.Length = 0 Then
            Return Nothing
        Else
            Return CType(o(0), GraphicsAnimatorAttribute)
        End If
    End Function

End Class
