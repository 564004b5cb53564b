Imports System.Xml

''' <summary>
''' Top-level composition. It owns the clock, undo, data and storyboards, and runs queued timelines
''' one at a time from RenderObjects; continuous timelines run separately.
''' </summary>
<GraphicsXMLAttribute("Composition", True)>
Public Class GraphicsComposition
 Inherits GraphicsCompositionRenderBase
 Private m_Timeline As GraphicsTimeline
 Private m_Undo As GraphicsEditorUndo
 ''' <summary>
 ''' Also the lock object for every queue access under SyncLock.
 ''' </summary>
 Private m_PendingTimelines As Queue(Of GraphicsTimeline)   'List timelines that have not started yet
 Private m_ContinuousTimeline As GraphicsTimeline
 ''' <summary>
 ''' AddStoryboard replaces this array rather than growing it, so a For Each already running over
 ''' the old array is unaffected.
 ''' </summary>
 Private m_Storyboards() As GraphicsStoryboard = {}
 Private m_Clock As GraphicsClock
 Public Event TimelinesCompleted(sender As Object, e As EventArgs)

 Public Sub New(d As GraphicsDevice, doc As GraphicsDocument)
  ' Runs the size constructor first, so the clock, queue and data exist before a document is
  ' loaded.
  MyClass.New(d, doc.Size)

  ' Only XML documents are loaded; any other document gives an empty composition with one
  ' full-size layer.
  If TypeOf doc Is GraphicsDocumentXML Then
   LoadDocument(doc)
  Else
   CreateNew()
   AddLayer()
  End If


 End Sub

 Protected Sub OnTimelinesCompleted()
  GraphicsLogging.WriteInfo(TimelineState.ToString, "OnTimelinesCompleted")

  RaiseEvent TimelinesCompleted(Me, EventArgs.Empty)
 End Sub

 Public Sub New(d As GraphicsDevice, sz As GraphicsSize)
  MyBase.New(d)

  GetProperty(WIDTH_PROPERTY).Value = sz.Width
  GetProperty(HEIGHT_PROPERTY).Value = sz.Height

  m_Clock = New GraphicsClock(d.FrameRate)
  m_Undo = New GraphicsEditorUndo(d.GetUserInterface)

  m_PendingTimelines = New Queue(Of GraphicsTimeline)
  m_Data = New GraphicsDataComposition(Me)   'The top level composition owns the data
 End Sub


 Public ReadOnly Property Undo() As GraphicsEditorUndo
  Get
   Return m_Undo
  End Get
 End Property

 Public Overrides Sub Resize(sz As GraphicsSize)
  Dim oldSize = Size

  ' Taken before MyBase.Resize, while Size still holds the old size. Only height drives object
  ' scaling: 1080 to 720 gives 0.667.
  Dim scale As Single = sz.Height / oldSize.Height
  MyBase.Resize(sz)


  ResizeObjects(scale)

 End Sub

 ''' <summary>
 ''' Creates and adds an empty storyboard on a miss, so every lookup leaves one behind. Read-only
 ''' checks use GetStoryboardNoCreate.
 ''' </summary>
 Public Function GetStoryboard(e As GraphicsEventType, Optional dataName As String = "") As GraphicsStoryboard
  Dim t = GetStoryboardNoCreate(e, dataName)

  If t IsNot Nothing Then Return t

  Dim s As New GraphicsStoryboard(Me)
  s.Type = e
  s.DataName = dataName

  AddStoryboard(s)
  Return s
 End Function

 Private Function GetStoryboardNoCreate(e As GraphicsEventType, Optional dataName As String = "") As GraphicsStoryboard
  For Each t In m_Storyboards
   ' An empty dataName matches only the event-level storyboard, never a data-bound one.
   If t.Type = e And t.DataName = dataName Then Return t
  Next

  Return Nothing
 End Function

 ''' <summary>
 ''' Empties the animations but keeps the storyboards themselves.
 ''' </summary>
 Public Sub ClearAllStoryboards()
  For Each t In m_Storyboards
   t.Animations.Clear()
  Next
 End Sub

 Public Function GetStoryboard(i As GraphicsEventItem) As GraphicsStoryboard
  Return GetStoryboard(i.EventType, i.DataName)
 End Function

 Public Function GetAllStoryboards() As GraphicsStoryboard()
  Return m_Storyboards.ToArray
 End Function

 ''' <summary>
 ''' Returns clones grouped per event and data name. These storyboards are never passed to
 ''' AddStoryboard, so editing the result leaves the live ones untouched.
 ''' </summary>
 Public Function GetAllAnimationBuildersForObject(o As GraphicsObject) As GraphicsPropertiesList
  Dim ret As New GraphicsPropertiesList
  Dim sb As New Dictionary(Of String, GraphicsStoryboard)

  For Each t In m_Storyboards
   Dim sa = t.GetAnimationBuildersForObject(o.Name)
   ' Length is used as a Boolean, so any non-zero count is true.
   If sa IsNot Nothing AndAlso sa.Length Then
    'Yes this storyboard contains animations for this object

    Dim key = New GraphicsEventItem(t.Type, t.DataName).ToString

    Dim s As GraphicsStoryboard

    If Not sb.ContainsKey(key) Then
     s = New GraphicsStoryboard(Me)
     s.DataName = t.DataName
     s.Type = t.Type
     sb.Add(key, s)
    Else
     s = sb(key)
    End If

    For Each a In sa
     s.Animations.Add(a.Clone)
    Next
   End If
  Next

  'Return the individual storyboards
  For Each s In sb.Values
   ret.Add(s)

  Next

  Return ret
 End Function

 ''' <summary>
 ''' Every existing animation for o is removed first, so the list replaces o's animations rather
 ''' than merging with them. Each entry must be a GraphicsStoryboard or CType throws. Missing target
 ''' storyboards are created by GetStoryboard.
 ''' </summary>
 Public Sub ReplaceAllAnimationBuildersForObject(o As GraphicsObject, l As GraphicsPropertiesList)
  'We need to remove all back references from living animations and clocks

  RemoveTransitions(o)

  For i = 0 To l.Count - 1
   Dim s = CType(l(i), GraphicsStoryboard)

   'This object is in storyboard, s.Type
   'Find the specific storyboard that is being modified
   Dim dst As New GraphicsEventItem(s.Type, s.DataName)

   Dim dstStoryboard = GetStoryboard(dst)

   'Add all of the animations to this storyboard
   For ii = 0 To s.Animations.Count - 1
    Dim a As GraphicsAnimationBuilder

    a = s.Animations(ii)
    'Have to correct the name of the object we are animating
    a = a.Clone
    a.Object = o.Name  'Rebind the new object

    dstStoryboard.Animations.Add(a)


   Next

  Next

 End Sub


 ''' <summary>
 ''' Data names are rewritten only on an "oldName." prefix. Renaming Title to Label turns
 ''' "Title.Text" into "Label.Text" but leaves "TitleBar.Text" alone. Animation targets must match
 ''' exactly.
 ''' </summary>
 Public Sub UpdateReferences(oldName As String, newName As String)
  'Update references from one object to another
  For Each t In m_Storyboards
   If Not String.IsNullOrEmpty(t.DataName) Then
    Dim s = oldName & "."
    If t.DataName.StartsWith(s) Then
     t.DataName = newName & "." & t.DataName.Substring(s.Length)
    End If
   End If
   For i = 0 To t.Animations.Count - 1
    Dim a As GraphicsAnimationBuilder = t.Animations(i)
    If a.Object = oldName Then a.Object = newName
   Next
  Next

  'Update any masks or bounding references
  Dim objects = GetAllObjects()
  If objects IsNot Nothing Then
   For Each o In objects
    Dim mask = o.Mask
    If mask IsNot Nothing AndAlso mask.Object = oldName Then mask.Object = newName
    Dim bounding = o.Bounding
    If bounding IsNot Nothing AndAlso bounding.Object = oldName Then bounding.Object = newName
   Next
  End If

 End Sub

 Protected Sub RemoveReferences(name As String)
  'Remove all references to a specific object
  'Note: we do not update any data references here.

  'Update any masks or bounding references
  Dim objects = GetAllObjects()
  If objects IsNot Nothing Then
   For Each o In objects
    Dim mask = o.Mask
    If mask IsNot Nothing AndAlso mask.Object = name Then mask.Object = ""
    Dim bounding = o.Bounding
    If bounding IsNot Nothing AndAlso bounding.Object = name Then bounding.Object = ""
   Next
  End If

 End Sub

 ''' <summary>
 ''' The base removal runs first, then o's animations are dropped and masks naming it are cleared.
 ''' </summary>
 Protected Overrides Sub OnRemoved(o As GraphicsObject)
  MyBase.OnRemoved(o)
  RemoveTransitions(o)

  'Remove all references to an object
  RemoveReferences(o.Name)

 End Sub


 ''' <summary>
 ''' No duplicate check. If two storyboards share a type and data name, lookups return the earlier
 ''' one.
 ''' </summary>
 Private Sub AddStoryboard(t As GraphicsStoryboard)
  Dim l As New List(Of GraphicsStoryboard)

  If m_Storyboards IsNot Nothing Then l.AddRange(m_Storyboards)

  l.Add(t)

  m_Storyboards = l.ToArray
 End Sub

 ''' <summary>
 ''' Storyboards are written after the base objects. Type None and empty storyboards are skipped,
 ''' and so are data-bound ones whose name is missing from the composition data.
 ''' </summary>
 Public Overrides Sub ExportObjects(c As Xml.XmlNode)
  'Add to the Composition element without the layers
  MyBase.ExportObjects(c)

  'At this point we can add storyboards, the data list (children serialize)
  If m_Storyboards IsNot Nothing Then
   Dim data As New List(Of String)

   'We need to only include the storyboards that have a data field defined in the composition data
   Dim d = GetData()
   If d IsNot Nothing Then
    data.AddRange(d.GetNames)
   End If

   For Each t In m_Storyboards
    If t.Type = GraphicsEventType.None Then Continue For 'We don't save non-storyboard items
    If String.IsNullOrEmpty(t.DataName) OrElse data.Contains(t.DataName) Then
     If t.Animations.Count > 0 Then
      Dim n = t.ToXML(c.OwnerDocument, GraphicsXMLFlags.None)
      c.AppendChild(n)
     End If
    End If
   Next

  End If

 End Sub

 Friend Sub RemoveTransitions(o As GraphicsObject)
  'Remove all transitions for a specific object
  For Each t In m_Storyboards
   'Get all animations that modify this storyboard
   For Each bu In t.GetAnimationBuildersForObject(o.Name)
    t.Animations.Remove(bu)
   Next
  Next
 End Sub


 ''' <summary>
 ''' Pending timelines are finished and disposed before the storyboards they were built from. The
 ''' continuous and current timelines are disposed last.
 ''' </summary>
 Public Overrides Sub Clear()
  MyBase.Clear()
  SyncLock m_PendingTimelines
   ClearPendingTimelines()
  End SyncLock
  If m_Storyboards IsNot Nothing Then
   For Each t In m_Storyboards
    t.Dispose()
   Next
  End If
  m_Storyboards = {}
  If m_ContinuousTimeline IsNot Nothing Then
   m_ContinuousTimeline.Dispose()
   m_ContinuousTimeline = Nothing
  End If
  If m_Timeline IsNot Nothing Then
   m_Timeline.Dispose()
   m_Timeline = Nothing
  End If
 End Sub


 Public Sub BuildTimeline(e As GraphicsEventType, t As GraphicsTimeline, Optional dataName As String = "")
  Dim s As GraphicsStoryboard
  ' GetStoryboard creates a missing storyboard, so building for an unknown event adds an empty
  ' one.
  s = GetStoryboard(e, dataName)

  If s IsNot Nothing Then
   s.Build(t)
  End If

 End Sub

 ''' <summary>
 ''' Fixed order: None, the transitions, Page1 to Page10, Continuous, the generic data changes, then
 ''' an In/Out pair per data name. Page1 + i assumes the ten page values are consecutive.
 ''' </summary>
 Public Function GetEventItems() As GraphicsEventItem()
  Dim ret As New List(Of GraphicsEventItem)

  'Add the standard event items
  ret.Add(New GraphicsEventItem(GraphicsEventType.None))
  ret.Add(New GraphicsEventItem(GraphicsEventType.TransitionIn))
  ret.Add(New GraphicsEventItem(GraphicsEventType.TransitionOut))

  For i = 0 To 9
   ret.Add(New GraphicsEventItem(GraphicsEventType.Page1 + i))
  Next

  ret.Add(New GraphicsEventItem(GraphicsEventType.Continuous))

  ret.Add(New GraphicsEventItem(GraphicsEventType.DataChangeIn))
  ret.Add(New GraphicsEventItem(GraphicsEventType.DataChangeOut))


  'Add in event items for the data names
  If m_Data IsNot Nothing Then
   For Each name In m_Data.GetNames
    Dim item = m_Data.GetItem(name)

    ' Flags = (Flags Or X) holds when every bit of X is set. Items flagged Transit or Hidden get
    ' no event items.
    If Not (item.Flags = (item.Flags Or GraphicsDataFlags.Transit)) And Not (item.Flags = (item.Flags Or GraphicsDataFlags.Hidden)) Then
     ret.Add(New GraphicsEventItem(GraphicsEventType.DataChangeIn, name))
     ret.Add(New GraphicsEventItem(GraphicsEventType.DataChangeOut, name))
    End If
   Next
  End If

  Return ret.ToArray
 End Function

 ''' <summary>
 ''' Only event-level storyboards are checked, not data-bound ones.
 ''' </summary>
 Public Function HasAnimations() As Boolean
  Return (HasAnimations(GraphicsEventType.Continuous) OrElse
       HasAnimations(GraphicsEventType.TransitionIn) OrElse
       HasAnimations(GraphicsEventType.TransitionOut) OrElse
       HasAnimations(GraphicsEventType.DataChangeIn) OrElse
       HasAnimations(GraphicsEventType.DataChangeOut) OrElse
       HasAnimations(GraphicsEventType.Page1) OrElse
       HasAnimations(GraphicsEventType.Page2) OrElse
       HasAnimations(GraphicsEventType.Page3) OrElse
       HasAnimations(GraphicsEventType.Page4) OrElse
       HasAnimations(GraphicsEventType.Page5) OrElse
       HasAnimations(GraphicsEventType.Page6) OrElse
       HasAnimations(GraphicsEventType.Page7) OrElse
       HasAnimations(GraphicsEventType.Page8) OrElse
       HasAnimations(GraphicsEventType.Page9) OrElse
       HasAnimations(GraphicsEventType.Page10))
 End Function

 Public Function HasAnimations(et As GraphicsEventType) As Boolean
  ' NoCreate keeps this query from adding storyboards.
  Dim t = GetStoryboardNoCreate(et)

  Return t IsNot Nothing AndAlso t.HasAnimations

 End Function

 Public Function HasAnimations(et As GraphicsEventType, dataNames As String()) As Boolean
  'Similar to above except that it also has a list of datanames to be considered
  'This is used to verify if any transition animations are defined in the input list

  If HasAnimations(et) Then Return True

  'Cycle through the dataNames checking each children storyboard

  For Each d In dataNames
   Dim t = GetStoryboardNoCreate(et, d)

   If t IsNot Nothing AndAlso t.HasAnimations Then Return True

  Next

  Return False

 End Function

 Public Function AddLayer() As LayerObject
  Dim l As New LayerObject(Me)
  ' A new layer covers the whole composition from the origin.
  l.Dimensions = New GraphicsVector(m_Size.Width, m_Size.Height, 0)
  l.Location = GraphicsVector.Zero
  Add(l, False)
  Return l
 End Function


 Public ReadOnly Property LayerCount As Integer
  Get
   Dim count As Integer = 0
   For Each t In m_Objects
    If TypeOf t Is LayerObject Then count += 1
   Next
   Return count

  End Get
 End Property

 Public Sub RemoveLayer(l As LayerObject)
  Remove(l, False, False)
 End Sub

 Public Overrides Sub RenderObjects()
  'Render all layer objects
  'Only apply transitions to top-level layer objects
  If m_PendingTimelines.Count > 0 Then
   ' A queued timeline starts only when none is current or the current one is stopped or holding.
   If m_Timeline Is Nothing OrElse m_Timeline.StoppedOrHolding Then
    Dim t As GraphicsTimeline = Nothing

    ' Count was read without the lock, so it is checked again inside.
    SyncLock m_PendingTimelines
     If m_PendingTimelines.Count > 0 Then
      'There is another timeline waiting to be run
      t = m_PendingTimelines.Dequeue
     End If
    End SyncLock

    If t IsNot Nothing Then
     ' False finishes the current timeline but keeps the rest of the queue.
     EndStoryboard(False) 'Finish any current storyboard
     If m_Timeline IsNot Nothing Then
      'Write the log info for this timeline before we get rid of it
      GraphicsLogging.WriteInfo("EndStoryboard: " & m_Timeline.State.ToString, "Render")

      'End the current timeline
      m_Timeline.Dispose()
     End If

     m_Timeline = t
     t.Begin()
     ' Ticked straight after Begin, before the base render of this frame.
     t.Tick()

    Else
     'Check for pending timelines again since the queue may be empty
     OnTimelinesCompleted()
    End If

   End If

  ElseIf m_Timeline IsNot Nothing AndAlso m_Timeline.CheckEventPending Then
   OnTimelinesCompleted()
  End If


  MyBase.RenderObjects()

 End Sub

 Public Function IsTimelinePending(e As GraphicsEventType) As Boolean
  ' A current timeline counts only while Running. Otherwise only queued timelines are checked.
  If TimelineType = e And TimelineState = GraphicsTimelineState.Running Then
   Return True
  End If

  SyncLock m_PendingTimelines

   For Each t In m_PendingTimelines
    If t.EventType = e Then
     Return True
    End If
   Next
  End SyncLock

  Return False

 End Function


 Public Function BeginStoryboard(e As GraphicsEventItem) As GraphicsTimeline
  Return BeginStoryboard(e.EventType, e.DataName)
 End Function

 Public Function BeginStoryboard(e As GraphicsEventType, Optional dataName As String = "") As GraphicsTimeline
  'Creates a new GraphicsTimline based upon the given GraphicsEvent
  Dim t As New GraphicsTimeline(m_Clock, e)
  BuildTimeline(e, t, dataName)

  ' Continuous events start at once in their own slot. All other events wait in the queue.
  If GraphicsStoryboard.GetAnimationBuilderType(e) = GraphicsAnimationBuilderType.Continuous Then
   UpdateContinuousTimeline(t)
  Else
   QueueTimeline(t)
  End If

  Return t
 End Function

 ''' <summary>
 ''' Event-level animations and each non-empty data field's animations go into one timeline, which
 ''' is always queued.
 ''' </summary>
 Public Function BeginStoryboard(e As GraphicsEventType, dataFields As String()) As GraphicsTimeline
  Dim t As New GraphicsTimeline(m_Clock, e)

  'Build the transition animations for the selected event
  BuildTimeline(e, t)

  'Build the data field animations
  For Each s In dataFields
   ' Empty names are skipped because the event-level storyboard was already built above.
   If Not String.IsNullOrEmpty(s) Then BuildTimeline(e, t, s)
  Next

  QueueTimeline(t)

  Return t

 End Function


 Protected Overrides Sub AddObject(o As GraphicsProperties)
  MyBase.AddObject(o)
  ' Storyboards imported from XML arrive here and join m_Storyboards.
  If TypeOf (o) Is GraphicsStoryboard Then
   AddStoryboard(CType(o, GraphicsStoryboard))
  End If
 End Sub


 Private Sub UpdateContinuousTimeline(t As GraphicsTimeline)
  'm_ContinuousTimeline Is used to store the looping Continuous timeline

  t.RestartOnClock = True
  t.Begin()

  If m_ContinuousTimeline IsNot Nothing Then m_ContinuousTimeline.Dispose()
  m_ContinuousTimeline = t

 End Sub

 Public Sub UpdateContinuousTimeline()
  BeginStoryboard(GraphicsEventType.Continuous)
 End Sub


 Private Sub QueueTimeline(t As GraphicsTimeline)
  SyncLock m_PendingTimelines
   'If the clock is stopped then we need to stop all of the items in the timeline and start over
   If Not m_Clock.Running Then
    ClearPendingTimelines()
   End If

   m_PendingTimelines.Enqueue(t)
  End SyncLock

 End Sub

 Public Overrides Function GetClock() As GraphicsClock
  Return m_Clock
 End Function


 Private Sub ClearPendingTimelines()
  'Removes all pending timelines
  For Each t In m_PendingTimelines
   ' Finished before disposal so each one ends in its final state.
   t.Finish()
   t.Dispose()
  Next
  m_PendingTimelines.Clear()
 End Sub

 ''' <summary>
 ''' By default the queue is dropped too. RenderObjects passes False to keep it.
 ''' </summary>
 Public Sub EndStoryboard(Optional clearPending As Boolean = True)
  SyncLock m_PendingTimelines
   If clearPending Then
    ClearPendingTimelines() 'Remove any timelines that have been queued
   End If

   If m_Timeline IsNot Nothing Then m_Timeline.Finish()

  End SyncLock

 End Sub

 Public ReadOnly Property TimelineState As GraphicsTimelineState
  Get
   ' Copied once so the check and the read use the same timeline.
   Dim t = m_Timeline
   If t IsNot Nothing Then Return t.State Else Return GraphicsTimelineState.Stopped
  End Get
 End Property

 Public ReadOnly Property TimelineType As GraphicsEventType
  Get
   Dim t = m_Timeline
   If t IsNot Nothing Then Return t.EventType Else Return GraphicsEventType.None
  End Get
 End Property

 Public ReadOnly Property QueuedTimelines As Integer
  Get
   Return m_PendingTimelines.Count
  End Get
 End Property

 Public ReadOnly Property Timeline() As GraphicsTimeline
  Get
   Return m_Timeline
  End Get
 End Property

 Public Function ToDocument() As GraphicsDocumentXML
  'Create an XML document that identifying this composition with no bitmap layers
  Dim doc As New XmlDocument
  Dim eComp = ToXML(doc, GraphicsXMLFlags.None)
  doc.AppendChild(eComp) 'Add the composition

  Return New GraphicsDocumentXML(doc)
 End Function


 Public Function ToZip(generalize As Boolean) As GraphicsDocumentZip
  'Return the composition as an zip archive containing bitmaps and XML

  'Create an XML document that identifying this composition
  Dim doc As New XmlDocument
  Dim eComp = ToXML(doc, GraphicsXMLFlags.None)
  doc.AppendChild(eComp)

  Return New GraphicsDocumentZip(doc, m_Device.BitmapCache, generalize)

 End Function

 Public Sub LoadDocument(x As GraphicsDocumentXML)
  m_Device.GetUserInterface.BeginObjectsUpdating()

  Try

   ' The current storyboard is ended and everything cleared before loading. FromXML must run
   ' before ImportObjects so the data exists when storyboards import.
   EndStoryboard()        'End any current storyboard
   Clear()                'Remove all layers

   Dim e = x.CompositionElement

   FromXML(e)  'Load the composition properties and initialize the data struct

   ImportObjects(e)


  Finally
   ' Runs even if loading throws, so the user interface leaves updating mode.
   m_Device.GetUserInterface.EndObjectsUpdating()
  End Try
 End Sub

 Public Sub CreateNew()
  EndStoryboard()
  Clear()
 End Sub


End Class
