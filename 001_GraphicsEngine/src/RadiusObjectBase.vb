''' <summary>
''' Adds a two-component corner radius to stroked shapes, stored as one vector property. It is
''' edited through separate X and Y properties that write the whole vector back, so every edit
''' passes through the Radius setter and triggers a render invalidation.
''' </summary>
Public MustInherit Class RadiusObjectBase
	Inherits StrokeObjectBase

	Public Const RADIUS_PROPERTY As String = "Radius"

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		AddProperty(RadiusObjectBase.RADIUS_PROPERTY, New GraphicsVector2(0, 0))
	End Sub

	<System.ComponentModel.Browsable(False)> _
	Public Property Radius() As GraphicsVector2
		Get
			Dim value As Object = GetProperty(RadiusObjectBase.RADIUS_PROPERTY).Value
			' An unset radius reads as a default vector, so RadiusX and RadiusY never see Nothing.
			If value Is Nothing Then Return New GraphicsVector2
			Return CType(value, GraphicsVector2)
		End Get
		Set(ByVal value As GraphicsVector2)
			GetProperty(RadiusObjectBase.RADIUS_PROPERTY).Value = value
		End Set
	End Property

	<System.ComponentModel.Category("Corners")> _
	Public Property RadiusX() As Single
		Get
			Return Radius.X
		End Get
		Set(ByVal value As Single)
			' Reads the current vector first so the Y component survives while X changes.
			Dim v As GraphicsVector2 = Radius
			v.X = value
			Radius = v
		End Set
	End Property

	<System.ComponentModel.Category("Corners")> _
	Public Property RadiusY() As Single
		Get
			Return Radius.Y
		End Get
		Set(ByVal value As Single)
			Dim v As GraphicsVector2 = Radius
			v.Y = value
			Radius = v
		End Set
	End Property

	Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
		If e.Property.Name = RadiusObjectBase.RADIUS_PROPERTY Then
			Invalidate(InvalidatedType.Render)
		End If
		MyBase.OnPropertyChanged(e)
	End Sub


End Class
