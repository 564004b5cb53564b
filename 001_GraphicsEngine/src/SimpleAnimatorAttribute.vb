''' <summary>
''' Holds fromValue for any position below 1, then jumps to toValue, so 0.99 still gives fromValue.
''' </summary>
Public Class SimpleAnimatorAttribute
	Inherits GraphicsAnimatorAttribute

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
		If position < 1 Then Return fromValue
		Return toValue
	End Function

End Class
