''' <summary>
''' Interpolates a GraphicsRange linearly, treating X0, Y0, X1 and Y1 each on its own, between the
''' from and to values.
''' </summary>
Public Class RangeAnimatorAttribute
	Inherits GraphicsAnimatorAttribute

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function Animate(ByVal position As Single, ByVal fromValue As Object, ByVal toValue As Object) As Object
		Dim svalue As GraphicsRange = fromValue
		Dim evalue As GraphicsRange = toValue
		' Example: X0 going from 0 to 1 at position 0.25 gives 0.25.
		Return New GraphicsRange With _
		{ _
			.X0 = svalue.X0 + (evalue.X0 - svalue.X0) * position, _
			.Y0 = svalue.Y0 + (evalue.Y0 - svalue.Y0) * position, _
			.X1 = svalue.X1 + (evalue.X1 - svalue.X1) * position, _
			.Y1 = svalue.Y1 + (evalue.Y1 - svalue.Y1) * position _
		}
	End Function

End Class
