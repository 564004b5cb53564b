''' <summary>
''' </summary>
Public MustInherit Class BrushObjectBase
    Inherits GraphicsObject


#Region "Properties"
    ''' <summary>
    ''' </summary>
    Public Const FILL_PROPERTY As String = "Fill"

    ''' <summary>
    ''' </summary>
    Public Const FILL_DATA As String = FILL_PROPERTY & ".Bitmap"

    ' Handle to the pending fill data item (might be null if not created)
    Private m_FillData As GraphicsDataBitmap
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        ' The property must be registered before Fill is assigned, because the accessor looks it
        ' up by name.
        AddProperty(FILL_PROPERTY, GetType(GraphicsBrush))
        Fill = New GraphicsBrush(c)
        CreateData(GraphicsDataFlags.Hidden)
    End Sub

    ' Create the pending data item for the 'fill' brush
    Private Sub CreateFillData()
        ' Created at most once, the first time the fill becomes a bitmap brush; it is kept even if
        ' the fill later changes to another type.
        If m_FillData Is Nothing Then
            m_FillData = New GraphicsDataBitmap(m_Data, Fill.GetProperty("Bitmap"), FILL_DATA, Nothing)
        End If
    End Sub
#End Region

#Region "Public Accessors"
    ''' <summary>
    ''' </summary>
    <System.ComponentModel.Category("Brush")> _
    Public Property Fill() As GraphicsBrush
        Get
            Return Me.GetProperty(FILL_PROPERTY).Value
        End Get
        Set(ByVal Value As GraphicsBrush)
            Me.GetProperty(FILL_PROPERTY).Value = Value
        End Set
    End Property
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        If e.Property.Name = FILL_PROPERTY Then
            ' Only bitmap fills need a data item; other brush types render directly from the
            ' brush.
            If Fill.Type = GraphicsBrushType.Bitmap Then CreateFillData()
            ' Update the pending data item if necessary
            If m_FillData IsNot Nothing Then m_FillData.Update()
            Me.Invalidate(InvalidatedType.Render)
        End If
        ' Pass off to the base for default behavior
        MyBase.OnPropertyChanged(e)
    End Sub
    ''' <summary>
    ''' </summary>
    Protected Overrides Sub OnProcessData(ByVal i() As IGraphicsDataItem)
        ' With no bitmap fill data there is nothing pending here, so the items go straight to the
        ' base.
        If m_FillData IsNot Nothing Then
            m_FillData.ProcessPending(i)
        End If
        MyBase.OnProcessData(i)
    End Sub
#End Region

    ''' <summary>
    ''' </summary>
    Public Overrides Function GenerateColor() As ColorF
        ' The fill brush's color stands for the color of the whole object.
        Return Fill.Color
    End Function
End Class
