''' <summary>
''' Editing layer of one composition. Selection lives in reusable editor items, and every change is
''' grouped into undo entries on the root composition.
''' </summary>
Public Class GraphicsEditor
  Inherits GraphicsEditorBase

  ''' <summary>
  ''' Slots grow on demand and are never removed. A slot whose EditingObject is Nothing is free for
  ''' the next selection.
  ''' </summary>
  Private m_Items() As GraphicsEditorItem
  Private m_Drag As New GraphicsDrag
  Private m_CreateObject As String = "" 'object to create
  Private m_PendingObject As GraphicsObject
  Private m_PendingStart As GraphicsVector2
  Private m_PendingEnd As GraphicsVector2
  Private m_UI As GraphicsUserInterface
  Private m_WaitForRender As System.Threading.AutoResetEvent
  Private m_ClickedObject As GraphicsObject 'object clicked on

  'alignment support
  Private m_AlignmentDst() As GraphicsVector2 'alignment destination points
  ''' <summary>
  ''' Orders editor items by ascending ZIndex. An item without an editing object compares equal to
  ''' any other.
  ''' </summary>
  Private Class ZIndexComparer
    Implements IComparer(Of GraphicsEditorItem)

    Public Function Compare(x As GraphicsEditorItem, y As GraphicsEditorItem) As Integer Implements IComparer(Of GraphicsEditorItem).Compare
      If x.EditingObject = Nothing Or y.EditingObject = Nothing Then
        Return 0
      Else
        If x.EditingObject.ZIndex > y.EditingObject.ZIndex Then Return 1
        If x.EditingObject.ZIndex < y.EditingObject.ZIndex Then Return -1
        Return 0
      End If
    End Function
  End Class

  ''' <summary>
  ''' Shared by every editor instance. When False, dragged objects are not snapped to other objects'
  ''' points or the center.
  ''' </summary>
  Private Shared m_AlignLock As Boolean = True
  Public Shared Property AlignLock As Boolean
    Get
      Return m_AlignLock
    End Get
    Set(ByVal value As Boolean)
      m_AlignLock = value
    End Set
  End Property

  'this is the editor instance used by composition, note that there can be different editor instances other than this one
  Public Sub New(c As GraphicsCompositionRenderBase)
    MyBase.New(c)
    m_UI = c.Device.GetUserInterface()
  End Sub

  Public Sub Clear()
    UnselectAll()
    Me.m_PendingObject = Nothing
    Me.m_Drag.End()
  End Sub

  ''' <summary>
  ''' One undo history per document, so editors of nested compositions record into the same history.
  ''' </summary>
  Protected Function GetUndo() As GraphicsEditorUndo
    'per document instance
    Return CType(Me.m_Composition.GetRootComposition(), GraphicsComposition).Undo
  End Function

  Public Sub Invalidate()
    'this triggers compose and render
    Me.m_Composition.OnInvalidated(InvalidatedType.Render)
  End Sub

#Region "Selection"
  ''' <summary>
  ''' Selecting an object that is already selected is ignored, so an object never occupies two
  ''' slots.
  ''' </summary>
  Public Sub SelectObject(obj As GraphicsObject)
    If IsSelected(obj) Then Exit Sub

    GetFreeEditor().EditingObject = obj 'select

    Invalidate()

    Dim layer As LayerObject = Me.m_Composition.GetOwner()
  End Sub

  ''' <summary>
  ''' The slot is only emptied, not removed, so GetFreeEditor can reuse it.
  ''' </summary>
  Public Sub UnselectObject(o As GraphicsObject)
    Dim editor = GetEditorByObject(o)
    If editor IsNot Nothing Then
      editor.EditingObject = Nothing
    End If
    Me.Invalidate()
  End Sub

  ''' <summary>
  ''' Copy runs first, while the objects are still selected. Delete then unselects them.
  ''' </summary>
  Public Sub Cut()
    Copy()
    Delete()
  End Sub

  ''' <summary>
  ''' An empty selection still replaces the clipboard, with zero items, which Paste ignores.
  ''' </summary>
  Public Sub Copy()
    Using clip As New GraphicsClipboard()
      clip.Type = GraphicsClipboardType.Objects

      Dim xml As New Xml.XmlDocument

      'selected objects
      For Each ob In GetSelectedObjects()
        Dim node = ob.ToXML(xml, GraphicsXMLFlags.IncludeAll)
        Dim item As New GraphicsClipboardItem
        item.Value = node.OuterXml
        clip.Items.Add(item)
      Next

      'set to clipboard
      clip.ToClipboard(m_UI)
    End Using
  End Sub

  Public Sub Paste()
    Using clip = GraphicsClipboard.FromClipboard(m_UI)
      If clip.Type = GraphicsClipboardType.Objects AndAlso clip.Items.Count > 0 Then
        Dim objs As New List(Of GraphicsObject)
        Dim undo = Me.GetUndo()

        ' All pasted objects form one undo entry, so a single undo removes the whole paste.
        undo.Begin("Paste")

        'go through each clipboard item
        For i = 0 To clip.Items.Count - 1
          Dim item As GraphicsClipboardItem = CType(clip.Items.Item(i), GraphicsClipboardItem)

          'get xml
          Dim doc As New Xml.XmlDocument
          doc.LoadXml(item.Value)

          'get xml root
          Dim node As Xml.XmlNode = doc.DocumentElement()

          'get composition (base work on non root composition)
          Dim src = Me.m_Composition
          ' Layers may only live in the root composition. A layer item hands the whole paste to
          ' the root editor, and this editor stops.
          Dim dst = CType(src.GetRootComposition(), GraphicsCompositionRenderBase)

          'verify layer cannot be pasted except in root
          If node.Name = GraphicsXMLAttribute.GetAttribute(GetType(LayerObject)).TypeName AndAlso dst IsNot src Then
            undo.Commit(False)
            'paste object in root composition
            dst.Editor.Paste()
            Return
          End If

          'get object
          Dim obj = CType(GraphicsXML.CreateByName(node.Name, src), GraphicsObject)

          ' Unknown element names yield Nothing and are skipped.
          If obj <> Nothing Then
            'restore from xml
            obj.FromXML(node, Nothing, Nothing)

            'add to composition
            src.Add(obj, True)

            'add to list
            objs.Add(obj)

            'add to undo
            undo.Add(obj, GraphicsEditorChangeType.AddObject)
          End If
        Next

        undo.Commit(False)

        'update selected objects
        If objs.Count > 0 Then
          ' The selection is replaced only when at least one object was created; otherwise it
          ' stays as before.
          UnselectAll()
          For Each obj In objs
            SelectObject(obj)
          Next

          'basically refreshes property grid
          Me.m_UI.OnObjectsChanged()
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' A non-empty type name switches to create mode. An empty one returns to select mode without
  ''' touching the selection.
  ''' </summary>
  Public Property CreateObject As String
    Get
      Return m_CreateObject
    End Get
    Set(ByVal value As String)
      m_CreateObject = value
      If Not String.IsNullOrEmpty(m_CreateObject) Then
        'can no longer select anything
        UnselectAll()
      End If
    End Set
  End Property

  Public Sub UnselectAll(Optional excludeObject As GraphicsObject = Nothing) 'optionally all but specified object
    If m_Items Is Nothing OrElse m_Items.Length = 0 Then Exit Sub 'does not contain any editor items

    'if m_Items defined then one of these items is editing a selected object
    For Each e In m_Items
      ' With no excludeObject every slot is freed; otherwise the excluded object stays selected.
      If e.EditingObject IsNot excludeObject Or excludeObject = Nothing Then
        e.EditingObject = Nothing
      End If
    Next

    Dim layer As LayerObject = Me.m_Composition.GetOwner()

    Invalidate()
  End Sub

  'selection mode when not creating object
  Private Function IsSelectMode() As Boolean
    Return String.IsNullOrEmpty(m_CreateObject)
  End Function

  ''' <summary>
  ''' Only the first selected object in text editing receives the key. Every other key, handled or
  ''' not, returns True.
  ''' </summary>
  Public Function KeyPress(key As Char) As Boolean 'returns if true then user control should not process key
    Dim items = GetSelectedItems()

    Dim hasEditingObject As Boolean = False

    If items IsNot Nothing Then
      'some selected object is already in editing mode
      For Each e In items
        If e.EditingObject.Editing AndAlso e.EditingObject.InputSupport() Then
          e.EditingObject.KeyPress(key)
          Return False
        End If
      Next
    End If

    'clipboard support
    Select Case key
      ' ASCII control codes: 22 is Ctrl+V, 24 Ctrl+X, 25 Ctrl+Y, 26 Ctrl+Z and 3 Ctrl+C. 23 is
      ' taken without action.
      Case ChrW(22) 'paste (ctrl + v)
        Paste()
      Case ChrW(24) 'cut
        Cut()
      Case ChrW(25) 'redo
        GetUndo().Redo()
      Case ChrW(26) 'undo
        GetUndo().Undo()
      Case ChrW(3) 'copy
        Copy()
      Case ChrW(23)
      Case Else
        'anything else is allowed
    End Select

    Return True
  End Function

  Public Sub CommandPress(a As GraphicsCommandKey)
    Dim items = GetSelectedItems()
    If items Is Nothing OrElse items.Length = 0 Then Exit Sub 'no selected items

    ' An object in editing mode takes the command first, so arrows do not nudge while it edits.
    For Each e In items
      If e.EditingObject.Editing AndAlso e.EditingObject.InputSupport() Then
        e.EditingObject.CommandPress(a)
        Return
      End If
    Next

    Select Case a
      Case GraphicsCommandKey.Left, GraphicsCommandKey.Right, GraphicsCommandKey.Up, GraphicsCommandKey.Down 'nudge
        Dim undo = Me.GetUndo()

        ' One undo entry covers every selected object. Each press moves one unit, e.g. Left turns
        ' X 10 into 9.
        undo.Begin("Nudge")

        For Each e In items
          Dim prop = e.EditingObject.GetProperty("Location")
          Dim v = CType(prop.StaticValue, GraphicsVector)
          ' The undo entry is added before v is changed.
          undo.Add(e.EditingObject, "Location", v)

          Select Case a
            Case GraphicsCommandKey.Left
              v.X -= 1
            Case GraphicsCommandKey.Right
              v.X += 1
            Case GraphicsCommandKey.Up
              v.Y -= 1
            Case GraphicsCommandKey.Down
              v.Y += 1
            Case Else
              'no action, not reached
          End Select

          prop.Value = v
        Next

        undo.Commit(False)

      Case GraphicsCommandKey.Delete 'delete selected items
        Me.Delete()

    End Select
  End Sub

  Public Sub DoubleClick(v As GraphicsVector2)
    Dim items = GetSelectedItems()
    If items Is Nothing Then Exit Sub

    ' Toggles editing mode on every selected object that supports input.
    For Each e In items
      If e.EditingObject.InputSupport() Then
        If Not e.EditingObject.Editing Then
          e.EditingObject.BeginEdit(v)
        Else
          e.EditingObject.EndEdit()
        End If
      End If
    Next
  End Sub

  Public Sub Delete()
    ' Sorted by ascending ZIndex. Only the first item is checked for being a layer.
    Dim items = GetSelectedItemsSorted()
    If items Is Nothing OrElse items.Length = 0 Then Exit Sub 'nothing to delete

    'Do not allow empty composition
    If TypeOf Me.m_Composition Is GraphicsComposition AndAlso TypeOf items(0).EditingObject Is LayerObject Then
      Dim m = CType(Me.m_Composition, GraphicsComposition)
      ' Selected items are counted against all layers, so deleting 3 of 3 layers is refused and at
      ' least one layer remains.
      If items.Length >= m.LayerCount Then
        Me.m_UI.OnShowError("Document must have at least 1 Layer", "RemoveLayer")
        Return
      End If
      If Not m_UI.OnShowConfirmation("Delete " & items.Length & " layer(s)?") Then Return
    End If

    Dim undo = Me.GetUndo()
    undo.Begin("Delete")
    'delete the top most item first
    For i = items.Length - 1 To 0 Step -1
      ' Undo entries are added from the highest ZIndex down.
      undo.Add(items(i).EditingObject, GraphicsEditorChangeType.RemoveObject)
    Next
    undo.Commit(False)

    'UI updating
    Me.m_UI.BeginObjectsUpdating()
    ' EndObjectsUpdating runs in Finally, so the UI update ends even if a removal throws.
    Try
      For Each item In items
        Dim obj = item.EditingObject 'editing object is selected because item is selected
        If obj <> Nothing Then
          ' The slot is freed before removal, so a removed object is not left selected.
          UnselectObject(obj)
          'remove from composition
          Me.m_Composition.Remove(obj, False, False)
        End If
      Next
    Finally
      Me.m_UI.EndObjectsUpdating()
    End Try
  End Sub

  Public Function IsSelected(obj As GraphicsObject) As Boolean
    If m_Items IsNot Nothing Then
      For Each e In m_Items
        ' Compares references, not values.
        If obj Is e.EditingObject Then Return True
      Next
    End If
    Return False
  End Function

  Public Function LabelNotchHitTest(v As GraphicsVector2) As Boolean 'returns if true caller should not begin drag operation
    Dim items = GetSelectedItems()
    If items IsNot Nothing Then
      For Each e In items
        If e.LabelHitTest(v) Or e.NotchHitTest(v) Then Return True
      Next
    End If

    Return False
  End Function

  Public Sub ObjectClick(ob As GraphicsObject, shiftKey As Boolean, ctrlKey As Boolean)
    'select the object
    If Not shiftKey And Not ctrlKey Then
      ' A plain click on an already selected object keeps the group selected so the whole group
      ' can be dragged. ObjectClickUp narrows it on release.
      If Not IsSelected(ob) Then
        UnselectAll()
      End If
    End If
    ' Shift or Ctrl toggles the object in or out of the selection.
    If ctrlKey Or shiftKey Then
      If IsSelected(ob) Then
        UnselectObject(ob)
      Else
        SelectObject(ob)
      End If
    Else
      SelectObject(ob)
    End If

    m_ClickedObject = ob
  End Sub

  ''' <summary>
  ''' Leaves only ob selected.
  ''' </summary>
  Public Sub ObjectClickUp(ob As GraphicsObject)
    If IsSelected(ob) Then
      UnselectAll(ob)
    End If
  End Sub

  ''' <summary>
  ''' Returns True when the editor took the press. False lets the caller start a drag selection.
  ''' </summary>
  Public Function MouseDown(v As GraphicsVector2, shiftKey As Boolean, ctrlKey As Boolean) As Boolean
    'Called only from UI so compositions actual (NOT design position) is used

    If IsSelectMode() Then
      'do not allow movement if already moving object
      Dim items = GetSelectedItems()
      If items IsNot Nothing Then

        Dim ob As GraphicsObject = Nothing

        'hit test handles of selected items first, then see if a label was clicked
        For Each e In items
          ' Handles of selected items win over anything beneath them, and a label hit wins over
          ' the composition hit test.
          If e.MouseDown(v) Then Return True
          If e.LabelHitTest(v) Then
            'label was clicked on or overlapped
            ob = e.EditingObject 'clicked on object
            Exit For '(already in ob object view)
          End If
        Next

        If ob = Nothing Then
          ob = Me.m_Composition.HitTest(v) 'do not use this as object will be selected when label is clicked
        End If


        'hit test selected objects
        If ob <> Nothing Then
          'current composition object (not root composition)
          ObjectClick(ob, shiftKey, ctrlKey)

          'update selected items
          items = GetSelectedItems()
          ' Only one drag at a time. The Move entry captures Location of every selected object
          ' before it moves, and MouseMove moves exactly those pending objects. Alignment targets
          ' are taken once, here.
          If items IsNot Nothing AndAlso items.Length <> 0 AndAlso Not m_Drag.Dragging Then
            'begin drag of object at location v
            m_Drag.Begin(v, True) 'object dragging

            'begin undo
            Dim u = GetUndo()
            u.Begin("Move")
            'add each object
            For Each e In items
              u.Add(e.EditingObject, "Location")
            Next

            'keep track of original points
            Me.m_AlignmentDst = CreateAlignmentDstPoints(u.Pending.Objects)

            Return True
          End If
        Else
          ' A modified click on empty space keeps the selection and suppresses drag selection; a
          ' plain one clears it.
          If (shiftKey Or ctrlKey) = True Then
            Return True
          Else
            UnselectAll()
          End If
        End If
      End If
    Else
      'create mode
      If m_Drag.Dragging Then
        'not able to create new object
      Else
        'only create object if mouse is within composition
        If v.X < 0 Or v.Y < 0 Then Return False
        ' Creation starts only inside 0..Width-1 and 0..Height-1, e.g. at Width 800, x = 800 is
        ' rejected.
        If v.X >= Me.m_Composition.Width Or v.Y >= Me.m_Composition.Height Then Return False

        'create pending object
        m_Drag.Begin(v, False) 'not object drag
        ' The object starts as 1 by 1 at the press point, keeps its depth, and is added at once so
        ' it renders while the drag sizes it.
        m_PendingObject = CType(GraphicsXML.CreateByName(m_CreateObject, Me.m_Composition), GraphicsObject)
        m_PendingStart = New GraphicsVector2(v.X, v.Y)
        m_PendingEnd = m_PendingStart

        'set to box
        m_PendingObject.Location = New GraphicsVector(v.X, v.Y, 0)
        m_PendingObject.Dimensions = New GraphicsVector(1, 1, m_PendingObject.Depth)
        m_PendingObject.Create()

        'this will rerender
        Me.m_Composition.Add(m_PendingObject, False) 'from user

        'currently editing only one object at a time
        UnselectAll()

        'allow selection
        SelectObject(m_PendingObject)

        'create undo info
        CreateObjectUndo(m_PendingObject)

        ' The Create entry stays open here. MouseUp commits it or removes the object.
        Return True
      End If
    End If

    'no, user can begin drag selection if nothing was hit
    Return False
  End Function

  ''' <summary>
  ''' Opens an undo entry without committing it. The caller must finish with CommitUndo.
  ''' </summary>
  Private Sub CreateObjectUndo(o As GraphicsObject)
    'create undo
    Dim undo = Me.GetUndo()
    undo.Begin("Create")
    undo.Add(o, GraphicsEditorChangeType.AddObject)
  End Sub

  Private Sub CommitUndo()
    Dim undo = Me.GetUndo()
    If undo IsNot Nothing Then
      undo.Commit(False)
    End If
  End Sub

  'Public Method
  Public Sub AddImageObject(img As ImageObject)
    Me.m_Composition.Add(img, False)

    'potentially update dimensions if bitmap source image is set
    Dim bmp As GraphicsBitmapSource = CType(img.Bitmap, GraphicsBitmapSource)
    ' Waits up to 10000 ms for the bitmap. On timeout or an empty native size the image keeps its
    ' current size.
    If bmp.WaitForImage(10000) Then
      Dim size = bmp.NativeSize
      If size <> GraphicsSize.Empty Then
        img.Width = size.Width
        img.Height = size.Height
      End If
    End If

    ' Goes through the composition's editor, which need not be this instance.
    Me.m_Composition.Editor.Clear()

    Me.m_Composition.Editor.SelectObject(img)
    Me.m_Composition.Editor.ClearPendingObject()

    'create undo
    CreateObjectUndo(img)

    'undo and raise events
    CommitUndo()
  End Sub

  Public Sub OnVisibilityChanged(o As GraphicsObject)
    Dim undo = Me.GetUndo()
    undo.Begin("Visibility")
    ' Must be called after Visible has been flipped, because the opposite of the current value is
    ' stored as the prior state.
    undo.Add(o, "Visible", Not o.Visible)
    undo.Commit(False)
  End Sub

  ''' <summary>
  ''' Order follows slot order, not selection order, since freed slots are reused.
  ''' </summary>
  Private Function GetSelectedObjects() As GraphicsObject()
    Dim list As New List(Of GraphicsObject)

    If m_Items IsNot Nothing Then
      For Each item In m_Items
        Dim obj = item.EditingObject
        If obj <> Nothing Then
          list.Add(obj)
        End If
      Next
    End If

    Return list.ToArray()
  End Function

  Public ReadOnly Property SelectedCount() As Integer
    Get
      Dim list() = GetSelectedObjects()
      If list IsNot Nothing Then Return list.Length Else Return 0
    End Get
  End Property

  ''' <summary>
  ''' Always returns an array, possibly empty, never Nothing.
  ''' </summary>
  Private Function GetSelectedItems() As GraphicsEditorItem()
    Dim list As New List(Of GraphicsEditorItem)

    If m_Items IsNot Nothing Then
      For Each item In m_Items
        'non-Nothing item contains a selected object, editing is only set on one object so order is not important
        If item.EditingObject <> Nothing Then
          list.Add(item)
        End If
      Next
    End If

    Return list.ToArray()
  End Function

  Private Function GetSelectedItemsSorted() As GraphicsEditorItem() 'returns items sorted by z-index
    Dim items = GetSelectedItems()
    Dim list = New List(Of GraphicsEditorItem)
    list.AddRange(items)

    ' List.Sort is unstable, so items with equal ZIndex keep no guaranteed order.
    list.Sort(New ZIndexComparer())
    Return list.ToArray()
  End Function

  Public ReadOnly Property SelectedObjects() As GraphicsObject()
    Get
      Return GetSelectedObjects()
    End Get
  End Property

#End Region

  Public Function MouseMove(v As GraphicsVector2, shiftKey As Boolean) As Boolean
    If IsSelectMode() Then
      Dim items = GetSelectedItems()
      ' Item handles come first, so a handle drag is not also treated as a move.
      For Each item In items
        If item.MouseMove(v, shiftKey) Then Return True
      Next

      If m_Drag.Dragging Then
        Dim delta = m_Drag.Move(v)

        'doubt selected items will change here so assume all is fine
        If delta <> GraphicsVector2.Zero Then
          'is a move drag so selected items must move
          Dim s = Me.GetUndo().Pending
          If s IsNot Nothing Then
            ' These are the objects captured at MouseDown, not the current selection.
            Dim list = s.Objects
            If list IsNot Nothing AndAlso list.Length <> 0 Then
              'move each selected object
              For Each o In list

                Dim l = o.Location
                l.X += delta.X
                l.Y += delta.Y
                o.SetEditLocation(l)
                Me.m_UI.OnObjectsEdited()
              Next

              'align if enabled else maintain original alignment offset
              If Me.m_AlignmentDst IsNot Nothing AndAlso m_AlignLock Then
                ' Snapping runs after every step, against the destination points taken at
                ' MouseDown.
                ConfigureAlignment(list, m_AlignmentDst, GraphicsAlignmentMode.Location)
              End If

              Return True 'drag
            End If
          End If
        End If
      End If
    Else
      'new object mode
      If m_Drag.Dragging Then
        Dim delta = m_Drag.Move(v)

        ' The end point accumulates deltas from the press point. For example, a start of (10,10)
        ' dragged by (30,10) gives a 30 by 10 box, and Shift makes it 30 by 30.
        If delta <> GraphicsVector2.Zero AndAlso m_PendingObject <> Nothing Then
          'resize...
          m_PendingEnd.X += delta.X
          m_PendingEnd.Y += delta.Y

          Dim r = GraphicsRectangleF.FromPoints(m_PendingStart, m_PendingEnd)
          ' Width and height never drop below 1.
          If r.Width < 1 Then r.Width = 1
          If r.Height < 1 Then r.Height = 1

          If shiftKey = True Then
            'force square
            If r.Width > r.Height Then
              r.Height = r.Width
            Else
              r.Width = r.Height
            End If
          End If

          m_PendingObject.Location = New GraphicsVector(r.X, r.Y, 0)
          m_PendingObject.Dimensions = New GraphicsVector(r.Width, r.Height, m_PendingObject.Depth)

          m_UI.OnObjectsEdited() 'update dimensions
          Return True
        End If
      End If
    End If

    Return False
  End Function


#Region "Alignment"

  ''' <summary>
  ''' GetPointsWithCenter indices are 0 top-left, 1 top-right, 2 bottom-right and 3 bottom-left.
  ''' Resize modes use only the points of their named side or corner, and unknown modes use all
  ''' points.
  ''' </summary>
  Private Function GetAlignmentPoints(so() As GraphicsObject, m As GraphicsAlignmentMode) As GraphicsVector2()
    Dim extent = GraphicsObject.GetExtent(so, False)
    Dim all() = extent.GetPointsWithCenter()

    Select Case m
      Case GraphicsAlignmentMode.Location
        Return all
      Case GraphicsAlignmentMode.TopSize
        Return New GraphicsVector2() {all(0), all(1)} ' tl, tr
      Case GraphicsAlignmentMode.BottomSize
        Return New GraphicsVector2() {all(2), all(3)} ' br, bl
      Case GraphicsAlignmentMode.LeftSize
        Return New GraphicsVector2() {all(0), all(3)} 'tl, bl
      Case GraphicsAlignmentMode.RightSize
        Return New GraphicsVector2() {all(1), all(2)} 'tr, br
      Case GraphicsAlignmentMode.TopLeftSize
        Return New GraphicsVector2() {all(0)}
      Case GraphicsAlignmentMode.TopRightSize
        Return New GraphicsVector2() {all(1)}
      Case GraphicsAlignmentMode.BottomLeftSize
        Return New GraphicsVector2() {all(3)}
      Case GraphicsAlignmentMode.BottomRightSize
        Return New GraphicsVector2() {all(2)}
      Case Else
    End Select

    'default all 
    Return all

  End Function

  'All exterior points not selected 
  Public Function CreateAlignmentDstPoints(so() As GraphicsObject) As GraphicsVector2()
    ' Targets are the bounds of every unselected object in the root composition, taken relative to
    ' the first selected object, plus the root center, e.g. (400,300) for 800 by 600. Nothing
    ' input returns Nothing, which disables snapping.
    If so IsNot Nothing Then
      Dim c As GraphicsComposition = CType(Me.m_Composition.GetRootComposition(), GraphicsComposition)
      Dim all = c.GetAllObjects()
      'what must be avoided
      Dim selected As New List(Of GraphicsObject)
      selected.AddRange(so)

      Dim list As New List(Of GraphicsVector2)
      For Each ob In all
        If Not selected.Contains(ob) Then
          list.AddRange(ob.GetRelativeBounds(so(0)).GetPoints()) 'equivalent points
        End If
      Next

      list.Add(New GraphicsVector2(c.Width / 2, c.Height / 2)) 'center
      Return list.ToArray()
    End If
    Return Nothing 'nothing to align
  End Function

  Public Sub ConfigureAlignment(so() As GraphicsObject, dst() As GraphicsVector2, m As GraphicsAlignmentMode)
    If so IsNot Nothing And dst IsNot Nothing Then
      Dim src = GetAlignmentPoints(so, m)

      'these are new structs which are not nullable or comparable with Nothing
      Dim closestX As New GraphicsAlignSet()
      Dim closestY As New GraphicsAlignSet()

      For Each d In dst
        For i As Integer = 0 To src.Length - 1
          Dim s = src(i)
          Dim dx As Single = Math.Abs(s.X - d.X)
          Dim dy As Single = Math.Abs(s.Y - d.Y)

          ' The snap distance is under 5 units per axis: a source x of 103 against a target of 100
          ' snaps, but 106 does not. X and Y are chosen independently.
          If dx < 5 Then
            Dim [set] As New GraphicsAlignSet(s, d)
            ' GraphicsAlignSet.Zero marks that no candidate has been found yet.
            If closestX = GraphicsAlignSet.Zero Or [set].Adjustment.X < closestX.Adjustment.X Then
              closestX = [set]
            End If
          End If

          If dy < 5 Then
            Dim [set] As New GraphicsAlignSet(s, d)
            If closestY = GraphicsAlignSet.Zero Or [set].Adjustment.Y < closestY.Adjustment.Y Then
              closestY = [set]
            End If
          End If
        Next
      Next

      'apply data if hit
      For Each o In so
        Dim e = GetEditorByObject(o)
        If e IsNot Nothing Then
          ' Without a hit on either axis, each editor is reset to defaults.
          If closestX <> GraphicsAlignSet.Zero Or closestY <> GraphicsAlignSet.Zero Then
            e.ConfigureAlignment(True, m, closestX, closestY) 'align
          Else
            e.ConfigureAlignment(False, m, Nothing, Nothing) 'reset to defaults
          End If
        End If
      Next
    End If
  End Sub

