' Fills the object's surface with a checkerboard of two colors taken from the LightColor and
' DarkColor properties. Changing either color invalidates the render, so OnRender repaints the
' squares. It is registered under the XML name "Grid" with the editor flag off.
Imports System

<GraphicsXMLAttribute("Grid", False)> _
Public Class GridObject
    Inherits GraphicsObject
    Public Const LIGHT_COLOR_PROPERTY As String = "LightColor"
    Public Const DARK_COLOR_PROPERTY As String = "DarkColor"

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(LIGHT_COLOR_PROPERTY, GetType(ColorF))
        AddProperty(DARK_COLOR_PROPERTY, GetType(ColorF))
        LightColor = ColorF.LightestGray
        DarkColor = ColorF.DarkGray
    End Sub

    Public Property LightColor() As ColorF
        Get
            Dim c As Object = GetProperty(LIGHT_COLOR_PROPERTY).Value
            If c Is Nothing Then Return Nothing
            Return CType(c, ColorF)
        End Get
        Set(ByVal Value As ColorF)
            GetProperty(LIGHT_COLOR_PROPERTY).Value = Value
        End Set
    End Property

    Public Property DarkColor() As ColorF
        Get
            Dim c As Object = GetProperty(DARK_COLOR_PROPERTY).Value
            If c Is Nothing Then Return Nothing
            Return CType(c, ColorF)
        End Get
        Set(ByVal Value As ColorF)
            GetProperty(DARK_COLOR_PROPERTY).Value = Value
        End Set
    End Property

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim p As GraphicsProperty = e.Property
        ' Only the two color properties request a repaint; every change is still passed to the
        ' base.
        If p.Name = LIGHT_COLOR_PROPERTY Or p.Name = DARK_COLOR_PROPERTY Then
            Invalidate(InvalidatedType.Render)
        End If
        MyBase.OnPropertyChanged(e)
    End Sub

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        ctx.Clear(Surface, ColorF.Transparent)
        ctx.BeginRender(Surface)
        Dim s As GraphicsSize = Surface.Size
        Dim odd As Boolean = False
        Dim x As Integer = 0
        Dim y As Integer = 0
        ' Squares are always 24 pixels a side. When the surface size is not a multiple of 24, the
        ' last row and column reach past the surface edge.
        Dim gridSize As Integer = 12 * 2

        Dim rect As GraphicsRectangleProperties = New GraphicsRectangleProperties()

        ' Both brushes are disposed when the Using block ends, which is after every square has
        ' been filled.
        Using lightBrush As GraphicsBrush = New GraphicsBrush(m_Composition), darkBrush As GraphicsBrush = New GraphicsBrush(m_Composition)
            lightBrush.Type = GraphicsBrushType.Color
            lightBrush.Color = LightColor
            darkBrush.Type = GraphicsBrushType.Color
            darkBrush.Color = DarkColor
            While y < s.Height
                ' odd flips once per row, so each row starts with the opposite color of the row
                ' above. For example, row 0 is dark, light, dark and row 1 is light, dark, light.
                odd = Not odd
                Dim alt As Boolean = odd

                While x < s.Width
                    rect.Rectangle = New GraphicsRectangleF(x, y, gridSize, gridSize)

                    If alt Then
                        rect.Brush = darkBrush
                    Else
                        rect.Brush = lightBrush
                    End If

                    ctx.FillRectangle(rect)
                    x = x + gridSize
                    alt = Not alt
                End While

                y += gridSize
                ' x goes back to the left edge before the next row starts.
                x = 0
            End While
        End Using
        ctx.EndRender()

        MyBase.OnRender(ctx)
    End Sub
End Class
