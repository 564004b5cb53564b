''' <summary>
''' Stores crop settings as two named GraphicsRange properties, Range and Feather, registered with
''' the property system so they can be read and written by name, and the attribute tags the type for
''' XML under the name Crop. New instances start with Range (0, 0, 1, 1) and Feather (8, 8, 8, 8).
''' Both getters return Nothing when no value is stored, and Clone builds a fresh crop and assigns
''' both values to it.
''' </summary>
<GraphicsXMLAttribute("Crop", True)> _
Public Class GraphicsCrop
    Inherits GraphicsProperties
    Implements ICloneable

    Public Const RANGE_PROPERTY As String = "Range"
    Public Const FEATHER_PROPERTY As String = "Feather"

    Public Sub New()
        AddProperty(RANGE_PROPERTY, New GraphicsRange(0, 0, 1, 1))
        AddProperty(FEATHER_PROPERTY, New GraphicsRange(8, 8, 8, 8))
    End Sub

#Region "Properties"
    Public Property Range As GraphicsRange
        Get
            Dim value As Object = GetProperty(RANGE_PROPERTY).Value
            If value Is Nothing Then
                Return Nothing
            End If
            Return CType(value, GraphicsRange)
        End Get
        Set(ByVal value As GraphicsRange)
            GetProperty(RANGE_PROPERTY).Value = value
        End Set
    End Property

    Public Property Feather As GraphicsRange
        Get
            Dim value As Object = GetProperty(FEATHER_PROPERTY).Value
            If value Is Nothing Then
                Return Nothing
            End If
            Return CType(value, GraphicsRange)
        End Get
        Set(ByVal value As GraphicsRange)
            GetProperty(FEATHER_PROPERTY).Value = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As GraphicsCrop = New GraphicsCrop
        c.Range = Range
        c.Feather = Feather
        Return c
    End Function
#End Region
End Class
