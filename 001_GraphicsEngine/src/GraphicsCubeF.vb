' Represents a 3D box as a Location corner plus Dimensions, with X, Y and Z mapped to the location
' and Width, Height and Depth to the dimensions. As a structure it is copied on assignment, so
' callers must write a changed box back, as ResizeObjects does through SetEditBounds. Contains and
' PanZoom work only on the X/Y plane.
Imports System.Drawing

Public Structure GraphicsCubeF
    Public Location As GraphicsVector
    Public Dimensions As GraphicsVector

#Region "Constructors"
    Public Sub New(l As GraphicsVector, d As GraphicsVector)
        Location = l
        Dimensions = d
    End Sub
#End Region

#Region "Properties"
    Public Property X As Single
        Get
            Return Location.X
        End Get
        Set(value As Single)
            Location.X = value
        End Set
    End Property
    Public Property Y As Single
        Get
            Return Location.Y
        End Get
        Set(value As Single)
            Location.Y = value
        End Set
    End Property
    Public Property Z As Single
        Get
            Return Location.Z
        End Get
        Set(value As Single)
            Location.Z = value
        End Set
    End Property

    Public Property Width As Single
        Get
            Return Dimensions.X
        End Get
        Set(value As Single)
            Dimensions.X = value
        End Set
    End Property
    Public Property Height As Single
        Get
            Return Dimensions.Y
        End Get
        Set(value As Single)
            Dimensions.Y = value
        End Set
    End Property
    Public Property Depth As Single
        Get
            Return Dimensions.Z
        End Get
        Set(value As Single)
            Dimensions.Z = value
        End Set
    End Property

    Public ReadOnly Property Right() As Single
        Get
            Return Location.X + Dimensions.X
        End Get
    End Property
    Public ReadOnly Property Bottom() As Single
        Get
            Return Location.Y + Dimensions.Y
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Inclusive on all four edges; Z and Depth are ignored.
    ''' </summary>
    Public Function Contains(p As GraphicsVector2) As Boolean
        Return ((p.X >= X) AndAlso (p.Y >= Y) AndAlso (p.X <= Right) AndAlso (p.Y <= Bottom))
    End Function

    ''' <summary>
    ''' Scales width and height by z.Z about the centre; the X and Y of z are unused. Example: X 0
    ''' and Width 100 with z.Z 0.5 give Width 50 and X 25.
    ''' </summary>
    Public Sub PanZoom(z As GraphicsVector)
        ' Keeps the old size, which is needed because Width and Height change before the offset is
        ' computed.
        Dim before As GraphicsCubeF = Me

        Width *= z.Z
        Height *= z.Z

        X += (before.Width - Width) / 2
        Y += (before.Height - Height) / 2
    End Sub

    ''' <summary>
    ''' Uses the reciprocal factor, so PanZoom followed by InversePanZoom with the same z.Z restores
    ''' the original size.
    ''' </summary>
    Public Sub InversePanZoom(z As GraphicsVector)
        z.Z = 1 / z.Z
        PanZoom(z)
    End Sub
#End Region
End Structure
