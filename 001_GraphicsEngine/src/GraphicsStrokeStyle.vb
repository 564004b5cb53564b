''' <summary>
''' Exposes dash style and dash cap as named properties, defaulting to Solid and Square, and
''' produces a device stroke-style resource from them. ToProperties packs both values into a
''' GraphicsStrokeStyleProperties object and FromProperties copies them back. Clone is a round trip
''' through that object into a new instance on the same composition. CreateResource hands the packed
''' values to the composition's device, and ToString shows only the dash style.
''' </summary>
<GraphicsXMLAttribute("StrokeStyle", True)> Public Class GraphicsStrokeStyle
    Inherits GraphicsResourceProperties
    Public Const DASH_STYLE As String = "DashStyle"
    Public Const DASH_CAP As String = "DashCap"
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)

        AddProperty(DASH_STYLE, GraphicsDashStyle.Solid)
        AddProperty(DASH_CAP, GraphicsDashCap.Square)

    End Sub
    Public Overrides Function Clone() As Object
        Dim g As New GraphicsStrokeStyle(m_Composition)
        g.FromProperties(Me.ToProperties())
        Return g
    End Function
    Public Sub FromProperties(ByVal p As GraphicsStrokeStyleProperties)
        Me.DashStyle = p.DashStyle
        Me.DashCap = p.DashCap
    End Sub
    Public Function ToProperties() As GraphicsStrokeStyleProperties
        Return New GraphicsStrokeStyleProperties() With {.DashStyle = Me.DashStyle, .DashCap = Me.DashCap}
    End Function
    Public Property DashStyle As GraphicsDashStyle
        Get
            Return CType(Me.GetProperty(DASH_STYLE).Value, GraphicsDashStyle)
        End Get
        Set(ByVal value As GraphicsDashStyle)
            Me.GetProperty(DASH_STYLE).Value = value
        End Set
    End Property
    Public Property DashCap As GraphicsDashCap
        Get
            Return CType(Me.GetProperty(DASH_CAP).Value, GraphicsDashCap)
        End Get
        Set(ByVal value As GraphicsDashCap)
            Me.GetProperty(DASH_CAP).Value = value
        End Set
    End Property

    Protected Overrides Function CreateResource() As GraphicsResource
        Dim p As GraphicsStrokeStyleProperties = Me.ToProperties()
        Return m_Composition.Device.CreateStrokeStyle(p)

    End Function
    Public Overrides Function ToString() As String
        Return Me.DashStyle.ToString
    End Function
End Class
