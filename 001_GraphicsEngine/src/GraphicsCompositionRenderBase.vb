' Holds an ordered array of graphics objects for one composition and drives their per-frame work.
' RenderObjects first runs queued tasks and then renders every object while the state is Render.
' BeginCompose, ComposeObjects and EndCompose compose the objects onto a render target and add the
' editor overlay. The invalidation state steps down from Render to Composition inside
' RenderObjects and from Composition to None in EndCompose. Every list change builds a new array
' and swaps it in under m_SyncRoot, so loops over a snapshot of m_Objects never see it change.
' Layer objects hold child compositions, so resizing, searching and removal recurse into them, and
' name lookups start at the root composition so names are checked across the whole tree.
Imports System.Text
Imports System.Xml
Imports System.Drawing

Public Class GraphicsCompositionRenderBase
    Inherits GraphicsCompositionBase

#Region "Member Variables"
    ''' <summary>
    ''' Draw order: index 0 is the back and the last element is the front. MoveToBack inserts at 0,
    ''' MoveToFront appends, and HitTest walks from the end so the front-most object wins.
    ''' </summary>
    Protected m_Objects() As GraphicsObject = {}

    Public Event ObjectPropertyChanged(sender As Object, e As GraphicsObjectEventArgs)

#Region "Composition Rendering"
    ''' <summary>
    ''' Starts at Render so the first RenderObjects call renders every object.
    ''' </summary>
    Protected m_Invalidated As InvalidatedType = InvalidatedType.Render

    Private m_Editor As GraphicsEditor

    Public Sub Invalidate()
        m_Invalidated = InvalidatedType.Render
    End Sub
#End Region

    ''' <summary>
    ''' Scales every object in this composition, and through layers every nested composition, by
    ''' ratio. Example: ratio 0.5 turns bounds X 100, Width 200 into X 50, Width 100, and a font
    ''' size of 24 into 12.
    ''' </summary>
    Protected Sub ResizeObjects(ratio As Single)
        Dim l() As GraphicsObject = m_Objects
        If l Is Nothing Then
            Return
        End If

        For Each o As GraphicsObject In l
            'Store original lock, so that we can ignore it when setting bounds
            Dim lStored As Boolean = o.Locked
            o.Locked = False

            ' GraphicsCubeF is a structure, so g is a copy; the scaled values only take effect
            ' through SetEditBounds.
            Dim g As GraphicsCubeF = o.GetEditBounds()
            g.X *= ratio
            g.Y *= ratio
            g.Width *= ratio
            g.Height *= ratio
            g.Depth *= ratio
            o.SetEditBounds(g)

            If TypeOf o Is RadiusObjectBase Then
                Dim r As RadiusObjectBase = CType(o, RadiusObjectBase)
                Dim r1 As GraphicsVector2 = r.Radius
                r1.X *= ratio
                r1.Y *= ratio
                r.Radius = r1
            End If

            If TypeOf o Is TextObjectBase Then
                Dim t As TextObjectBase = CType(o, TextObjectBase)
                t.FontSize *= ratio
            End If

            ' The layer's own composition scales its children with the same ratio, so objects at
            ' any nesting depth end up scaled once.
            If TypeOf o Is LayerObject Then
                Dim l1 As LayerObject = CType(o, LayerObject)
                l1.Composition.ResizeObjects(ratio)
            End If

            'Reset the lock since we already set the bounds
            o.Locked = lStored
        Next
    End Sub
