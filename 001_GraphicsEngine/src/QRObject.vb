''' <summary>
''' Draws a QR code for the object's Text as a centered square inside the object's surface, on a
''' white background. Text is stored as an object property and mirrored into a data item, so edits
''' from either side reach the renderer. A property change updates m_Data and requests a render.
''' Incoming data items named after the object set Text. Rendering asks GetQRBitmap for a device
''' bitmap, which is cached by content and released on disposal.
''' </summary>
<GraphicsXML("QRCode", True)> _
Public Class QRObject
	Inherits GraphicsObject

	Public Const TEXT_PROPERTY As String = "Text"

	''' <summary>
	''' Default for both the Text property and its data item, so a new object renders a code right
	''' away.
	''' </summary>
	Private Const DEFAULT_TEXT As String = "https://www.qrsample.example"

	''' <summary>
	''' Pixel size of the generated square bitmap; the size on screen follows the object's
	''' dimensions instead.
	''' </summary>
	Private Const QR_WIDTH As Integer = 512

	''' <summary>
	''' Content that m_Bitmap was generated from, compared with the requested content so the bitmap
	''' can be reused.
	''' </summary>
	Private m_Content As String = ""
	Private m_Bitmap As GraphicsBitmapResource

	Public Sub New(ByVal c As GraphicsCompositionBase)
		MyBase.New(c)
		AddProperty(QRObject.TEXT_PROPERTY, QRObject.DEFAULT_TEXT)
		' Must run before m_Data.Add below, which registers the data item that OnPropertyChanged
		' later updates.
		CreateData(GraphicsDataFlags.None)
		m_Data.Add(QRObject.TEXT_PROPERTY, GraphicsDataType.Text, Nothing, Nothing, DEFAULT_TEXT)
	End Sub

	Friend Overrides Function GetData() As IGraphicsData
		Return m_Data
	End Function

	Public Property Text() As String
		Get
			Return GetProperty(QRObject.TEXT_PROPERTY).Value
		End Get
		Set(ByVal value As String)
			GetProperty(QRObject.TEXT_PROPERTY).Value = value
		End Set
	End Property

	Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
		Dim prop As GraphicsProperty = e.Property
		Select Case prop.Name
			Case QRObject.TEXT_PROPERTY
				' Keeps the data item equal to the property so GetData reports the current text.
				m_Data.UpdateValue(QRObject.TEXT_PROPERTY, prop.Value)
				Invalidate(InvalidatedType.Render)
		End Select
		MyBase.OnPropertyChanged(e)
	End Sub

	Protected Overrides Sub OnProcessData(ByVal i() As IGraphicsDataItem)
		For Each item As IGraphicsDataItem In i
			Select Case item.Name
				' Only items named with this object's Name plus ".Text" are taken, and every item
				' still goes to the base.
				Case Name & "." & QRObject.TEXT_PROPERTY
					Text = item.Value
			End Select
		Next
		MyBase.OnProcessData(i)
	End Sub

	''' <summary>
	''' Returns the cached bitmap when the content matches, otherwise asks the device for a new QR
	''' bitmap. Empty content returns Nothing. If the device returns no bitmap, this returns Nothing
	''' and leaves the previous bitmap and m_Content unchanged.
	''' </summary>
	Private Function GetQRBitmap(ByVal content As String) As GraphicsBitmapResource
		If Not String.IsNullOrEmpty(content) Then
			If content = m_Content And m_Bitmap IsNot Nothing Then
				Return m_Bitmap
			End If
			Dim props As New GraphicsBitmapGeneratorProperties
			props.Size = New GraphicsSize(QRObject.QR_WIDTH, QRObject.QR_WIDTH)
			props.Type = GraphicsBitmapGeneratorType.QRCode
			props.Value = content
			Dim bitmap As GraphicsBitmapResource = m_Composition.Device.CreateBitmap(props)
			If bitmap IsNot Nothing Then
				m_Content = content
				' The previous bitmap is released only after a replacement exists.
				If m_Bitmap IsNot Nothing Then
					m_Bitmap.Dispose()
					m_Bitmap = Nothing
				End If
				m_Bitmap = bitmap
				Return bitmap
			End If
		End If
		Return Nothing
	End Function

	Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
		' The surface is cleared to white whether or not a code is drawn, so empty Text leaves a
		' blank white surface.
		ctx.Clear(Surface, ColorF.White)
		ctx.BeginRender(Surface)
		Dim content As String = Text
		If Not String.IsNullOrEmpty(content) Then
			Dim bitmap As GraphicsBitmapResource = GetQRBitmap(content)
			If bitmap IsNot Nothing Then
				Dim qv As GraphicsVector = Dimensions
				Dim props As GraphicsBitmapProperties = Nothing
				props.Bitmap = bitmap
				props.Opacity = 1
				props.Source = New GraphicsRectangleF(0, 0, 1, 1)

				' Width-to-height ratio of the object, used to fit the bitmap as a centered square
				' given in fractions of the surface. Example: 200x100 gives qs 2, h 0.5 and
				' destination (0.25, 0, 0.5, 1). 100x200 gives qs 0.5 and destination (0, 0.25, 1,
				' 0.5).
				Dim qs As Single = qv.X / qv.Y

				Dim vs As Single = 1

				If qs >= vs Then
					Dim h As Single = 1 - (1 / qs) * vs
					props.Destination = New GraphicsRectangleF(h / 2, 0, 1 - h, 1)
				Else
					Dim h As Single = 1 - (qs / vs)
					props.Destination = New GraphicsRectangleF(0, h / 2, 1, 1 - h)
				End If
				ctx.DrawBitmap(props)
			End If
		End If
		ctx.EndRender()
	End Sub

	Protected Overrides Sub DisposeInternal()
		If m_Bitmap IsNot Nothing Then
			m_Bitmap.Dispose()
			m_Bitmap = Nothing
		End If
		MyBase.DisposeInternal()
	End Sub

End Class
