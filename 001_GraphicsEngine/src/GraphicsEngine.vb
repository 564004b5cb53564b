' Brush settings are held as named properties on a composition-owned object. They are copied into
' a plain GraphicsBrushProperties record, and the composition's device turns that record into a
' brush resource. Clone works by copying a brush into a record and back into a new brush. The
' clipboard type turns its items into an XML string for the user interface and reads them back,
' treating anything that is not XML as plain text. The clock has no timer of its own: each Tick
' call raises ClockTick, and raises FrameTick only while the clock is running.
Imports System
Imports System.Xml
Imports System.Runtime.InteropServices

''' <summary>
''' Plain record of brush settings with no behaviour. ToProperties fills it, FromProperties reads it
''' back into a brush, and CreateResource hands it to the device's CreateBrush, whose result keeps
''' it in GraphicsBrushResource.
''' </summary>
Public Class GraphicsBrushProperties
    Public Type As GraphicsBrushType
    Public Color As ColorF
    Public StartPoint As GraphicsVector2
    Public EndPoint As GraphicsVector2
    Public Stops As GraphicsGradientStop()
    Public Center As GraphicsVector2
    Public CenterOffset As GraphicsVector2
    Public WrapX As GraphicsWrap
    Public WrapY As GraphicsWrap
    Public Offset As GraphicsVector2
    Public Radius As GraphicsVector2
    Public Bitmap As GraphicsBitmap
    Public BitmapSizeMode As GraphicsSizeMode
    Public BitmapScale As GraphicsVector2

    Public Sub New()

    End Sub
End Class

<GraphicsXMLAttribute("Brush", True)> _
Public Class GraphicsBrush
    Inherits GraphicsResourceProperties

    Public Const TYPE_PROPERTY As String = "Type"
    Public Const COLOR_PROPERTY As String = "Color"
    Public Const STARTPOINT_PROPERTY As String = "StartPoint"
    Public Const ENDPOINT_PROPERTY As String = "EndPoint"
    Public Const STOPS_PROPERTY As String = "Stops"

    Public Const CENTER_PROPERTY As String = "Center"
    Public Const CENTER_OFFSET_PROPERTY As String = "CenterOffset"
    Public Const RADIUS_PROPERTY As String = "Radius"
    Public Const WRAP_X_PROPERTY As String = "WrapX"
    Public Const WRAP_Y_PROPERTY As String = "WrapY"
    Public Const OFFSET_PROPERTY As String = "Offset"

    Public Const BITMAP_PROPERTY As String = "Bitmap"
    Public Const BITMAP_SIZEMODE_PROPERTY As String = "BitmapSizeMode"
    Public Const BITMAP_SCALE_PROPERTY As String = "BitmapScale"
    ''' <summary>
    ''' Every setting is registered under its name before any accessor runs, because the accessors
    ''' look values up by name. The defaults are a transparent solid colour, a linear gradient from
    ''' (0,0) to (0,1), and a radial centre and radius of (0.5,0.5).
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)

        AddProperty(TYPE_PROPERTY, GraphicsBrushType.Color)
        AddProperty(COLOR_PROPERTY, ColorF.Transparent)
        AddProperty(STARTPOINT_PROPERTY, New GraphicsVector2(0, 0))
        AddProperty(ENDPOINT_PROPERTY, New GraphicsVector2(0, 1))
        AddProperty(STOPS_PROPERTY, New GraphicsPropertiesList())

        AddProperty(CENTER_PROPERTY, New GraphicsVector2(0.5F, 0.5F))
        AddProperty(CENTER_OFFSET_PROPERTY, New GraphicsVector2(0, 0))
        AddProperty(RADIUS_PROPERTY, New GraphicsVector2(0.5F, 0.5F))
        AddProperty(BITMAP_PROPERTY, GetType(GraphicsBitmapSource))
        AddProperty(WRAP_X_PROPERTY, GraphicsWrap.Mirror)
        AddProperty(WRAP_Y_PROPERTY, GraphicsWrap.Mirror)
        AddProperty(BITMAP_SIZEMODE_PROPERTY, GraphicsSizeMode.Stretch)
        AddProperty(OFFSET_PROPERTY, GraphicsVector2.Zero)
        AddProperty(BITMAP_SCALE_PROPERTY, New GraphicsVector2(1, 1))

        Bitmap = New GraphicsBitmapSource(c)

    End Sub

    ''' <summary>
    ''' Replaces any existing stops with exactly two: the brush colour at offset 0, fading to
    ''' transparent at offset 1. When the colour is transparent, a fixed fallback colour is used
    ''' instead, so the gradient is not invisible at both ends.
    ''' </summary>
    Public Sub CreateDefaultStops()
        Dim c As ColorF = Color
        If c = ColorF.Transparent Then
            c = ColorF.FromARGB(1, 1, 0, 0)
        End If
        Stops.Clear()
        Stops.Add(GraphicsGradientStop.Create(0, c))
        Stops.Add(GraphicsGradientStop.Create(1, ColorF.Transparent))
    End Sub
    ''' <summary>
    ''' Returns Nothing instead of a resource in five cases: type None, a linear or radial gradient
    ''' with no stops, a bitmap brush whose bitmap yields no resource, and any exception. For
    ''' example, a new brush set to LinearGradient gets Nothing until stops are added, for instance
    ''' by CreateDefaultStops.
    ''' </summary>
    Protected Overrides Function CreateResource() As GraphicsResource
        Try
            If Type = GraphicsBrushType.None Then
                Return Nothing
            End If
            ' The snapshot is taken first because the stop checks below test the length of its
            ' array, not the live list.
            Dim p As GraphicsBrushProperties = ToProperties()
            If Type = GraphicsBrushType.LinearGradient AndAlso p.Stops.Length = 0 Then
                Return Nothing
            End If
            If Type = GraphicsBrushType.RadialGradient AndAlso p.Stops.Length = 0 Then
                Return Nothing
            End If
            If (Type = GraphicsBrushType.Bitmap) AndAlso Bitmap.GetResource() Is Nothing Then
                Return Nothing
            End If
            Return m_Composition.Device.CreateBrush(p)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies each property into a new record; the stop list becomes an array. The bitmap is
    ''' assigned as returned by the Bitmap accessor, while FromProperties stores clones of the stops
    ''' and bitmap.
    ''' </summary>
    Public Function ToProperties() As GraphicsBrushProperties
        Dim p As New GraphicsBrushProperties()

        p.Type = Type
        p.Color = Color
        p.Stops = Stops.ToArray(Of GraphicsGradientStop)()
        p.StartPoint = StartPoint
        p.EndPoint = EndPoint
        p.Radius = Radius
        p.Center = Center
        p.CenterOffset = CenterOffset
        p.Bitmap = Bitmap
        p.WrapX = WrapX
        p.WrapY = WrapY
        p.Offset = Offset
        p.BitmapSizeMode = BitmapSizeMode
        p.BitmapScale = BitmapScale

        Return p
    End Function

    ''' <summary>
    ''' Requires b.Stops and b.Bitmap to be set: iterating a Nothing array or calling Clone on
    ''' Nothing throws. The list is cleared first so stops from before are not merged with the
    ''' incoming ones.
    ''' </summary>
    Public Sub FromProperties(ByVal b As GraphicsBrushProperties)
        Type = b.Type
        Color = b.Color
        Stops.Clear()
        For Each s As GraphicsGradientStop In b.Stops
            Stops.Add(s.Clone())
        Next
        StartPoint = b.StartPoint
        EndPoint = b.EndPoint

        Radius = b.Radius
        Center = b.Center
        CenterOffset = b.CenterOffset
        Bitmap = DirectCast(b.Bitmap.Clone(), GraphicsBitmap)
        WrapX = b.WrapX
        WrapY = b.WrapY
        Offset = b.Offset
        BitmapSizeMode = b.BitmapSizeMode
        BitmapScale = b.BitmapScale
    End Sub

    ''' <summary>
    ''' The same getter pattern is used by Color, StartPoint, EndPoint, Center, CenterOffset, Radius
    ''' and Offset. An unset (Nothing) value is returned as Nothing; any other value is cast to the
    ''' property type, and that cast throws if the stored object is of another type.
    ''' </summary>
    Public Property BitmapScale() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(BITMAP_SCALE_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(BITMAP_SCALE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' CType converts the stored object to the enum and throws if it cannot be converted.
    ''' </summary>
    Public Property Type() As GraphicsBrushType
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsBrushType)
        End Get
        Set(ByVal value As GraphicsBrushType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property
    Public Property Color() As ColorF
        Get
            Dim v As Object = GetProperty(COLOR_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, ColorF)
        End Get
        Set(ByVal value As ColorF)
            GetProperty(COLOR_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Has no stored property of its own: it is derived from StartPoint and EndPoint, and setting
    ''' it overwrites both points.
    ''' </summary>
    Public Property GradientAngle() As Single
        Get
            Dim sp As GraphicsVector2 = StartPoint
            Dim ep As GraphicsVector2 = EndPoint

            Return GraphicsHelper.PointsToAngle(sp.X, sp.Y, ep.X, ep.Y)
        End Get
        Set(ByVal value As Single)
            ' VB Mod keeps the sign of the dividend, so 450 becomes 90 but -90 stays -90 before it
            ' is passed to AngleToPoints.
            value = value Mod 360

            ' The returned array is read as start X, start Y, end X, end Y, in that order.
            Dim points As Single() = GraphicsHelper.AngleToPoints(value)
            Dim sp As New GraphicsVector2(points(0), points(1))
            Dim ep As New GraphicsVector2(points(2), points(3))

            StartPoint = sp
            EndPoint = ep
        End Set
    End Property


    Public Property StartPoint() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(STARTPOINT_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(STARTPOINT_PROPERTY).Value = value
        End Set
    End Property
    Public Property EndPoint() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(ENDPOINT_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(ENDPOINT_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' The setter swaps out the whole list, while CreateDefaultStops and FromProperties modify the
    ''' list currently stored.
    ''' </summary>
    Public Property Stops() As GraphicsPropertiesList
        Get
            Return DirectCast(GetProperty(STOPS_PROPERTY).Value, GraphicsPropertiesList)
        End Get
        Set(ByVal value As GraphicsPropertiesList)
            GetProperty(STOPS_PROPERTY).Value = value
        End Set
    End Property

    Public Property Center() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(CENTER_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(CENTER_PROPERTY).Value = value
        End Set
    End Property

    Public Property CenterOffset() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(CENTER_OFFSET_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(CENTER_OFFSET_PROPERTY).Value = value
        End Set
    End Property

    Public Property Radius() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(RADIUS_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(RADIUS_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' No Nothing check is needed, since DirectCast of Nothing yields Nothing.
    ''' </summary>
    Public Property Bitmap() As GraphicsBitmap
        Get
            Dim v As Object = GetProperty(BITMAP_PROPERTY).Value
            Return DirectCast(v, GraphicsBitmap)
        End Get
        Set(ByVal value As GraphicsBitmap)
            GetProperty(BITMAP_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' The Object value is returned without a cast, so it relies on implicit conversion with Option
    ''' Strict Off; the same holds for WrapY, BitmapSizeMode and GraphicsClipboardItem.Value.
    ''' </summary>
    Public Property WrapX() As GraphicsWrap
        Get
            Return GetProperty(WRAP_X_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsWrap)
            GetProperty(WRAP_X_PROPERTY).Value = value
        End Set
    End Property
    Public Property WrapY() As GraphicsWrap
        Get
            Return GetProperty(WRAP_Y_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsWrap)
            GetProperty(WRAP_Y_PROPERTY).Value = value
        End Set
    End Property
    Public Property Offset() As GraphicsVector2
        Get
            Dim v As Object = GetProperty(OFFSET_PROPERTY).Value
            If v Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(v, GraphicsVector2)
        End Get
        Set(ByVal value As GraphicsVector2)
            GetProperty(OFFSET_PROPERTY).Value = value
        End Set
    End Property
    Public Property BitmapSizeMode() As GraphicsSizeMode
        Get
            Return GetProperty(BITMAP_SIZEMODE_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsSizeMode)
            GetProperty(BITMAP_SIZEMODE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the enum member name of the brush type, for example "LinearGradient".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Type.ToString()
    End Function

    ''' <summary>
    ''' Round-trips through a record, so the copy belongs to the same composition and holds clones
    ''' of the stops and bitmap.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim b As New GraphicsBrush(m_Composition)

        b.FromProperties(ToProperties())

        Return b
    End Function
End Class

''' <summary>
''' Subclasses define how a current value and a change combine into a new value.
''' </summary>
Public MustInherit Class GraphicsChangeConverter
    Public MustOverride Function Convert(ByVal value As Object, ByVal change As Object) As Object


End Class
''' <summary>
''' Keeps the record it was built from; Properties returns that same record, whose fields remain
''' writable.
''' </summary>
Public Class GraphicsBrushResource
    Inherits GraphicsResource

    Protected m_Properties As GraphicsBrushProperties

    Public Sub New(ByVal props As GraphicsBrushProperties)
        m_Properties = props
    End Sub

    Public ReadOnly Property Properties() As GraphicsBrushProperties
        Get
            Return m_Properties
        End Get
    End Property

End Class
''' <summary>
''' Type tells readers how to interpret Items; text content is kept as GraphicsClipboardItem
''' entries.
''' </summary>
<GraphicsXMLAttribute("Clipboard", False)> _
Public Class GraphicsClipboard
	Inherits GraphicsProperties
    Public Const TYPE_PROPERTY As String = "Type"
    Public Const ITEMS_PROPERTY As String = "Items"

    Public Sub New()
        AddProperty(ITEMS_PROPERTY, New GraphicsPropertiesList())
        AddProperty(TYPE_PROPERTY, GraphicsClipboardType.None)
    End Sub

    Public Property Type() As GraphicsClipboardType
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsClipboardType)
        End Get
        Set(ByVal value As GraphicsClipboardType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property
    Public ReadOnly Property Items() As GraphicsPropertiesList
        Get
            Return DirectCast(GetProperty(ITEMS_PROPERTY).Value, GraphicsPropertiesList)
        End Get
    End Property

    ''' <summary>
    ''' Replaces all current content with a single text item.
    ''' </summary>
    Public Sub SetText(ByVal v As String)
        Type = GraphicsClipboardType.Text
        Items.Clear()
        Dim ci As New GraphicsClipboardItem()
        ci.Value = v
        Items.Add(ci)
    End Sub
    ''' <summary>
    ''' Returns Nothing unless the type is Text and at least one item exists; only the first item is
    ''' read.
    ''' </summary>
    Public Function GetText() As String
        If Type = GraphicsClipboardType.Text Then
            If Items.Count > 0 Then
                Return DirectCast(Items.Item(0), GraphicsClipboardItem).Value
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Serializes this object as the root of a new XML document and sends the whole document string
    ''' to the user interface clipboard.
    ''' </summary>
    Public Sub ToClipboard(ByVal ui As GraphicsUserInterface)
        Dim d As New XmlDocument()
        Dim n As XmlNode = ToXML(d, GraphicsXMLFlags.None)
        d.AppendChild(n)
        ui.SetClipboard(d.OuterXml)
    End Sub

    ''' <summary>
    ''' An empty or Nothing clipboard string gives a clipboard of type None with no items. If the
    ''' text cannot be parsed or loaded, the raw string is kept as one text item; for example,
    ''' "hello" makes LoadXml throw and becomes Type Text with one item "hello".
    ''' </summary>
    Public Shared Function FromClipboard(ByVal ui As GraphicsUserInterface) As GraphicsClipboard
        Dim c As New GraphicsClipboard()

        Dim v As String = ui.GetClipboard()
        If Not String.IsNullOrEmpty(v) Then
            Dim d As New XmlDocument()
            Try
                d.LoadXml(v)
                c.FromXML(d.DocumentElement, Nothing, Nothing)
            Catch
                c.Type = GraphicsClipboardType.Text
                Dim ci As New GraphicsClipboardItem()
                ci.Value = v
                c.Items.Add(ci)
            End Try
        End If

        Return c
    End Function
End Class
<GraphicsXMLAttribute("ClipboardItem", False)> _
Public Class GraphicsClipboardItem
	Inherits GraphicsProperties
    Public Const VALUE_PROPERTY As String = "Value"

    Public Sub New()
        AddProperty(VALUE_PROPERTY, "")
    End Sub

    Public Property Value() As String
        Get
            Return GetProperty(VALUE_PROPERTY).Value
        End Get
        Set(ByVal v As String)
            GetProperty(VALUE_PROPERTY).Value = v
        End Set
    End Property

End Class


''' <summary>
''' Starts in the running state. The interval is computed once from the frame rate in the
''' constructor, and neither value can be changed afterwards.
''' </summary>
Public Class GraphicsClock
    Private m_FPS As GraphicsRational
    Private m_Interval As Integer

    Public Event FrameTick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ClockTick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event RunningChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ClockRestart(ByVal sender As Object, ByVal e As System.EventArgs)

    Protected Overridable Sub OnFrameTick()
        RaiseEvent FrameTick(Me, EventArgs.Empty)
    End Sub
    Protected Overridable Sub OnRunningChanged()
        RaiseEvent RunningChanged(Me, EventArgs.Empty)
    End Sub
    Protected Overridable Sub OnClockTick()
        RaiseEvent ClockTick(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnClockRestart()
        RaiseEvent ClockRestart(Me, EventArgs.Empty)
    End Sub
    Private m_Running As Boolean = True
    Public ReadOnly Property Running() As Boolean
        Get
            Return m_Running
        End Get
    End Property

    ''' <summary>
    ''' Only raises ClockRestart; the running state is left as it is.
    ''' </summary>
    Public Sub Restart()
        OnClockRestart()
    End Sub

    ''' <summary>
    ''' ClockTick fires on every call; FrameTick fires only while running, so a paused clock still
    ''' delivers ClockTick.
    ''' </summary>
    Public Sub Tick()
        OnClockTick()
        If m_Running Then
            OnFrameTick()
        End If
    End Sub
    
    ''' <summary>
    ''' RunningChanged is raised even when the clock was already paused; the same applies to Play.
    ''' </summary>
    Public Sub Pause()
        m_Running = False
        OnRunningChanged()
    End Sub

    Public Sub Play()
        m_Running = True
        OnRunningChanged()
    End Sub

    Public ReadOnly Property FPS() As GraphicsRational
        Get
            Return m_FPS
        End Get
    End Property

    Public ReadOnly Property Interval() As Integer
        Get
            Return m_Interval
        End Get
    End Property

    Public Sub New(ByVal fps As GraphicsRational)
        m_FPS = fps
        m_Interval = fps.ToInterval()
    End Sub

End Class
