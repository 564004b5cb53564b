' Scrolls a stream of graphics objects across the ticker's area, driven by the composition clock's
' FrameTick events. Incoming data is turned into objects from a template: a text template is split
' into text pieces, and any other template is cloned with data applied. These objects wait in
' m_Queue; on each Tick they move into the inner layer m_CompositionRender while the visible
' content is no longer than the screen, and then every active object moves by Speed in the chosen
' direction. Objects that leave the area go back into the queue in Replace mode, so the content
' loops, and are dropped in Add mode. m_Queue also serves as the lock for queue changes, and the
' clock handlers hold m_Lock around Tick and restarts.
Imports System.IO

<GraphicsXMLAttribute("Ticker", True)> Public Class TickerObject
    Inherits TextObjectBase
    Implements IGraphicsTicker
    Implements IGraphicsInterface
    Public Const SPEED_PROPERTY As String = "Speed"
    Public Const DIRECTION_PROPERTY As String = "Direction"
    ''' <summary>
    ''' Objects waiting to enter the ticker, in entry order; the instance is also the SyncLock
    ''' target for queue and layer changes.
    ''' </summary>
    Private m_Queue As New Queue(Of GraphicsObject)
    ''' <summary>
    ''' Limit on active plus queued objects; in Add mode, data arriving at or above this count
    ''' produces no new objects.
    ''' </summary>
    Public Const MAXIMUM_QUEUED As Integer = 50
    ''' <summary>
    ''' Maximum characters per text piece when text is split for horizontal directions.
    ''' </summary>
    Public Const MAX_TEXT_PER_OBJECT_X As Integer = 100
    Public Const MAX_TEXT_PER_OBJECT_Y As Integer = 500
    ''' <summary>
    ''' Its FrameTick drives Tick and its ClockRestart resets the ticker; DisposeInternal sets it to
    ''' Nothing, which unhooks the handlers and makes any handler still running skip its work.
    ''' </summary>
    Public Shadows WithEvents m_Clock As GraphicsClock
    ''' <summary>
    ''' The first visible Tick calls ResetTicker(False) once, so objects queued before that point
    ''' are reformatted for the current properties.
    ''' </summary>
    Private m_FirstTick As Boolean = True

    Public ReadOnly Property Composition() As GraphicsCompositionLayer
        Get
            Return m_CompositionRender
        End Get
    End Property
    Protected Overrides Function GetDefaultLockedValue() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Inner layer holding the objects currently on screen; GetLastPosition treats its last object
    ''' as the most recently added one.
    ''' </summary>
    Private m_CompositionRender As GraphicsCompositionLayer
    Public Const TYPE_PROPERTY As String = "Type"
    Public Const TEMPLATE_PROPERTY As String = "Template"

    ''' <summary>
    ''' Cached Template value; OnPropertyChanged compares it by reference to detect a real template
    ''' change.
    ''' </summary>
    Private m_Template As GraphicsObject = Nothing

    Public Property Template() As GraphicsObject
        Get
            Return CType(GetProperty(TEMPLATE_PROPERTY).Value, GraphicsObject)
        End Get
        Set(ByVal value As GraphicsObject)
            GetProperty(TEMPLATE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' For a text template, text comes from the data item named Name.Text (with a separator
    ''' appended) or, when data is Nothing, from the template's own text, and it is split into
    ''' several objects. For any other template, one clone is returned: stored data is applied first
    ''' and the incoming data second, so incoming values override stored ones.
    ''' </summary>
    Private Function CreateTemplate(ByVal data() As IGraphicsDataItem) As GraphicsObject()
        If TypeOf m_Template Is TextObject Then
            Dim szData As String = CType(m_Template, TextObject).Text
            If data IsNot Nothing Then
                szData = GetTextData(data)
            End If
            Return CreateObjectsFromText(szData)
        Else
            Dim ret As GraphicsObject = CType(m_Template.Clone, GraphicsObject)
            ApplyDataToLayer(ret, m_Data.GetItems())
            ApplyDataToLayer(ret, data)
            Return New GraphicsObject() {ret}
        End If
    End Function
    ''' <summary>
    ''' Vertical directions get one piece per line and horizontal directions get chunks of up to 100
    ''' characters; each piece is a clone of the template.
    ''' </summary>
    Private Function CreateObjectsFromText(ByVal szData As String) As GraphicsObject()
        Dim ret As New List(Of GraphicsObject)
        Dim ss() As String
        If TickerDirection = GraphicsTickerDirection.Bottom OrElse TickerDirection = GraphicsTickerDirection.Top Then
            ss = SplitTextVertical(szData)
        Else
            ss = SplitTextHorizontal(szData, MAX_TEXT_PER_OBJECT_X)
        End If
        For Each s As String In ss
            Dim t As TextObject = CType(m_Template.Clone(), TextObject)
            ' The ticker's properties are copied onto the clone before its text is assigned, so
            ' the piece's own text is the one that remains.
            FormatTextObject(t)
            t.Text = s
            ret.Add(t)
        Next
        Return ret.ToArray()
    End Function
    ''' <summary>
    ''' Each line becomes one piece. A blank line becomes a single space, so it still yields an
    ''' object. A trailing line break adds no extra piece, and empty input gives an empty array.
    ''' </summary>
    Private Function SplitTextVertical(ByVal s As String) As String()
        Dim ret As New List(Of String)
        Using sr As New StringReader(s)
            While True
                Dim szLine As String = sr.ReadLine()
                If szLine Is Nothing Then
                    Exit While
                End If
                If szLine = "" Then
                    ret.Add(" ")
                Else
                    ret.Add(szLine)
                End If
            End While
        End Using
        Return ret.ToArray
    End Function
    ''' <summary>
    ''' Breaks at the last space inside each window of maxLength characters, or cuts hard when there
    ''' is none. Example with maxLength 8 on "hello world foo": "hello wo" has its last space at 5,
    ''' giving "hello" and leaving " world foo"; next, " world f" gives " world"; the remainder "
    ''' foo" is added as is. With includeSpace True, each later piece keeps its leading space.
    ''' </summary>
    Private Function SplitTextHorizontal(ByVal s As String, ByVal maxLength As Integer, Optional ByVal includeSpace As Boolean = True) As String()
        Dim ret As New List(Of String)
        While s.Length > maxLength
            Dim szNew As String = s.Substring(0, maxLength)
            Dim lastspace As Integer = szNew.LastIndexOf(" ")
            ' A space at index 0 counts as no space; otherwise, with includeSpace True, s would
            ' never get shorter and the loop would not end.
            If lastspace > 0 Then
                szNew = s.Substring(0, lastspace)
                If includeSpace = False Then
                    s = s.Substring(lastspace + 1)
                Else
                    s = s.Substring(lastspace)
                End If
            Else
                s = s.Substring(maxLength)
            End If
            ret.Add(szNew)
        End While
        ret.Add(s)
        Return ret.ToArray()
    End Function
    Private Function GetTextData(ByVal data() As IGraphicsDataItem) As String
        Return GetTextData(Name & ".Text", data, True)
    End Function
    ''' <summary>
    ''' Returns the first item whose name matches exactly, or Nothing when data is Nothing or
    ''' nothing matches. With directionFormat set, a line break (vertical) or a space (horizontal)
    ''' is appended, so texts queued one after another in Add mode stay apart.
    ''' </summary>
    Private Function GetTextData(ByVal szName As String, ByVal data() As IGraphicsDataItem, ByVal directionFormat As Boolean) As String
        If data IsNot Nothing Then
            For Each itm As IGraphicsDataItem In data
                If itm.Name = szName Then
                    If directionFormat = False Then
                        Return itm.Value
                    End If
                    If TickerDirection = GraphicsTickerDirection.Bottom OrElse TickerDirection = GraphicsTickerDirection.Top Then
                        Return itm.Value & vbCrLf
                    Else
                        Return itm.Value & " "
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Only direct children of the layer are updated. Keys take the form Name.child.Text or
    ''' Name.child.Source; for ticker "T1" and child "Headline" the key is "T1.Headline.Text".
    ''' Children with no matching item keep their current values.
    ''' </summary>
    Private Sub ApplyDataToLayer(ByVal o As GraphicsObject, ByVal data() As IGraphicsDataItem)
        If data IsNot Nothing AndAlso TypeOf o Is LayerObject Then
            For Each t As GraphicsObject In CType(o, LayerObject).Composition.Objects
                If TypeOf t Is TextObject Then
                    Dim s As TextObject = CType(t, TextObject)
                    Dim szText As String = GetTextData(Name & "." & s.Name & ".Text", data, False)
                    If szText IsNot Nothing Then
                        s.Text = szText
                    End If
                ElseIf TypeOf t Is ImageObject Then
                    Dim i As ImageObject = CType(t, ImageObject)
                    Dim src As GraphicsBitmapSource = CType(i.Bitmap, GraphicsBitmapSource)
                    If src IsNot Nothing Then
                        For Each itm As IGraphicsDataItem In data
                            If itm.Name = Name & "." & i.Name & ".Source" Then
                                src.Source = itm.Value
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The check relies on the enum's numeric order: Bottom and any value above it get the vertical
    ''' layout. In the vertical layout the width is fixed to the ticker's and the height grows with
    ''' wrapped text. In the horizontal layout the height is fixed and the width grows with a single
    ''' line.
    ''' </summary>
    Private Sub FormatTextObject(ByVal t As TextObject)
        Dim td As GraphicsTickerDirection = TickerDirection
        ' The ticker's current properties are copied first, so the layout settings below take
        ' precedence over them.
        t.FromProperties(ToProperties())
        If td >= GraphicsTickerDirection.Bottom Then
            t.AutoSize = GraphicsAutoSize.Height
            t.WordWrapping = GraphicsWordWrapping.Wrap
            t.TextEffect = t.TextEffect And Not GraphicsTextEffect.SingleLine
            t.Width = Width
        Else
            t.AutoSize = GraphicsAutoSize.Width
            t.WordWrapping = GraphicsWordWrapping.NoWrap
            t.TextEffect = t.TextEffect Or GraphicsTextEffect.SingleLine
            t.Height = Height
        End If
    End Sub
    ''' <summary>
    ''' The ticker's surface comes from the inner layer's render target. It is rebuilt only when
    ''' missing or when its size differs from the layer's.
    ''' </summary>
    Protected Overrides Sub CreateSurface()
        If m_Surface Is Nothing OrElse m_Surface.Size <> m_CompositionRender.Size Then
            m_CompositionRender.UpdateRenderTarget(m_Surface)
        End If
    End Sub
    ''' <summary>
    ''' Properties are registered before anything reads them, and the layer is sized to the ticker.
    ''' The default template is a TextObject belonging to the inner layer. The data items and the
    ''' Text property are then derived from that template.
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(SPEED_PROPERTY, 1.0F)
        AddProperty(DIRECTION_PROPERTY, GraphicsTickerDirection.Left)
        AddProperty(TYPE_PROPERTY, GraphicsTickerType.Replace)
        m_Clock = m_Composition.GetClock()
        m_CompositionRender = New GraphicsCompositionLayer(c)
        m_CompositionRender.AlwaysCreateRenderTarget = True
        m_CompositionRender.SetOwner(Me)
        m_CompositionRender.Resize(New GraphicsSize(CInt(Width), CInt(Height)))
        m_Template = New TextObject(m_CompositionRender)
        AddProperty(TEMPLATE_PROPERTY, m_Template)
        UpdateDataItems()
        UpdateTextPropertyFromTemplate()
    End Sub

    ''' <summary>
    ''' Rebuilds the data items from the template. A text template gives one Text item. A layer
    ''' template gives one Name.Text item per text child and one Name.Source item per image child
    ''' that has a bitmap source. Each record registers this ticker as an interface.
    ''' </summary>
    Private Sub UpdateDataItems()
        m_Data.Clear()
        If m_Template IsNot Nothing Then
            If TypeOf m_Template Is TextObject Then
                Dim t As TextObject = CType(m_Template, TextObject)
                Dim record As GraphicsDataItemImpl = CType(m_Data.Add(TEXT_PROPERTY, GraphicsDataType.Text, Me, Nothing, t.Text), GraphicsDataItemImpl)
                record.AddInterface(Me)
            ElseIf TypeOf m_Template Is LayerObject Then
                For Each o As GraphicsObject In CType(m_Template, LayerObject).Composition.Objects
                    If TypeOf o Is TextObject Then
                        Dim t As TextObject = CType(o, TextObject)
                        Dim record As GraphicsDataItemImpl = CType(m_Data.Add(t.Name & ".Text", GraphicsDataType.Text, t, Nothing, t.Text), GraphicsDataItemImpl)
                        record.AddInterface(Me)
                    ElseIf TypeOf o Is ImageObject Then
                        Dim i As ImageObject = CType(o, ImageObject)
                        Dim src As GraphicsBitmapSource = CType(i.Bitmap, GraphicsBitmapSource)
                        If src IsNot Nothing Then
                            Dim record As GraphicsDataItemImpl = CType(m_Data.Add(i.Name & ".Source", GraphicsDataType.Image, Nothing, Nothing, src.Source), GraphicsDataItemImpl)
                            record.AddInterface(Me)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only text templates feed the Text property; the value is then marked as the default.
    ''' </summary>
    Private Sub UpdateTextPropertyFromTemplate()
        If m_Template IsNot Nothing AndAlso TypeOf (m_Template) Is TextObject Then
            Dim c As TextObject = CType(m_Template, TextObject)
            Dim p As GraphicsProperty = GetProperty(TEXT_PROPERTY)
            p.SetValue(c.Text, Nothing, True)
            p.SetAsDefault()
        End If
    End Sub
    ''' <summary>
    ''' Reverse of UpdateTextPropertyFromTemplate: copies the Text property into a text template.
    ''' </summary>
    Private Sub UpdateTemplateFromTextProperty()
        If m_Template IsNot Nothing AndAlso TypeOf (m_Template) Is TextObject Then
            Dim c As TextObject = CType(m_Template, TextObject)
            Dim p As GraphicsProperty = GetProperty(TEXT_PROPERTY)
            c.Text = CType(p.Value, String)

        End If
    End Sub
    ''' <summary>
    ''' Keeps the template showing the latest stored data. For a text template this is the Name.Text
    ''' item with its direction separator, or Nothing when that item is absent.
    ''' </summary>
    Private Sub UpdateTemplateFromCurrentData()
        If m_Template IsNot Nothing Then
            If TypeOf m_Template Is TextObject Then
                CType(m_Template, TextObject).Text = GetTextData(m_Data.GetItems)
            Else
                ApplyDataToLayer(m_Template, m_Data.GetItems())
            End If
        End If
    End Sub
    ''' <summary>
    ''' The template's objects belong to the inner layer's composition, not to the ticker's own.
    ''' </summary>
    Protected Overrides Function GetCompositionForProperty(ByVal p As GraphicsProperty) As GraphicsCompositionBase
        If p.Name = TEMPLATE_PROPERTY Then
            Return m_CompositionRender
        End If
        Return MyBase.GetCompositionForProperty(p)
    End Function
    Protected Overrides Sub OnProcessTextData(ByVal i() As IGraphicsDataItem)
        UpdateData(i)
    End Sub
    ''' <summary>
    ''' Add mode appends new objects only while the clock runs and fewer than MAXIMUM_QUEUED are
    ''' active or queued; otherwise the data makes no objects. Replace mode rebuilds all content. In
    ''' both modes the template and the Text property are refreshed afterwards.
    ''' </summary>
    Protected Sub UpdateData(ByVal itm() As IGraphicsDataItem)
        If TickerType = GraphicsTickerType.Add Then
            Dim len As Integer = GetActiveAndQueuedCount()
            ' The non-short-circuit And evaluates both conditions every time.
            If m_Clock.Running And len < MAXIMUM_QUEUED Then
                QueueObjects(CreateTemplate(itm))
            End If
        Else
            UpdateDataReplace(itm)
        End If
        UpdateTemplateFromCurrentData()
        UpdateTextPropertyFromTemplate()
    End Sub
    Private Function GetActiveAndQueuedCount() As Integer
        Return GetActiveCount() + GetQueuedCount()
    End Function
    Private Function GetQueuedCount() As Integer
        If m_Queue IsNot Nothing Then
            Return m_Queue.Count()
        End If
        Return 0
    End Function
    Private Function GetActiveCount() As Integer
        If m_CompositionRender IsNot Nothing Then
            Return m_CompositionRender.Count()
        End If
        Return 0
    End Function
    Private Function GetFirstObject() As GraphicsObject
        SyncLock m_Queue
            If m_CompositionRender IsNot Nothing AndAlso m_CompositionRender.Count > 0 Then
                Return m_CompositionRender.Objects()(0)
            ElseIf m_Queue.Count > 0 Then
                Return m_Queue.ToArray()(0)
            End If
        End SyncLock
        Return Nothing
    End Function
    ''' <summary>
    ''' Clears the active and queued objects; when the type is Replace, ResetTicker then refills the
    ''' queue from the template with itm.
    ''' </summary>
    Private Sub UpdateDataReplace(ByVal itm() As IGraphicsDataItem)
        ResetTicker(True, itm)
    End Sub
    ''' <summary>
    ''' The head of the queue is drawn once it is marked for render; Tick holds that object back
    ''' until this has happened. The inner layer is then drawn.
    ''' </summary>
    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        SyncLock m_Queue
            If m_Queue.Count > 0 Then
                Dim g As GraphicsObject = m_Queue.Peek()
                If g.Invalidated = InvalidatedType.Render Then
                    g.Render(ctx)
                End If
            End If
        End SyncLock
        If m_CompositionRender IsNot Nothing Then
            m_CompositionRender.Render()
        End If
    End Sub
    Public Property TickerSpeed() As Single
        Get
            Return GetPropertySingle(SPEED_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(SPEED_PROPERTY, value)
        End Set
    End Property
    Public Property TickerDirection() As GraphicsTickerDirection
        Get
            Return CType(GetProperty(DIRECTION_PROPERTY).Value, GraphicsTickerDirection)
        End Get
        Set(ByVal value As GraphicsTickerDirection)
            GetProperty(DIRECTION_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Sums the part of each active object not yet past the exit edge; entering objects count in
    ''' full. Example for Left: X=-30 with width 100 adds 70. For Right with a screen of 300: X=250
    ''' with width 100 adds 50. Objects entirely past the edge add nothing.
    ''' </summary>
    Private Function GetActiveLength(ByVal screenLength As Single) As Single
        Dim len As Single = 0
        Dim dir As GraphicsTickerDirection = TickerDirection
        Dim objs() As GraphicsObject = m_CompositionRender.Objects
        If objs IsNot Nothing Then
            Dim thislen As Single = 0
            For Each o As GraphicsObject In objs
                Select Case dir
                    Case GraphicsTickerDirection.Right
                        If o.X + o.Width <= screenLength Then
                            thislen = o.Width
                        Else
                            thislen = screenLength - o.X
                        End If
                    Case GraphicsTickerDirection.Top
                        If o.Y >= 0 Then
                            thislen = o.Height
                        Else
                            thislen = o.Y + o.Height
                        End If
                    Case GraphicsTickerDirection.Bottom
                        If o.Y + o.Height <= screenLength Then
                            thislen = o.Height
                        Else
                            thislen = screenLength - o.Y
                        End If
                    Case Else
                        If o.X >= 0 Then
                            thislen = o.Width
                        Else
                            thislen = o.X + o.Width
                        End If
                End Select
                If thislen > 0 Then
                    len += thislen
                End If
            Next
        End If
        Return len
    End Function
    ''' <summary>
    ''' The screen length is the ticker's height for vertical directions and its width otherwise.
    ''' </summary>
    Private Function GetScreenLength() As Single
        Return GetObjectLength(Me)
    End Function
    Private Function GetObjectLength(ByVal o As GraphicsObject) As Single
        If TickerDirection = GraphicsTickerDirection.Bottom OrElse TickerDirection = GraphicsTickerDirection.Top Then
            Return o.Height
        End If
        Return o.Width
    End Function
    ''' <summary>
    ''' Gives the trailing edge, the edge that leaves the screen last. For Left this is X+Width, for
    ''' Right X, for Top Y+Height and for Bottom Y.
    ''' </summary>
    Private Function GetObjectLastPosition(ByVal o As GraphicsObject) As Single
        Select Case TickerDirection
            Case GraphicsTickerDirection.Bottom
                Return o.Y
            Case GraphicsTickerDirection.Top
                Return o.Y + o.Height
            Case GraphicsTickerDirection.Right
                Return o.X
            Case Else
                Return o.X + o.Width
        End Select
    End Function
    ''' <summary>
    ''' Returns 0 when the layer is empty, and Tick treats that like a trailing edge on screen.
    ''' </summary>
    Private Function GetLastPosition() As Single
        Dim objs() As GraphicsObject = m_CompositionRender.Objects
        If objs IsNot Nothing AndAlso objs.Length <> 0 Then
            Return GetObjectLastPosition(objs(objs.Length - 1))
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Under the queue lock: reformats every queued and active text object for the current settings
    ''' and removes all active objects. With clearObjects True, the queue is emptied and its objects
    ''' disposed. Otherwise, the formerly active objects are requeued ahead of the queued ones in
    ''' their original order. In Replace mode an empty queue is then refilled from the template.
    ''' </summary>
    Protected Sub ResetTicker(ByVal clearObjects As Boolean, Optional ByVal data() As IGraphicsDataItem = Nothing)
        If m_CompositionRender IsNot Nothing Then
            SyncLock m_Queue
                Dim queued() As GraphicsObject = m_Queue.ToArray()
                Dim activesObjs() As GraphicsObject
                For Each q As GraphicsObject In queued
                    If TypeOf q Is TextObject Then
                        FormatTextObject(CType(q, TextObject))
                    End If
                Next
                activesObjs = m_CompositionRender.Objects()
                For Each a As GraphicsObject In activesObjs
                    If TypeOf a Is TextObject Then
                        FormatTextObject(CType(a, TextObject))
                    End If
                    If clearObjects = True Then
                        m_CompositionRender.Remove(a, False, True)
                    Else
                        m_CompositionRender.Remove(a, True, True)
                    End If
                Next
                If clearObjects Then
                    ' Only objects still in the queue are disposed here.
                    ClearQueue()
                Else
                    m_Queue.Clear()
                    For Each o As GraphicsObject In activesObjs
                        m_Queue.Enqueue(o)
                    Next
                    For Each o As GraphicsObject In queued
                        m_Queue.Enqueue(o)
                    Next
                End If
                If TickerType = GraphicsTickerType.Replace And m_Queue.Count = 0 Then
                    QueueObjects(CreateTemplate(data))
                End If
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Content is kept but moved back into the queue, so it re-enters from the start with the new
    ''' text formatting.
    ''' </summary>
    Protected Overrides Sub ResetText()
        MyBase.ResetText()
        ResetTicker(False)
    End Sub
    Private Function IsReplace() As Boolean
        Return m_CompositionRender IsNot Nothing AndAlso TickerType = GraphicsTickerType.Replace
    End Function
    Private Sub QueueObject(ByVal value As GraphicsObject)
        SyncLock m_Queue
            m_Queue.Enqueue(value)
        End SyncLock
    End Sub
    Private Sub QueueObjects(ByVal value() As GraphicsObject)
        SyncLock m_Queue
            For Each o As GraphicsObject In value
                m_Queue.Enqueue(o)
            Next
        End SyncLock
    End Sub
    ''' <summary>
    ''' Puts the object's leading edge at pos and its cross-axis coordinate at 0. Example for Left:
    ''' a previous object at X=200 with width 150 gives pos 350, so the new X is 350. For Right, pos
    ''' -50 gives X = -50 - Width.
    ''' </summary>
    Private Sub SetObjectPosition(ByVal o As GraphicsObject, ByVal pos As Single)
        Select Case TickerDirection
            Case GraphicsTickerDirection.Right
                o.X = pos - o.Width
                o.Y = 0
            Case GraphicsTickerDirection.Top
                o.Y = pos
                o.X = 0
            Case GraphicsTickerDirection.Bottom
                o.Y = pos - o.Height
                o.X = 0
            Case Else
                o.X = pos
                o.Y = 0
        End Select
    End Sub
    ''' <summary>
    ''' Places the object just outside the entry edge. For Left that is X=screenLength; for Right,
    ''' X=-Width.
    ''' </summary>
    Private Sub SetObjectPositionOffscreen(ByVal o As GraphicsObject, ByVal screenLength As Single)
        Select Case TickerDirection
            Case GraphicsTickerDirection.Right
                o.X = -o.Width
                o.Y = 0
            Case GraphicsTickerDirection.Top
                o.Y = screenLength
                o.X = 0
            Case GraphicsTickerDirection.Bottom
                o.Y = -o.Height
                o.X = 0
            Case Else
                o.X = screenLength
                o.Y = 0
        End Select
    End Sub
    ''' <summary>
    ''' An object is complete when it is entirely past the exit edge. Example for Left: X=-120 with
    ''' width 100 gives a trailing edge of -20, which is below 0, so it is complete.
    ''' </summary>
    Private Function IsObjectPositionCompleted(ByVal o As GraphicsObject, ByVal screenLength As Single) As Boolean

        Select Case TickerDirection
            Case GraphicsTickerDirection.Bottom
                If o.Y > screenLength Then
                    Return True
                End If
            Case GraphicsTickerDirection.Right
                If o.X > screenLength Then
                    Return True
                End If
            Case Else
                If GetObjectLastPosition(o) < 0.0F Then
                    Return True
                End If
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Does nothing while invisible. The fill loop adds queued objects while the active length is
    ''' at most the screen length. It stops when the queue is empty or when the head object still
    ''' needs rendering; in that case it invalidates so OnRender can draw it.
    ''' </summary>
    Protected Sub Tick()
        If Visible = False Then
            Return
        ElseIf m_FirstTick Then
            ResetTicker(False)
            m_FirstTick = False
        End If
        Dim screenLength As Single = GetScreenLength()
        Dim lenRendering As Single = GetActiveLength(screenLength)
        While lenRendering <= screenLength
            Dim g As GraphicsObject = Nothing
            SyncLock m_Queue
                If m_Queue.Count > 0 Then
                    g = m_Queue.Peek
                    If g.Invalidated = InvalidatedType.Render Then
                        Invalidate(InvalidatedType.Render)
                        Exit While
                    End If
                    g = m_Queue.Dequeue
                End If
            End SyncLock
            If g Is Nothing Then
                Exit While
            End If
            ' Each new object adds its full length, so the loop ends once the content reaches past
            ' the screen.
            lenRendering += GetObjectLength(g)
            Dim pos As Single = GetLastPosition()
            ' When the previous object's trailing edge lies on screen, or no object is active, the
            ' new object starts at the entry edge. Otherwise it is placed right behind the
            ' previous one. Example for Left with a 400-wide screen: a trailing edge at 300 gives
            ' X=400, while one at 450 gives X=450.
            If pos >= 0.0F And pos <= screenLength Then
                SetObjectPositionOffscreen(g, screenLength)
            Else
                SetObjectPosition(g, pos)
            End If
            m_CompositionRender.Add(g, True)
        End While
        ' Moves every active object by Speed for this tick, then handles completed objects. In
        ' Replace mode they are requeued at the tail so the content loops; in Add mode they are
        ' removed for good.
        Dim all() As GraphicsObject = m_CompositionRender.Objects
        If all.Length <> 0 Then
            Dim dir As GraphicsTickerDirection = TickerDirection
            If all IsNot Nothing Then
                For Each current As GraphicsObject In all
                    Select Case dir
                        Case GraphicsTickerDirection.Right
                            current.X += TickerSpeed
                        Case GraphicsTickerDirection.Top
                            current.Y -= TickerSpeed
                        Case GraphicsTickerDirection.Bottom
                            current.Y += TickerSpeed
                        Case Else
                            current.X -= TickerSpeed
                    End Select
                Next
                For Each a As GraphicsObject In all
                    If IsObjectPositionCompleted(a, screenLength) Then
                        If TickerType = GraphicsTickerType.Replace Then
                            m_CompositionRender.Remove(a, True, True)
                            SyncLock m_Queue
                                m_Queue.Enqueue(a)
                            End SyncLock
                        Else
                            m_CompositionRender.Remove(a, False, True)
                        End If
                    End If
                Next
            End If
            Invalidate(InvalidatedType.Render)
        End If
    End Sub

    ''' <summary>
    ''' Runs under m_Lock, so a tick never overlaps a restart or disposal.
    ''' </summary>
    Private Sub m_Clock_FrameTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clock.FrameTick
        SyncLock Me.m_Lock
            If m_Clock IsNot Nothing Then
                Tick()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' In Add mode, the active objects are first moved into the queue and then disposed along with
    ''' it, which empties the ticker. Replace mode clears the content and refills it from the
    ''' template.
    ''' </summary>
    Private Sub m_Clock_ClockRestart(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clock.ClockRestart
        SyncLock Me.m_Lock
            If m_Clock IsNot Nothing Then
                If IsReplace() = False Then
                    ResetTicker(False)
                    ClearQueue()
                Else
                    ResetTicker(True)
                End If
            End If
        End SyncLock
    End Sub

    Public Property TickerType() As GraphicsTickerType
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsTickerType)
        End Get
        Set(ByVal value As GraphicsTickerType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Interface-facing members that read and write the same properties as TickerType,
    ''' TickerDirection and TickerSpeed.
    ''' </summary>
    Public Property Type() As GraphicsTickerType Implements IGraphicsTicker.Type
        Get
            Return CType(GetProperty(TYPE_PROPERTY).Value, GraphicsTickerType)
        End Get
        Set(ByVal value As GraphicsTickerType)
            GetProperty(TYPE_PROPERTY).Value = value
        End Set
    End Property
    Public Property Direction() As GraphicsTickerDirection Implements IGraphicsTicker.Direction
        Get
            Return CType(GetProperty(DIRECTION_PROPERTY).Value, GraphicsTickerDirection)
        End Get
        Set(ByVal value As GraphicsTickerDirection)
            GetProperty(DIRECTION_PROPERTY).Value = value
        End Set
    End Property
    Public Property Speed() As Single Implements IGraphicsTicker.Speed
        Get
            Return GetPropertySingle(SPEED_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(SPEED_PROPERTY, value)
        End Set
    End Property
    ''' <summary>
    ''' After the base stores the text, it is copied into a text template and the content is
    ''' rebuilt. Rebuilt objects appear only in Replace mode. The Text property is then marked as
    ''' the default.
    ''' </summary>
    Protected Overrides Sub SetTextData(ByVal value As String)
        MyBase.SetTextData(value)
        UpdateTemplateFromTextProperty()
        UpdateDataReplace(Nothing)
        GetProperty(TEXT_PROPERTY).SetAsDefault()
    End Sub
    ''' <summary>
    ''' Direct text assignment has no effect here; text reaches the ticker through SetTextData.
    ''' </summary>
    Protected Overrides Sub SetText(ByVal value As String)
    End Sub
    ''' <summary>
    ''' A size change resizes the inner layer. A direction change clears the content, because
    ''' positions depend on the direction. A template changed by reference refreshes the Text
    ''' property and the data items, then clears the content. Switching to Replace rebuilds the
    ''' content. The base handler runs last in all cases.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim p As GraphicsProperty = e.Property
        If p.Name = DIMENSIONS_PROPERTY Then
            m_CompositionRender.Resize(New GraphicsSize(CInt(Width), CInt(Height)))
        ElseIf p.Name = DIRECTION_PROPERTY Then
            ResetTicker(True)
        ElseIf p.Name = TEMPLATE_PROPERTY Then
            If p.Value IsNot m_Template Then
                m_Template = CType(p.Value, GraphicsObject)
                UpdateTextPropertyFromTemplate()
                UpdateDataItems()
                ResetTicker(True)
            End If
        ElseIf p.Name = TYPE_PROPERTY Then
            If p.Value = GraphicsTickerType.Replace Then
                UpdateDataReplace(Nothing)
            End If
        End If
        MyBase.OnPropertyChanged(e)
    End Sub
    Protected Overrides Sub DisposeInternal()
        ' Cleared before the lock is taken; a FrameTick handler already waiting on the lock then
        ' sees Nothing and skips Tick.
        m_Clock = Nothing
        SyncLock m_Lock
            MyBase.DisposeInternal()
            If m_CompositionRender IsNot Nothing Then
                m_CompositionRender.Dispose()
                m_CompositionRender = Nothing
            End If
            If m_Queue IsNot Nothing Then
                ClearQueue()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Each dequeued object is disposed, so the queue owns its objects until they enter the layer.
    ''' </summary>
    Private Sub ClearQueue()
        SyncLock m_Queue
            While m_Queue.Count > 0
                m_Queue.Dequeue.Dispose()
            End While
        End SyncLock
    End Sub
End Class
