' Shows a bitmap inside the object's area, placed according to the SizeMode property. The Bitmap
' property holds a GraphicsBitmapSource, and a GraphicsDataBitmap bound to that property under the
' data name "Source" is updated whenever the bitmap changes. OnProcessData passes pending data
' items to it. OnRender places the bitmap using destination rectangles given as fractions of the
' object's size.
Imports System

<GraphicsXMLAttribute("Image", True)> _
Public Class ImageObject
    Inherits GraphicsObject
    Private Const BITMAP_PROPERTY As String = "Bitmap"
    Public Const BITMAP_SIZE_MODE_PROPERTY As String = "SizeMode"

    Private Const DATA_NAME As String = "Source"
    Private m_BitmapData As GraphicsDataBitmap

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(BITMAP_PROPERTY, GetType(GraphicsBitmapSource))
        AddProperty(BITMAP_SIZE_MODE_PROPERTY, GraphicsBitmapSizeMode.Centered)
        ' m_Data must exist before m_BitmapData is built on it.
        CreateData(GraphicsDataFlags.None)

        m_BitmapData = New GraphicsDataBitmap(m_Data, GetProperty(BITMAP_PROPERTY), DATA_NAME, Me)

        ' The bitmap is assigned after m_BitmapData exists, so the change handler's Update call
        ' reaches it.
        Bitmap = New GraphicsBitmapSource(c)
    End Sub

    Public Property Bitmap() As GraphicsBitmap
        Get
            Dim p As GraphicsProperty = GetProperty(BITMAP_PROPERTY)
            Return CType(p.Value, GraphicsBitmap)
        End Get
        Set(ByVal Value As GraphicsBitmap)
            GetProperty(BITMAP_PROPERTY).Value = Value
        End Set
    End Property

    Public Property SizeMode() As GraphicsBitmapSizeMode
        Get
            Return CType(GetProperty(BITMAP_SIZE_MODE_PROPERTY).Value, GraphicsBitmapSizeMode)
        End Get
        Set(ByVal Value As GraphicsBitmapSizeMode)
            GetProperty(BITMAP_SIZE_MODE_PROPERTY).Value = Value
        End Set
    End Property

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim p As GraphicsProperty = e.Property
        If p.Name = BITMAP_PROPERTY Then
            Invalidate(InvalidatedType.Render)
            ' Guards against a Bitmap change notification that arrives before the constructor has
            ' created m_BitmapData.
            If m_BitmapData IsNot Nothing Then
                m_BitmapData.Update()
            End If
        ElseIf p.Name = BITMAP_SIZE_MODE_PROPERTY Then
            Invalidate(InvalidatedType.Render)
        End If
        MyBase.OnPropertyChanged(e)
    End Sub

    Protected Overrides Sub OnProcessData(ByVal i As IGraphicsDataItem())
        m_BitmapData.ProcessPending(i)
        MyBase.OnProcessData(i)
    End Sub

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        ctx.Clear(Surface, ColorF.Transparent)
        ctx.BeginRender(Surface)

        Dim bp As GraphicsBitmapProperties = New GraphicsBitmapProperties()
        ' If the source has no resource yet, nothing is drawn and the surface is just left
        ' transparent.
        bp.Bitmap = CType(Bitmap.GetResource(), GraphicsBitmapResource)
        If bp.Bitmap IsNot Nothing Then
            Dim dims As GraphicsVector = Me.Dimensions
            Dim sm As GraphicsBitmapSizeMode = SizeMode
            Select Case sm
                Case GraphicsBitmapSizeMode.Centered
                    bp.Source = New GraphicsRectangleF(0, 0, 1, 1)
                    ' ar is the object's aspect ratio and sar is the bitmap's, and the unused
                    ' fraction is split evenly on both sides. For a 200x100 object and a square
                    ' bitmap, ar = 2 and sar = 1, so w = 0.5 and the destination is x 0.25 with
                    ' width 0.5. A 100x200 object gives h = 0.5 and y 0.25 with height 0.5.
                    Dim ar As Single = dims.X / dims.Y
                    Dim sar As Single = bp.Bitmap.Size.Width / bp.Bitmap.Size.Height

                    If ar >= sar Then
                        Dim w As Single = 1.0F - ((1.0F / ar) * sar)
                        bp.Destination = New GraphicsRectangleF(w / 2, 0, 1.0F - w, 1)
                    Else
                        Dim h As Single = 1.0F - (ar / sar)
                        bp.Destination = New GraphicsRectangleF(0, h / 2, 1, 1.0F - h)
                    End If
                    Exit Select
                Case GraphicsBitmapSizeMode.Normal
                    bp.Source = New GraphicsRectangleF(0, 0, 1, 1)

                    ' Draws the bitmap at its pixel size from the top-left corner. A 50x25 bitmap
                    ' on a 100x100 object gives a destination of 0.5 by 0.25, and a bitmap larger
                    ' than the object gives fractions above 1.
                    Dim w2 As Single = bp.Bitmap.Size.Width / dims.X
                    Dim h2 As Single = bp.Bitmap.Size.Height / dims.Y

                    bp.Destination = New GraphicsRectangleF(0, 0, w2, h2)
                    Exit Select
                ' Any other mode stretches the whole bitmap over the whole area.
                Case Else
                    bp.Source = New GraphicsRectangleF(0, 0, 1, 1)
                    bp.Destination = New GraphicsRectangleF(0, 0, 1, 1)
                    Exit Select
            End Select

            bp.Opacity = 1.0F
            ctx.DrawBitmap(bp)
        End If

        ctx.EndRender()
    End Sub

    Friend Overrides Function GetData() As IGraphicsData
        Return m_Data
    End Function
End Class
