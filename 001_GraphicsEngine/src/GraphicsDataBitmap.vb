''' <summary>
''' Binds a bitmap property to a data item, so that a new string value for the item loads the
''' matching bitmap and applies it to the property's GraphicsBitmapSource. The constructor registers
''' an Image item seeded with the current source string. When that item changes, the ItemChanged
''' handler marks the data as waiting and asks the device's bitmap cache for the resource.
''' BitmapCallback stores the result and re-queues the item, and ProcessPending applies it when a
''' batch containing the item is processed.
''' </summary>
Public Class GraphicsDataBitmap

    Private m_Property As GraphicsProperty
    Private m_SourceName As String

    Private m_Item As GraphicsDataItemImpl

    ''' <summary>
    ''' Holds at most one loaded result; a newer callback replaces an older one that has not been
    ''' processed yet.
    ''' </summary>
    Private m_ResourcesPending As PendingItem
    Private Class PendingItem
        Public Source As String
        Public Resources() As GraphicsBitmapResource
    End Class

    Public WithEvents m_Data As GraphicsDataImpl

    Public Sub New(d As GraphicsDataImpl, prop As GraphicsProperty, name As String, obj As IGraphicsObject)
        m_Data = d
        m_Property = prop
        m_SourceName = name

        ' The item stores the short name and the owner adds its own prefix, so with data named
        ' "Logo" and source name "Image" the lookup below asks for "Logo.Image".
        m_Data.Add(m_SourceName, GraphicsDataType.Image, Nothing, obj, GetSourceValue())
        m_Item = m_Data.GetItem(m_Data.Name + "." + m_SourceName)
    End Sub

    Private Function GetSourceValue() As String
        Dim gb As GraphicsBitmapSource = GetSource()

        Return If(gb <> Nothing, gb.Source, Nothing)
    End Function

    Private Function GetSource() As GraphicsBitmapSource
        Dim o As Object = m_Property.StaticValue

        If (o IsNot Nothing AndAlso TypeOf o Is GraphicsBitmapSource) Then
            Return CType(o, GraphicsBitmapSource)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' SetInitialValue assigns without calling OnItemChanged, so this call never starts a new
    ''' bitmap request.
    ''' </summary>
    Public Sub Update()
        If (m_Item IsNot Nothing) Then
            m_Item.SetInitialValue(GetSourceValue())
        End If
    End Sub

    Public Sub ProcessPending(ii As IGraphicsDataItem())
        Dim bp As PendingItem = m_ResourcesPending

        If (bp IsNot Nothing) Then
            ' The record is cleared before the search, so it is consumed even when the batch does
            ' not contain this item.
            m_ResourcesPending = Nothing

            For Each item As IGraphicsDataItem In ii
                If (m_Item Is item) Then
                    Dim b As GraphicsBitmapSource = GetSource()

                    If (b = Nothing) Then
                        Exit For
                    ElseIf ((bp.Resources Is Nothing) And Not String.IsNullOrEmpty(bp.Source)) Then
                        Update()
                    Else
                        b.SetSource(bp.Source, bp.Resources)
                    End If

                    Exit Sub
                End If
            Next
        End If
    End Sub

    Private Sub BitmapCallback(ByVal source As String, ByVal r() As GraphicsBitmapResource)
        ' Comparing against the item's current value drops results for a value that has changed
        ' since the request.
        If (m_Item IsNot Nothing AndAlso m_Item.Value = source) Then
            m_ResourcesPending = New PendingItem() With
            {
            .Resources = r,
            .Source = source
            }

            ' Clearing waiting lets GraphicsDataComposition leave its Begin state, and queuing the
            ' item puts it in the next batch flushed by EndUpdate.
            m_Data.SetWaiting(False)
            m_Data.AddPendingItem(m_Item)
        End If
    End Sub

    Private Sub m_Data_ItemChanged(sender As Object, e As GraphicsDataEventArgs) Handles m_Data.ItemChanged
        ' Handled stays false, so when this handler returns, OnItemChanged also queues the item as
        ' pending.
        If e.Item Is m_Item Then
            Dim s As String = m_Item.Value

            If (Not String.IsNullOrEmpty(s)) Then
                m_Data.SetWaiting(True)
                m_Data.Object.OwnerComposition.Device.BitmapCache.RequestResource(s, AddressOf BitmapCallback)
            Else
                ' An empty value needs no load, so the callback runs at once with no resources.
                ' This clears waiting and records an empty source for ProcessPending.
                BitmapCallback(s, Nothing)
            End If
        End If
    End Sub
End Class
