''' <summary>
''' Stores the named string items of one graphics object, or of a standalone named set, and batches
''' their changes. Setting an item's value calls OnItemChanged, which raises ItemChanged and, unless
''' a handler marks it handled, adds the item to a de-duplicated pending list. The outermost
''' EndUpdate moves that list into a queue of batches and adds the owning object as a task on the
''' root composition, which then takes batches with GetNextPendingItems. The item list, the pending
''' list and the batch queue are each locked on themselves.
''' </summary>
Public Class GraphicsDataImpl : Implements IGraphicsData

    ''' <summary>
    ''' With only a name, the data set has no object, so Name returns szName.
    ''' </summary>
    Public Sub New(szName As String)
        m_Name = szName
    End Sub

    Public Sub New(o As GraphicsObject)
        m_Object = o
    End Sub

    Private m_Name As String
    Protected m_Object As GraphicsObject
    Private m_DataItems As New List(Of IGraphicsDataItem)
    ''' <summary>
    ''' Items changed since the last flush, each listed once.
    ''' </summary>
    Private m_PendingItems As New List(Of IGraphicsDataItem)
    ''' <summary>
    ''' Flushed batches, in flush order, waiting to be taken by GetNextPendingItems.
    ''' </summary>
    Private m_PendingQueue As New Queue(Of IGraphicsDataItem())

    ''' <summary>
    ''' Nesting depth of BeginUpdate calls; flushing happens only when it returns to zero.
    ''' </summary>
    Private m_Updating As Integer = 0
    Protected m_Waiting As Boolean = False

    Public Event ItemChanged(ByVal sender As Object, e As GraphicsDataEventArgs)

    Public Sub SetFlags()
        SyncLock m_DataItems
            For Each v As IGraphicsDataItem In m_DataItems
                ' Every item here comes from the public Add, which creates a GraphicsDataItemImpl,
                ' so the cast holds; each item gets the object's current flags.
                DirectCast(v, GraphicsDataItemImpl).SetFlags(m_Object.DataFlags)
            Next
        End SyncLock
    End Sub

    Public Sub SetWaiting(w As Boolean)
        m_Waiting = w
    End Sub

    Public ReadOnly Property Waiting As Boolean Implements IGraphicsData.Waiting
        Get
            Return m_Waiting
        End Get
    End Property

    Public Overridable Function IsPending() As Boolean
        ' True only when no update is open and at least one flushed batch has not been taken.
        Return (m_Updating = 0) AndAlso (m_PendingQueue.Count > 0)
    End Function

    Public ReadOnly Property [Object] As GraphicsObject
        Get
            Return m_Object
        End Get
    End Property

    Friend Overridable Sub OnItemChanged(itm As IGraphicsDataItem)
        Dim e As New GraphicsDataEventArgs() With {.Item = itm}
        ' Handlers run synchronously before the Handled check, so a handler can claim the item or
        ' queue it itself.
        RaiseEvent ItemChanged(Me, e)
        If (Not e.Handled) Then
            AddPendingItem(itm)
        End If
    End Sub

    Public Sub AddPendingItem(Itm As IGraphicsDataItem)
        SyncLock m_PendingItems
            ' Setting the same item twice before a flush leaves one entry.
            If (Not m_PendingItems.Contains(Itm)) Then
                m_PendingItems.Add(Itm)
            End If
        End SyncLock
    End Sub

    Public ReadOnly Property Name() As String Implements IGraphicsData.Name
        Get
            ' The object's name takes precedence and is read each time, so item names follow
            ' renames of the object.
            If (m_Object <> Nothing) Then
                Return m_Object.Name
            End If

            Return m_Name
        End Get
    End Property

    Public Sub Clear()
        ' Only items are removed; the pending list and the queued batches are left as they are.
        SyncLock m_DataItems : m_DataItems.Clear() : End SyncLock
    End Sub

    Public Function GetItems() As IGraphicsDataItem()
        SyncLock m_DataItems
            ' Returns a copy, so callers can enumerate it while other threads add items.
            Return m_DataItems.ToArray()
        End SyncLock
    End Function

    Public Function GetNextPendingItems() As IGraphicsDataItem()
        SyncLock m_PendingQueue
            ' Each batch is handed out once, oldest first; Nothing means the queue is empty.
            If (m_PendingQueue.Count > 0) Then Return m_PendingQueue.Dequeue()
        End SyncLock

        Return Nothing
    End Function

    Public Function GetItem(name As String) As IGraphicsDataItem Implements IGraphicsData.GetItem
        SyncLock m_DataItems
            For Each v As IGraphicsDataItem In m_DataItems
                If (v.Name = name) Then Return v
            Next
        End SyncLock

        Return Nothing
    End Function

    Public Sub UpdateValue(szName As String, value As String)
        ' Callers pass the short name, which is prefixed here to match item full names.
        ' SetInitialValue raises no change, and an unknown name does nothing.
        szName = Name() & "." & szName

        SyncLock m_DataItems
            For Each v As IGraphicsDataItem In m_DataItems
                If (v.Name = szName) Then
                    v.SetInitialValue(value)
                    Return
                End If
            Next
        End SyncLock
    End Sub

    Public Function Add(name As String, t As GraphicsDataType, f As IGraphicsFont, obj As IGraphicsObject, v As String) As IGraphicsDataItem
        Dim item As New GraphicsDataItemImpl(Me, name, t, v)

        ' The font and the object are attached in that order, and GetInterface returns the first
        ' match, so the font wins when both fit the requested type.
        If (f IsNot Nothing) Then item.AddInterface(f)
        If (obj IsNot Nothing) Then item.AddInterface(obj)
        item.SetFlags(m_Object.DataFlags)

        Add(item)

        Return item
    End Function

    Private Sub Add(ByVal itm As IGraphicsDataItem)
        SyncLock m_DataItems
            m_DataItems.Add(itm)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Private, so it can be called only through IGraphicsData, as GraphicsDataComposition does.
    ''' </summary>
    Private Sub BeginUpdate() Implements IGraphicsData.BeginUpdate
        m_Updating += 1
    End Sub

    Public Overridable Sub EndUpdate() Implements IGraphicsData.EndUpdate
        m_Updating -= 1

        ' Example: two BeginUpdate calls then one EndUpdate leaves 1 and nothing flushes; the
        ' second EndUpdate reaches 0 and flushes. An extra EndUpdate goes to -1, is reset to 0,
        ' and flushes again.
        If (m_Updating <= 0) Then
            m_Updating = 0

            SyncLock m_PendingItems
                If (m_PendingItems.Count > 0) Then
                    Dim items As IGraphicsDataItem() = m_PendingItems.ToArray()
                    m_PendingItems.Clear()

                    SyncLock m_PendingQueue : m_PendingQueue.Enqueue(items) : End SyncLock
                End If
            End SyncLock

            ' Also fires when only older batches remain unconsumed, so the object is scheduled
            ' again.
            If (m_PendingQueue.Count > 0) Then
                RaiseTasks()
            End If
        End If
    End Sub

    Public ReadOnly Property HasChanges As Boolean Implements IGraphicsData.HasChanges
        Get
            SyncLock m_PendingItems
                For Each v As IGraphicsDataItem In m_PendingItems
                    ' Only items without the Hidden flag count. If only hidden items changed,
                    ' GraphicsDataComposition treats this data set as unchanged.
                    If (v.Flags And GraphicsDataFlags.Hidden) <> GraphicsDataFlags.Hidden Then Return True
                Next
            End SyncLock

            Return False
        End Get
    End Property

    Public ReadOnly Property EventsEnabled As Boolean Implements IGraphicsData.EventsEnabled
        Get
            ' With no object, events are always enabled; otherwise they are disabled only while
            ' the object's flags include Hidden.
            Return (m_Object = Nothing) OrElse
                   ((m_Object.DataFlags And GraphicsDataFlags.Hidden) <> GraphicsDataFlags.Hidden)
        End Get
    End Property

    Public Function IsUpdating() As Boolean
        Return m_Updating > 0
    End Function

    Protected Sub RaiseTasks()
        If (m_Object <> Nothing) Then
            ' The task is the owning object, not this data set; without an object nothing is
            ' scheduled.
            Dim root As GraphicsCompositionRenderBase = DirectCast(m_Object.OwnerComposition.GetRootComposition(), GraphicsCompositionRenderBase)

            If (root <> Nothing) Then root.AddTask(m_Object)
        End If
    End Sub

    ''' <summary>
    ''' Returns full names, matching what GetItem expects.
    ''' </summary>
    Private Function GetNames() As String() Implements IGraphicsData.GetNames
        Dim ll As New List(Of String)

        SyncLock m_DataItems
            For Each i As IGraphicsDataItem In m_DataItems
                ll.Add(i.Name)
            Next
        End SyncLock

        Return ll.ToArray()
    End Function

End Class