#End Region

    Public Shared Property AllowDuplicateNames As Boolean
    Public Shared Property HideEditor As Boolean

    ''' <summary>
    ''' Null tasks and a task already waiting in the queue are ignored. RenderObjects holds the same
    ''' lock while it drains the queue, so callers on other threads block until that batch finishes.
    ''' </summary>
    Public Sub AddTask(o As IGraphicsTask)
        If o Is Nothing Then
            Return
        End If
        SyncLock m_PendingTasksLock
            If Not m_PendingTasks.Contains(o) Then
                m_PendingTasks.Enqueue(o)
            End If
        End SyncLock
    End Sub

    Public ReadOnly Property Invalidated As InvalidatedType
        Get
            Return Me.m_Invalidated
        End Get
    End Property

    Public ReadOnly Property Editor As GraphicsEditor
        Get
            Return Me.m_Editor
        End Get
    End Property

    Private Const ALPHATYPE As GraphicsAlphaType = GraphicsAlphaType.Premultiplied
    ''' <summary>
    ''' Every composition built this way gets its own editor bound to it.
    ''' </summary>
    Public Sub New(d As GraphicsDevice)
        MyBase.New(d)
        Me.m_Editor = New GraphicsEditor(Me)
    End Sub

    ''' <summary>
    ''' Shares the device of c. c becomes the parent only when it is a render composition, which is
    ''' the chain OnRemoved notifications travel up.
    ''' </summary>
    Public Sub New(c As GraphicsCompositionBase)
        Me.New(c.Device)
        If TypeOf c Is GraphicsCompositionRenderBase Then
            MyBase.m_Parent = c
        End If
    End Sub

#Region "Properties"
    Public ReadOnly Property Objects() As GraphicsObject()
        Get
            Return Me.m_Objects
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Works on a snapshot of the array and removes objects back to front. Each object is disposed
    ''' with its UI event suppressed, then the editor is cleared.
    ''' </summary>
    Public Overridable Sub Clear()
        Dim objects() As GraphicsObject = m_Objects
        If objects IsNot Nothing Then
            For index As Integer = objects.Length - 1 To 0 Step -1
                Remove(objects(index), False, True)
            Next
        End If
        If m_Editor IsNot Nothing Then
            Editor.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Searches from the root composition, not from this one, so results cover the whole tree. A
    ''' null or empty name returns every object.
    ''' </summary>
    Private Function FindAllObjects(szName As String) As GraphicsObject()
        Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
        Dim root As GraphicsCompositionBase = GetRootComposition()
        If TypeOf root Is GraphicsCompositionRenderBase Then
            Dim c As GraphicsCompositionRenderBase = CType(root, GraphicsCompositionRenderBase)
            objects.AddRange(c.FindChildren(szName))
        End If

        Return objects.ToArray()
    End Function

    Public Function GetAllObjects() As GraphicsObject()
        Return FindAllObjects(Nothing)
    End Function

    ''' <summary>
    ''' Depth-first: a layer object is listed before its children, so when names repeat FindObject
    ''' returns the outer match first.
    ''' </summary>
    Private Function FindChildren(szName As String) As GraphicsObject()
        Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
        For Each o As GraphicsObject In m_Objects
            If String.IsNullOrEmpty(szName) OrElse (o.Name = szName) Then
                objects.Add(o)
            End If

            If TypeOf o Is LayerObject Then
                Dim l As LayerObject = CType(o, LayerObject)
                objects.AddRange(l.Composition.FindChildren(szName))
            End If
        Next
        Return objects.ToArray()
    End Function

    Public Function FindObject(szName As String) As GraphicsObject
        Dim objects() As GraphicsObject = FindAllObjects(szName)
        If objects IsNot Nothing AndAlso objects.Length <> 0 Then
            Return objects(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the position in this composition's own array. An object not found here also yields
    ''' 0, the same value as the back-most object.
    ''' </summary>
    Public Function GetObjectZIndex(o As GraphicsObject) As Integer
        For index As Integer = 0 To m_Objects.Length - 1
            If m_Objects(index) Is o Then
                Return index
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The comparison ignores case and covers the whole tree. excludeObject lets an object keep its
    ''' current name when checked against the others. AllowDuplicateNames makes the result True at
    ''' once.
    ''' </summary>
    Public Function CheckUniqueName(name As String, excludeObject As GraphicsObject) As Boolean
        If AllowDuplicateNames Then
            Return True
        End If
        Dim objects As GraphicsObject() = FindAllObjects(Nothing)
        If objects IsNot Nothing Then
            For Each o As GraphicsObject In objects
                If o IsNot excludeObject Then
                    If o.Name.ToLower = name.ToLower Then
                        Return False
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns one more than the largest numeric suffix among names that start with baseName,
    ''' ignoring case. Example: with Rect3 and rect7 present, baseName Rect gives 8, and Rectangle2
    ''' is ignored because angle2 does not parse. With no match the result is 1.
    ''' </summary>
    Private Function GetNextNumber(baseName As String) As Integer
        Dim value As Integer = 1
        If baseName IsNot Nothing Then
            baseName = baseName.ToLower
            Dim objects As GraphicsObject() = FindAllObjects(Nothing)
            If objects IsNot Nothing Then
                For Each it As GraphicsObject In objects
                    Dim szName As String = it.Name
                    If Not String.IsNullOrEmpty(szName) Then
                        If szName.ToLower.StartsWith(baseName) Then
                            szName = szName.Substring(baseName.Length)
                            If Not String.IsNullOrEmpty(szName) Then
                                Dim index As Integer = 0
                                If Integer.TryParse(szName, index) Then
                                    If index >= value Then
                                        value = index + 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Strips trailing digits from baseName, then tries the base plus a rising number until
    ''' CheckUniqueName accepts it. Example: Rect12 becomes base Rect, and if Rect8 is the highest
    ''' in use the first try is Rect9.
    ''' </summary>
    Public Function CreateUniqueName(baseName As String, excludeObject As GraphicsObject) As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim szNewBase As String = baseName
        For index As Integer = baseName.Length - 1 To 0 Step -1
            If Char.IsNumber(baseName(index)) Then
                sb.Insert(0, baseName(index))
            Else
                szNewBase = baseName.Substring(0, index + 1)
                Exit For
            End If
        Next

        Dim nextValue As Integer = GetNextNumber(szNewBase)
        Do
            Dim szNewName As String = szNewBase + CStr(nextValue)
            If CheckUniqueName(szNewName, excludeObject) Then
                Return szNewName
            End If
            nextValue += 1
        Loop
    End Function

    ''' <summary>
    ''' Render is sticky: once set, a lower request such as Composition cannot replace it until
    ''' RenderObjects consumes it. The object returned by GetOwner, when there is one, is
    ''' invalidated for rendering as well.
    ''' </summary>
    Public Sub OnInvalidated(t As InvalidatedType)
        If m_Invalidated <> InvalidatedType.Render Then
            m_Invalidated = t
        End If
        Dim o As GraphicsObject = GetOwner()
        If o <> Nothing Then
            o.Invalidate(InvalidatedType.Render)
        End If
    End Sub
#End Region

#Region "Composition Rendering"
    ''' <summary>
    ''' m_SyncRoot guards the object array during render, compose and edits. m_PendingTasksLock
    ''' guards only the task queue, so queuing a task does not wait for objects to render.
    ''' </summary>
    Private m_SyncRoot As Object = New Object
    Private m_PendingTasksLock As Object = New Object
    Private m_PendingTasks As Queue(Of IGraphicsTask) = New Queue(Of IGraphicsTask)

    Public Sub BeginCompose(rt As GraphicsRenderTarget)
        m_Context.BeginCompose(rt)
    End Sub

    ''' <summary>
    ''' Composes the editor overlay into the context before the context is closed, unless HideEditor
    ''' is set. A Composition state drops to None here, while a Render state is left for
    ''' RenderObjects.
    ''' </summary>
    Public Sub EndCompose()
        If (Not HideEditor) And (m_Editor IsNot Nothing) Then
            m_Editor.Compose(m_Context)
        End If
        m_Context.EndCompose()
        If (m_Invalidated = InvalidatedType.Composition) Then
            m_Invalidated = InvalidatedType.None
        End If
    End Sub

    Public Sub ComposeObjects()
        SyncLock m_SyncRoot
            For Each it As GraphicsObject In m_objects
                ComposeObject(it)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Objects with zero or negative opacity are skipped. Errors thrown while composing are
    ''' discarded, so one failing object does not stop the rest.
    ''' </summary>
    Public Sub ComposeObject(o As GraphicsObject)
        SyncLock m_SyncRoot
            If o.Opacity > 0 Then
                Try
                    o.Compose(m_Context)
                Catch
                End Try
            End If
        End SyncLock
    End Sub
