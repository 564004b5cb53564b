''' <summary>
''' Holds the settings of an image effect as named, observable properties and turns them into a
''' device effect resource. GraphicsEffect keeps each setting in the base property table under one
''' of its name constants. GraphicsEffectProperties is the plain value structure that carries all
''' eight settings at once, for defaults, cloning and resource creation. CreateResource takes a
''' snapshot of the current settings through ToProperties and hands it to the composition's device.
''' The resulting GraphicsEffectResource keeps that snapshot, takes input surfaces by index and
''' exposes an output surface that reports its rectangle.
''' </summary>
<GraphicsXMLAttribute("Effect", True)>
Public Class GraphicsEffect
    Inherits GraphicsResourceProperties

    Public Const TYPE_PROPERTY As String = "Type"
    Public Const BLUR_AMOUNT_PROPERTY As String = "BlurAmount"
    Public Const COLOR_PROPERTY As String = "Color"
    Public Const OFFSET_PROPERTY As String = "Offset"
    Public Const MODE_PROPERTY As String = "Mode"
    Public Const ANGLE_PROPERTY As String = "Angle"
    Public Const CENTER_OFFSET_PROPERTY As String = "CenterOffset"
    Public Const DEPTH_PROPERTY As String = "Depth"

    ''' <summary>
    ''' Registers all eight properties before any accessor can run, because every property getter
    ''' and setter looks its entry up by name with GetProperty. Values come from Defaults, except
    ''' Type, which is set to None explicitly.
    ''' </summary>
    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        Dim props As GraphicsEffectProperties = GraphicsEffectProperties.Defaults
        AddProperty(TYPE_PROPERTY, GraphicsEffectType.None)
        AddProperty(BLUR_AMOUNT_PROPERTY, props.BlurAmount)
        AddProperty(COLOR_PROPERTY, props.Color)
        AddProperty(OFFSET_PROPERTY, props.Offset)
        AddProperty(MODE_PROPERTY, props.Mode)
        AddProperty(ANGLE_PROPERTY, props.Angle)
        AddProperty(CENTER_OFFSET_PROPERTY, props.CenterOffset)
        AddProperty(DEPTH_PROPERTY, props.Depth)
    End Sub

    ''' <summary>
    ''' Reads every setting once into a structure, so the device receives one consistent snapshot
    ''' and not the live property table.
    ''' </summary>
    Protected Overrides Function CreateResource() As GraphicsResource
        Dim p As GraphicsEffectProperties = ToProperties()
        Return m_Composition.Device.CreateEffect(p)
    End Function

    ''' <summary>
    ''' Assigns through the public setters, so each value passes through the same property entries
    ''' that the UI and the XML layer use.
    ''' </summary>
    Public Sub FromProperties(ByVal p As GraphicsEffectProperties)
        Type = p.Type
        BlurAmount = p.BlurAmount
        Color = p.Color
        Mode = p.Mode
        Offset = p.Offset
        Angle = p.Angle
        CenterOffset = p.CenterOffset
        Depth = p.Depth
    End Sub

    Public Function ToProperties() As GraphicsEffectProperties
        Return New GraphicsEffectProperties With {
            .Type = Type,
            .BlurAmount = BlurAmount,
            .Color = Color,
            .Mode = Mode,
            .Offset = Offset,
            .Angle = Angle,
            .CenterOffset = CenterOffset,
            .Depth = Depth
        }
    End Function

    Public Property Mode As GraphicsEffectMode
        Get
            Return CType(GetProperty(MODE_PROPERTY).Value, GraphicsEffectMode)
        End Get
        Set(value As GraphicsEffectMode)
            GetProperty(MODE_PROPERTY).Value = value
        End Set
    End Property

    Public Property Offset As GraphicsVector2
        Get
            Dim v As Object = GetProperty(OFFSET_PROPERTY).Value
            ' A missing stored value is returned as Nothing and never reaches DirectCast. Offset,
            ' Angle, CenterOffset and Color all use this same guard.
            If v Is Nothing Then Return Nothing
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(value As GraphicsVector2)
            GetProperty(OFFSET_PROPERTY).Value = value
        End Set
    End Property

    Public Property Angle As GraphicsVector2
        Get
            Dim v As Object = GetProperty(ANGLE_PROPERTY).Value
            If v Is Nothing Then Return Nothing
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(value As GraphicsVector2)
            GetProperty(ANGLE_PROPERTY).Value = value
        End Set
    End Property

    Public Property CenterOffset As GraphicsVector2
        Get
            Dim v As Object = GetProperty(CENTER_OFFSET_PROPERTY).Value
            If v Is Nothing Then Return Nothing
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(value As GraphicsVector2)
            GetProperty(CENTER_OFFSET_PROPERTY).Value = value
        End Set
    End Property

    Public Property Type As GraphicsEffectType
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsEffectType)
        End Get
        Set(value As GraphicsEffectType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property

    Public Property BlurAmount As Single
        Get
            ' CSng converts whatever numeric object is stored, so a Double or Integer value in the
            ' table still reads back as a Single.
            Return CSng(GetProperty(BLUR_AMOUNT_PROPERTY).Value)
        End Get
        Set(value As Single)
            GetProperty(BLUR_AMOUNT_PROPERTY).Value = value
        End Set
    End Property

    Public Property Color As ColorF
        Get
            Dim v As Object = GetProperty(COLOR_PROPERTY).Value
            If v Is Nothing Then Return Nothing
            Return DirectCast(v, ColorF)
        End Get
        Set(value As ColorF)
            GetProperty(COLOR_PROPERTY).Value = value
        End Set
    End Property

    Public Property Depth As Single
        Get
            Return GetPropertySingle(DEPTH_PROPERTY)
        End Get
        Set(value As Single)
            SetPropertySingle(DEPTH_PROPERTY, value)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Type.ToString
    End Function

    ''' <summary>
    ''' Makes a full copy of all eight settings by passing them through the value structure, and
    ''' attaches the copy to the same composition.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim e As New GraphicsEffect(m_Composition)
        Dim p As GraphicsEffectProperties = ToProperties()
        e.FromProperties(p)
        Return e
    End Function

End Class

''' <summary>
''' Because this is a structure, every assignment or return copies all fields, so holders of a copy
''' never see each other's changes.
''' </summary>
Public Structure GraphicsEffectProperties
    Public Type As GraphicsEffectType
    Public BlurAmount As Single
    Public Color As ColorF
    Public Offset As GraphicsVector2
    Public Mode As GraphicsEffectMode
    Public Angle As GraphicsVector2
    Public CenterOffset As GraphicsVector2
    Public Depth As Single

    ''' <summary>
    ''' Leaves Type at the enum's default value; the GraphicsEffect constructor sets it to None
    ''' itself. Example: a fresh effect has Angle (30, 0), Depth 0.5, Mode Replace and a black
    ''' color.
    ''' </summary>
    Public Shared Function [Defaults]() As GraphicsEffectProperties
        Return New GraphicsEffectProperties With {
            .BlurAmount = 0,
            .Color = ColorF.Black,
            .Offset = GraphicsVector2.Zero,
            .Mode = GraphicsEffectMode.Replace,
            .Angle = New GraphicsVector2(30, 0),
            .CenterOffset = GraphicsVector2.Zero,
            .Depth = 0.5
        }
    End Function
End Structure

''' <summary>
''' An image that an effect can take as input or give as output; implementers report its bounds
''' through GetRectangle.
''' </summary>
Public MustInherit Class GraphicsEffectSurface
    Inherits GraphicsBase

    Public MustOverride Function GetRectangle() As GraphicsRectangleF

    Protected Sub New()
    End Sub
End Class

Public MustInherit Class GraphicsEffectResource
    Inherits GraphicsResource

    ''' <summary>
    ''' The snapshot passed in at creation; derived resources can read or replace it through this
    ''' protected field.
    ''' </summary>
    Protected m_Properties As GraphicsEffectProperties

    Public MustOverride Sub SetInput(ByVal index As Integer, ByVal src As GraphicsEffectSurface)
    Public MustOverride Function GetOutput() As GraphicsEffectSurface

    Public Sub New(ByVal props As GraphicsEffectProperties)
        m_Properties = props
    End Sub

    ''' <summary>
    ''' Returns a copy of the stored structure, so changing fields on the result leaves the resource
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property Properties As GraphicsEffectProperties
        Get
            Return m_Properties
        End Get
    End Property

    ''' <summary>
    ''' Does nothing by default; derived resources override it to run the effect once their inputs
    ''' are set.
    ''' </summary>
    Public Overridable Sub Render()
    End Sub

End Class
