''' <summary>
''' Interpolates Single values linearly: from 10 to 20 at position 0.3 gives 13, and positions
''' outside 0 to 1 extrapolate.
''' </summary>
Public Class SingleAnimatorAttribute
	Inherits GraphicsAnimatorAttribute

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
		Dim srcValue As Single = fromValue
		Dim dstValue As Single = toValue
		Return srcValue + (dstValue - srcValue) * position
	End Function

End Class