#End Region

  Public Sub MouseUp(shiftKey As Boolean, ctrlKey As Boolean)
    'drag occurring
    Dim dragging = m_Drag.End()

    Dim items = GetSelectedItems()

    For Each item In items
      ' A handle operation that ends here consumes the release.
      If item.MouseUp() Then Return
    Next

    If m_PendingObject <> Nothing Then
      ' A pending object that was never dragged out is removed and create mode stays on, so the
      ' next press draws again.
      If m_PendingObject.Dimensions = GraphicsVector.Zero Or m_PendingObject.Dimensions = New GraphicsVector(1, 1, 0) Then
        'delete object so that other actions can occur
        Me.m_Composition.Remove(m_PendingObject, False, True)
      Else
        'no longer creating- select tool
        Me.CreateObject = ""

        'try to commit
        CommitUndo()
      End If
      m_PendingObject = Nothing
    ElseIf dragging Then
      ' Commits the Move entry opened in MouseDown.
      GetUndo().Commit(False)
    ElseIf m_ClickedObject <> Nothing Then
      ' Only an unmodified click narrows a group to the clicked object.
      If shiftKey = False And ctrlKey = False Then
        ObjectClickUp(m_ClickedObject)
      End If
    End If

    m_ClickedObject = Nothing
  End Sub

  Public Sub ClearPendingObject()
    CreateObject = "" 'set mode back to select mode
  End Sub

  Private Function GetEditorByObject(obj As GraphicsObject) As GraphicsEditorItem
    If m_Items IsNot Nothing Then
      For Each e In m_Items
        If e.EditingObject Is obj Then Return e
      Next
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' A new slot is registered with AddDisp, so it is disposed with the editor, and the array grows
  ''' by one.
  ''' </summary>
  Private Function GetFreeEditor() As GraphicsEditorItem
    'does a free editor exist
    If m_Items IsNot Nothing Then
      For Each e In m_Items
        If e.EditingObject = Nothing Then
          Return e 'editor is free
        End If
      Next
    End If

    'create a new one
    Dim item As New GraphicsEditorItem(Me.m_Composition, Me, Me.GetUndo(), Me.m_UI)
    AddDisp(item) 'auto disposed

    'add to items
    Dim list As New List(Of GraphicsEditorItem)
    If m_Items IsNot Nothing Then
      list.AddRange(m_Items)
    End If

    list.Add(item)
    m_Items = list.ToArray()

    Return item
  End Function

  ''' <summary>
  ''' Every slot is composed, including free ones.
  ''' </summary>
  Public Overrides Sub Compose(ctx As GraphicsContext)
    'if cached editor is rendered in composition then allow compose
    If Me.m_Items IsNot Nothing Then
      For Each e In Me.m_Items
        e.Compose(ctx)
      Next
    End If
  End Sub

  Public Overrides Sub Render(ctx As GraphicsContext)
    If Me.m_Items IsNot Nothing Then
      For Each e In Me.m_Items
        'render associated objects
        e.Render(ctx)
      Next
    End If

    ' Signals one waiting caller per render and then drops the event.
    Dim w = Threading.Interlocked.Exchange(Me.m_WaitForRender, Nothing)
    If Not w Is Nothing Then
      w.Set() 'allow WaitForRender's execution to continue
    End If
  End Sub

  ''' <summary>
  ''' Returns True if a render finishes within timeoutMs. A second call replaces the event, so only
  ''' the newest waiter is released. On the thread that renders, it always waits the full timeout.
  ''' </summary>
  Public Function WaitForRender(timeoutMs As Integer) As Boolean
    Dim a As New Threading.AutoResetEvent(False)
    Me.m_WaitForRender = a
    Return a.WaitOne(timeoutMs)
  End Function
End Class