#End Region

    ''' <summary>
    ''' Pending tasks run first. Objects then render only when the state is Render, and the state is
    ''' lowered to Composition beforehand, so an invalidation raised during rendering sets it back
    ''' to Render for the next call. The editor renders on every call.
    ''' </summary>
    Public Overridable Sub RenderObjects()
        ' The count is read before locking as a cheap check; a task queued just after it is picked
        ' up on a later call.
        If (m_PendingTasks.Count > 0) Then
            SyncLock m_PendingTasksLock
                'Switch queues because m_PendingTasks is public, and we don't want to be adding to a queue while we iterate over it
                Dim q As Queue(Of IGraphicsTask) = m_PendingTasks
                m_PendingTasks = New Queue(Of IGraphicsTask)
                'Process the current tasks
                While q.Count > 0
                    Dim t As IGraphicsTask = q.Dequeue
                    Try
                        t.Process()
                    Catch ex As Exception
                        GraphicsLogging.WriteError(ex, "ProcessTasks")
                    End Try
                End While
            End SyncLock
        End If

        If (m_Invalidated = InvalidatedType.Render) Then
            m_Invalidated = InvalidatedType.Composition
            SyncLock m_SyncRoot
                For Each o As GraphicsObject In m_Objects
                    Try
                        ' A failing object is logged under its name and skipped, so the others
                        ' still render.
                        o.Render(m_Context)
                    Catch ex As Exception
                        GraphicsLogging.WriteError(ex, o.Name + ".Render")
                    End Try
                Next
            End SyncLock
        End If

        If m_Editor IsNot Nothing Then
            m_Editor.Render(m_Context)
        End If
    End Sub

    Public Sub Add(o As GraphicsObject, skipEvents As Boolean)
        AddInternal(-1, o, skipEvents)
    End Sub

    Public Sub Insert(index As Integer, o As GraphicsObject, skipEvents As Boolean)
        AddInternal(index, o, skipEvents)
    End Sub

    ''' <summary>
    ''' The object must already be bound to this composition, which is why MoveTo re-creates it for
    ''' the target. A negative index appends and an index past the end is clamped to the end. An
    ''' object already present stays where it is and raises no event.
    ''' </summary>
    Protected Sub AddInternal(index As Integer, o As GraphicsObject, skipEvents As Boolean)
        If o.OwnerComposition IsNot Me Then
            Throw New GraphicsException("Object does not belong to this composition")
        End If
        SyncLock m_SyncRoot
            Dim l As List(Of GraphicsObject) = New List(Of GraphicsObject)
            l.AddRange(m_Objects)
            If Not l.Contains(o) Then
                If index >= 0 Then
                    If index > l.Count Then
                        index = l.Count
                    End If
                    l.Insert(index, o)
                Else
                    l.Add(o)
                End If
                ' Replacing the array rather than editing it leaves any snapshot taken by HitTest
                ' or Clear unchanged.
                m_Objects = l.ToArray
                If TypeOf o Is LayerObject Then
                    Dim lo As LayerObject = CType(o, LayerObject)
                    ' The layer is now part of the tree, so any of its children whose names clash
                    ' with an object elsewhere are renamed.
                    lo.Composition.CheckUniqueNames()
                End If
                OnInvalidated(InvalidatedType.Render)
                If Not skipEvents Then
                    m_Device.GetUserInterface.OnObjectsChanged()
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' When two objects share a name, the first one visited is renamed, after which the second no
    ''' longer clashes.
    ''' </summary>
    Public Sub CheckUniqueNames()
        For Each o As GraphicsObject In m_Objects
            If Not CheckUniqueName(o.Name, o) Then
                o.Name = CreateUniqueName(o.Name, o)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The index is clamped to the array: with three objects, -2 moves o to the back (0) and 5 to
    ''' the front (2). Objects not in this composition are ignored.
    ''' </summary>
    Public Sub SetObjectZIndex(o As GraphicsObject, index As Integer)
        SyncLock m_SyncRoot
            Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
            objects.AddRange(m_Objects)
            If objects.Contains(o) Then
                If index < 0 Then
                    index = 0
                End If
                If index >= objects.Count Then
                    index = objects.Count - 1
                End If
                objects.Remove(o)
                objects.Insert(index, o)
                m_Objects = objects.ToArray
                OnInvalidated(InvalidatedType.Composition)
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Swaps o with the object just behind it. At index 0 nothing moves, but invalidation and the
    ''' UI event still fire.
    ''' </summary>
    Public Sub MoveBack(o As GraphicsObject)
        SyncLock m_SyncRoot
            Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
            objects.AddRange(m_Objects)
            If objects.Contains(o) Then
                For i = 0 To objects.Count - 1
                    If objects(i) Is o Then
                        If i <= 0 Then
                            Exit For
                        End If
                        objects.Remove(o)
                        objects.Insert(i - 1, o)
                        Exit For
                    End If
                Next
                m_Objects = objects.ToArray
                OnInvalidated(InvalidatedType.Composition)
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
        End SyncLock
    End Sub

    Public Sub MoveToBack(o As GraphicsObject)
        SyncLock m_SyncRoot
            Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
            objects.AddRange(m_Objects)
            If objects.Contains(o) Then
                objects.Remove(o)
                objects.Insert(0, o)
                m_Objects = objects.ToArray
                OnInvalidated(InvalidatedType.Composition)
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
        End SyncLock
    End Sub

    Public Sub MoveToFront(o As GraphicsObject)
        SyncLock m_SyncRoot
            Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
            objects.AddRange(m_Objects)
            If objects.Contains(o) Then
                objects.Remove(o)
                objects.Add(o)
                m_Objects = objects.ToArray
                OnInvalidated(InvalidatedType.Composition)
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Mirrors MoveBack toward the front. The last object stays put but still raises the event.
    ''' </summary>
    Public Sub MoveForward(o As GraphicsObject)
        SyncLock m_SyncRoot
            Dim objects As List(Of GraphicsObject) = New List(Of GraphicsObject)
            objects.AddRange(m_Objects)
            If objects.Contains(o) Then
                For i = 0 To objects.Count - 1
                    If objects(i) Is o Then
                        If i >= (objects.Count - 1) Then
                            Exit For
                        End If
                        objects.Remove(o)
                        objects.Insert(i + 1, o)
                        Exit For
                    End If
                Next
                m_Objects = objects.ToArray
                OnInvalidated(InvalidatedType.Composition)
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Objects are bound to their composition, so src is serialised with all its data, removed and
    ''' disposed, then rebuilt from the XML inside dst. The returned instance replaces src; the old
    ''' reference is disposed and must not be used afterwards.
    ''' </summary>
    Public Function MoveTo(src As GraphicsObject, dst As GraphicsCompositionRenderBase, dstIndex As Integer) As GraphicsObject
        Dim xd As XmlDocument = New XmlDocument
        Dim n As XmlNode = src.ToXML(xd, GraphicsXMLFlags.IncludeAll)
        Remove(src, False, False)
        src = GraphicsXML.CreateByName(n.Name, dst)
        src.FromXML(n, Nothing)
        dst.Insert(dstIndex, src, False)
        Dim c As GraphicsComposition = GetRootComposition()
        If c <> Nothing Then
            c.UpdateContinuousTimeline()
        End If
        Return src
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            If m_Objects IsNot Nothing Then
                Return m_objects.Length
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Indexes the live array, so an index outside 0 to Count - 1 throws.
    ''' </summary>
    Public ReadOnly Property Item(index As Integer) As GraphicsObject
        Get
            Return m_Objects(index)
        End Get
    End Property

    ''' <summary>
    ''' Forwards a child's invalidation type to OnInvalidated, which keeps the rule that Render
    ''' wins.
    ''' </summary>
    Friend Sub ObjectInvalidated(sender As Object, e As InvalidatedEventArgs)
        OnInvalidated(e.Type)
    End Sub

    ''' <summary>
    ''' Re-raised with this composition as sender; the changed object travels inside the event args.
    ''' </summary>
    Friend Sub OnObjectPropertyChanged(sender As Object, e As GraphicsPropertyEventArgs)
        RaiseEvent ObjectPropertyChanged(Me, New GraphicsObjectEventArgs(CType(sender, GraphicsObject), e))
    End Sub

    ''' <summary>
    ''' Checks from the last element down, so the front-most object under p wins. Returns Nothing on
    ''' a miss.
    ''' </summary>
    Public Function HitTest(p As GraphicsVector2) As GraphicsObject
        Dim objects() As GraphicsObject = m_Objects
        If objects IsNot Nothing Then
            For index As Integer = objects.Length - 1 To 0 Step -1
                Dim item As GraphicsObject = objects(index)
                If item.HitTest(p) Then
                    Return item
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Layer contents are removed first, each with the same dispose and event flags. That loop runs
    ''' over a snapshot because Remove replaces the array. OnRemoved, disposal and the re-render
    ''' still happen when o was not in this composition.
    ''' </summary>
    Public Sub Remove(o As GraphicsObject, skipDispose As Boolean, skipEvents As Boolean)
        SyncLock m_SyncRoot
            If m_Editor IsNot Nothing Then
                m_Editor.UnselectObject(o)
            End If
            If (o <> Nothing) AndAlso TypeOf o Is LayerObject Then
                Dim l As LayerObject = CType(o, LayerObject)
                Dim objects() As GraphicsObject = l.Composition.Objects
                If objects IsNot Nothing Then
                    For Each it As GraphicsObject In objects
                        l.Composition.Remove(it, skipDispose, skipEvents)
                    Next
                End If
            End If

            Dim l1 As List(Of GraphicsObject) = New List(Of GraphicsObject)
            l1.AddRange(m_Objects)
            If l1.Contains(o) Then
                l1.Remove(o)
            End If
            m_Objects = l1.ToArray

            OnRemoved(o)

            If (Not skipDispose) AndAlso (o <> Nothing) Then
                o.Dispose()
            End If
            If Not skipEvents Then
                m_Device.GetUserInterface.OnObjectsChanged()
            End If
            OnInvalidated(InvalidatedType.Render)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Passes the notice up through m_Parent until a composition without a parent is reached;
    ''' subclasses can override this to act on it.
    ''' </summary>
    Protected Overridable Sub OnRemoved(o As GraphicsObject)
        Dim c As GraphicsCompositionRenderBase = m_Parent
        If c <> Nothing Then
            c.OnRemoved(o)
        End If
    End Sub

    ''' <summary>
    ''' The target matches the composition's size and the device quality and always uses
    ''' premultiplied alpha; only the pixel format varies.
    ''' </summary>
    Public Function CreateRenderTarget(fmt As GraphicsPixelFormat) As GraphicsRenderTarget
        Dim p As New GraphicsRenderTargetProperties
        p.Size = m_Size
        p.Quality = m_Device.Quality
        p.AlphaType = ALPHATYPE
        p.PixelFormat = fmt
        Return m_Context.CreateRenderTarget(p)
    End Function

    ''' <summary>
    ''' The editor is disposed first, so the later Clear skips Editor.Clear. Clear then disposes
    ''' every remaining object.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        m_Parent = Nothing
        If m_Editor IsNot Nothing Then
            m_Editor.Dispose()
            m_Editor = Nothing
        End If
        MyBase.DisposeInternal()
        Clear()
    End Sub

    ''' <summary>
    ''' Objects whose IsExportable is False are left out. Each node is created in c's owner
    ''' document.
    ''' </summary>
    Public Overridable Sub ExportObjects(c As XmlNode)
        If m_objects IsNot Nothing Then
            For Each o As GraphicsObject In m_objects
                If o.IsExportable Then
                    Dim n As XmlNode = o.ToXML(c.OwnerDocument)
                    c.AppendChild(n)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces the current contents, removing and disposing existing objects first. Element names
    ''' that CreateByName cannot map are skipped, and AddObject decides which created items join the
    ''' list.
    ''' </summary>
    Public Sub ImportObjects(n As XmlNode)
        Clear()
        For Each n1 As XmlNode In n.ChildNodes
            Dim o As GraphicsProperties = GraphicsXML.CreateByName(n1.Name, Me)
            If o <> Nothing Then
                o.FromXML(n1, Nothing)
                AddObject(o)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only GraphicsObject instances are added, with UI events raised; other property types are
    ''' dropped unless a subclass overrides this.
    ''' </summary>
    Protected Overridable Sub AddObject(o As GraphicsProperties)
        If TypeOf o Is GraphicsObject Then
            Add(CType(o, GraphicsObject), False)
        End If
    End Sub

    ''' <summary>
    ''' Returns a new object bound to this composition but not added to it, so the caller decides
    ''' where to Insert it. It uses the default XML flags, whereas MoveTo asks for IncludeAll.
    ''' </summary>
    Public Function CopyObject(src As GraphicsObject) As GraphicsObject
        Dim x As XmlDocument = New XmlDocument
        Dim n As XmlNode = src.ToXML(x)
        Dim o As GraphicsObject = GraphicsXML.CreateByName(n.Name, Me)
        o.FromXML(n, Nothing)
        Return o
    End Function

    ''' <summary>
    ''' Child objects are appended as child elements of the node the base class produced.
    ''' </summary>
    Public Overrides Function ToXML(x As XmlDocument, Optional flags As GraphicsXMLFlags = GraphicsXMLFlags.None) As XmlNode
        Dim n As XmlNode = MyBase.ToXML(x, flags)
        ExportObjects(n)
        Return n
    End Function

    Protected m_Data As GraphicsDataComposition

    Public Function GetData() As IGraphicsData
        Return m_Data
    End Function

#Region "Alignment"
    ''' <summary>
    ''' Moves the rectangle along one axis to the composition's edge or centre and leaves the other
    ''' axis untouched. Example: with composition width 1920 and rectangle width 200, Center gives X
    ''' = round(1720 / 2) = 860 and Right gives 1720.
    ''' </summary>
    Public Function Align(a As GraphicsAlign, r As GraphicsRectangleF) As GraphicsRectangleF
        Dim r1 As GraphicsRectangleF = r
        Dim s As GraphicsSize = Size
        Select Case a
            Case GraphicsAlign.Left : r1.X = 0 : Exit Select
            Case GraphicsAlign.Center : r1.X = CSng(Math.Round(CSng(s.Width - r.Width) / 2)) : Exit Select
            Case GraphicsAlign.Right : r1.X = (CSng(s.Width - r.Width)) : Exit Select
            Case GraphicsAlign.Top : r1.Y = 0 : Exit Select
            Case GraphicsAlign.Middle : r1.Y = CSng(Math.Round(CSng(s.Height - r.Height) / 2)) : Exit Select
            Case GraphicsAlign.Bottom : r1.Y = (CSng(s.Height - r.Height)) : Exit Select
        End Select
        Return r1
    End Function
#End Region

End Class
