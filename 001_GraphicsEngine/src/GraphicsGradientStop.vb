''' <summary>
''' One color stop of a gradient, with a position and a color kept as named properties. A new stop
''' starts at position 0 with a transparent color. Create and Clone both build a new stop and copy
''' the values through the property setters.
''' </summary>
<GraphicsXMLAttribute("GradientStop", True)>
Public Class GraphicsGradientStop
    Inherits GraphicsProperties
    Implements ICloneable

    Public Const POSITION_PROPERTY As String = "Position"
    Public Const COLOR_PROPERTY As String = "Color"

    Sub New()
        AddProperty(POSITION_PROPERTY, 0.0F)
        AddProperty(COLOR_PROPERTY, ColorF.Transparent)
    End Sub

    Public Shared Function Create(ByVal pos As Single, ByVal col As ColorF) As GraphicsGradientStop
        Return New GraphicsGradientStop With {
            .Position = pos,
            .Color = col
        }
    End Function

    Public Property Position As Single
        Get
            Return CSng(GetProperty(POSITION_PROPERTY).Value)
        End Get
        Set(value As Single)
            GetProperty(POSITION_PROPERTY).Value = value
        End Set
    End Property

    Public Property Color As ColorF
        Get
            Dim v As Object = GetProperty(COLOR_PROPERTY).Value
            ' Guards the cast so that a missing stored color is returned as Nothing.
            If v Is Nothing Then Return Nothing
            Return DirectCast(v, ColorF)
        End Get
        Set(value As ColorF)
            GetProperty(COLOR_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Builds an independent stop with the same position and color, so editing the copy leaves the
    ''' original unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New GraphicsGradientStop With {
            .Position = Position,
            .Color = Color
        }
    End Function

End Class
