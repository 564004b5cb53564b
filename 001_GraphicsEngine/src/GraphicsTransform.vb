' Holds a 3D transform made of Scale, Pan, Rotate and RotateOrigin vectors, which are stored as
' named properties. Owner scale and centre offset are kept in plain fields set from outside.
' CreateResource copies all six into a GraphicsTransformProperties value and has the composition's
' device build the resource. Rotation is stored in radians but exposed in degrees. Each per-axis
' property reads the whole vector, changes one component and writes it back, so every edit goes
' through SetPropertyVector.
Imports System.ComponentModel

<GraphicsXMLAttribute("Transform", True)> _
Public Class GraphicsTransform
    Inherits GraphicsResourceProperties

    Protected m_OwnerScale As GraphicsVector = New GraphicsVector(1, 1, 1)
    Protected m_CenterOffset As GraphicsVector = New GraphicsVector(0, 0, 0)

    Public Const SCALE_PROPERTY As String = "Scale"
    Public Const PAN_PROPERTY As String = "Pan"
    Public Const ROTATE_PROPERTY As String = "Rotate"
    Public Const ROTATE_ORIGIN_PROPERTY As String = "RotateOrigin"

    Protected Overrides Function CreateResource() As GraphicsResource
        ' Filled field by field without New, so this is a value type and the snapshot is taken at
        ' resource creation time.
        Dim props As GraphicsTransformProperties
        props.Scale = Me.Scale
        props.OwnerScale = Me.m_OwnerScale
        props.Pan = Me.Pan
        props.Rotate = Me.Rotate
        props.RotateOrigin = Me.RotateOrigin
        props.CenterOffset = Me.m_CenterOffset
        ' Owner scale and centre offset reach the device only here, so changes to them take effect
        ' through Invalidate.
        Return Me.m_Composition.Device.CreateTransform(props)
    End Function

    Public Overrides Function Clone() As Object
        ' Copies the four property vectors; owner scale and centre offset go back to their
        ' defaults of (1,1,1) and zero in the clone.
        Dim o As New GraphicsTransform(Me.m_Composition)
        o.Pan = Me.Pan
        o.Scale = Me.Scale
        o.RotateOrigin = Me.RotateOrigin
        o.Rotate = Me.Rotate
        Return o
    End Function

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        ' Defaults: unit scale, no pan, no rotation, and a rotation origin of (0,0,-1).
        Me.AddProperty(SCALE_PROPERTY, New GraphicsVector(1, 1, 1))
        Me.AddProperty(PAN_PROPERTY, GraphicsVector.Zero)
        Me.AddProperty(ROTATE_PROPERTY, GraphicsVector.Zero)
        Me.AddProperty(ROTATE_ORIGIN_PROPERTY, New GraphicsVector(0, 0, - 1))
    End Sub

    Public Property PanX() As Single
        Get
            Return Me.Pan.X
        End Get
        Set(ByVal value As Single)
            ' Reads the vector, changes one axis and assigns it back so the update goes through
            ' the Pan setter; the other per-axis properties follow this pattern.
            Dim pan As GraphicsVector = Me.Pan
            pan.X = value
            Me.Pan = pan
        End Set
    End Property

    Public Property PanY() As Single
        Get
            Return Me.Pan.Y
        End Get
        Set(ByVal value As Single)
            Dim pan As GraphicsVector = Me.Pan
            pan.Y = value
            Me.Pan = pan
        End Set
    End Property

    Public Property PanZ() As Single
        Get
            Return Me.Pan.Z
        End Get
        Set(ByVal value As Single)
            Dim pan As GraphicsVector = Me.Pan
            pan.Z = value
            Me.Pan = pan
        End Set
    End Property

    Public Property RotateX() As Single
        Get
            ' Stored in radians, shown in degrees, e.g. setting 90 stores about 1.5708.
            Return GraphicsHelper.RadiansToDegrees(Me.Rotate.X)
        End Get
        Set(ByVal value As Single)
            Dim Rotate As GraphicsVector = Me.Rotate
            Rotate.X = GraphicsHelper.DegreesToRadians(value)
            Me.Rotate = Rotate
        End Set
    End Property

    Public Property RotateY() As Single
        Get
            Return GraphicsHelper.RadiansToDegrees(Me.Rotate.Y)
        End Get
        Set(ByVal value As Single)
            Dim Rotate As GraphicsVector = Me.Rotate
            Rotate.Y = GraphicsHelper.DegreesToRadians(value)
            Me.Rotate = Rotate
        End Set
    End Property

    Public Property RotateZ() As Single
        Get
            Return GraphicsHelper.RadiansToDegrees(Me.Rotate.Z)
        End Get
        Set(ByVal value As Single)
            Dim Rotate As GraphicsVector = Me.Rotate
            Rotate.Z = GraphicsHelper.DegreesToRadians(value)
            Me.Rotate = Rotate
        End Set
    End Property

    Public Property ScaleX() As Single
        Get
            Return Me.Scale.X
        End Get
        Set(ByVal value As Single)
            Dim Scale As GraphicsVector = Me.Scale
            Scale.X = value
            Me.Scale = Scale
        End Set
    End Property

    Public Property ScaleY() As Single
        Get
            Return Me.Scale.Y
        End Get
        Set(ByVal value As Single)
            Dim Scale As GraphicsVector = Me.Scale
            Scale.Y = value
            Me.Scale = Scale
        End Set
    End Property

    Public Property ScaleZ() As Single
        Get
            Return Me.Scale.Z
        End Get
        Set(ByVal value As Single)
            Dim Scale As GraphicsVector = Me.Scale
            Scale.Z = value
            Me.Scale = Scale
        End Set
    End Property

    Public Property RotateOriginX() As Single
        Get
            Return Me.RotateOrigin.X
        End Get
        Set(ByVal value As Single)
            Dim Pan As GraphicsVector = Me.RotateOrigin
            Pan.X = value
            Me.RotateOrigin = Pan
        End Set
    End Property

    Public Property RotateOriginY() As Single
        Get
            Return Me.RotateOrigin.Y
        End Get
        Set(ByVal value As Single)
            Dim Pan As GraphicsVector = Me.RotateOrigin
            Pan.Y = value
            Me.RotateOrigin = Pan
        End Set
    End Property

    Public Property RotateOriginZ() As Single
        Get
            Return Me.RotateOrigin.Z
        End Get
        Set(ByVal value As Single)
            Dim Pan As GraphicsVector = Me.RotateOrigin
            Pan.Z = value
            Me.RotateOrigin = Pan
        End Set
    End Property

    ''' <summary>
    ''' Hidden from property browsers; the per-axis Pan properties are what an editor shows.
    ''' </summary>
    <Browsable(False)> _
    Public Property Pan() As GraphicsVector
        Get
            Return Me.GetPropertVector(PAN_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            Me.SetPropertyVector(PAN_PROPERTY, value)
        End Set
    End Property

    <Browsable(False)> _
    Public Property Rotate() As GraphicsVector
        Get
            Return Me.GetPropertVector(ROTATE_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            Me.SetPropertyVector(ROTATE_PROPERTY, value)
        End Set
    End Property

    <Browsable(False)> _
    Public Property RotateOrigin() As GraphicsVector
        Get
            Return Me.GetPropertVector(ROTATE_ORIGIN_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            Me.SetPropertyVector(ROTATE_ORIGIN_PROPERTY, value)
        End Set
    End Property

    <Browsable(False)> _
    Public Property Scale() As GraphicsVector
        Get
            Return Me.GetPropertVector(SCALE_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            Me.SetPropertyVector(SCALE_PROPERTY, value)
        End Set
    End Property

    Public Sub SetOwnerScale(ByVal scale As GraphicsVector)
        ' Invalidate runs only when the value really changes, so repeating the same owner scale
        ' costs nothing.
        If Me.m_OwnerScale <> scale Then
            Me.m_OwnerScale = scale
            Me.Invalidate()
        End If
    End Sub

    Public Sub SetCenterOffset(ByVal offset As GraphicsVector)
        ' Same rule as SetOwnerScale: Invalidate is called only when the offset differs from the
        ' stored one.
        If Me.m_CenterOffset <> offset Then
            Me.m_CenterOffset = offset
            Me.Invalidate()
        End If
    End Sub

    Public Overrides Function ToString() As String
        Dim pan As GraphicsVector = Me.Pan
        Dim scale As GraphicsVector = Me.Scale
        Dim rot As GraphicsVector = Me.Rotate
        Dim rotorig As GraphicsVector = Me.RotateOrigin
        ' Pan and scale are written as stored, while rotation goes through RotateX to RotateZ and
        ' so appears in degrees; CStr follows the current culture's number format.
        Return "{" & _
            "PanX=" & CStr(pan.X) & "," & _
            "PanY=" & CStr(pan.Y) & "," & _
            "PanZ=" & CStr(pan.Z) & "," & _
            "ScaleX=" & CStr(scale.X) & "," & _
            "ScaleY=" & CStr(scale.Y) & "," & _
            "ScaleZ=" & CStr(scale.Z) & "," & _
            "RotateX=" & CStr(Me.RotateX) & "," & _
            "RotateY=" & CStr(Me.RotateY) & "," & _
            "RotateZ=" & CStr(Me.RotateZ) & _
        "}"
    End Function

End Class
