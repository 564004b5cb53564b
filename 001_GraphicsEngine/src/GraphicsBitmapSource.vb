' Loads bitmaps once per source on a background worker thread and shares them among holders
' through a reference count. A GraphicsBitmapSource element asks the cache for its Source from
' CreateResource. The worker reuses or builds a cache entry, takes one reference for that delivery
' and invokes the element's callback, which stores the frame array. Each holder returns its
' reference with ReturnResources when its Source changes or it is disposed, and the frames are
' disposed when the count reaches zero. Bitmaps a document already holds enter through
' AddFromDocument and leave through RemoveFromDocument, and Position picks which frame the element
' shows.
Imports System.Drawing
Imports System.Threading
Imports System.Runtime.InteropServices

''' <summary>
''' The constructor starts the worker. All access to m_Cache locks the dictionary itself, and the
''' private ReturnResources relies on its callers already holding that lock.
''' </summary>
Public Class GraphicsBitmapCache
    Inherits GraphicsBase
    ''' <summary>
    ''' Sources with this prefix are created from streams registered through AddResource, and
    ''' GetURLsInUse leaves them out.
    ''' </summary>
    Public Const RESOURCE_PREFIX = "resource:"

    Private Class BitmapCacheRequest
        Public Source As String
        Public Callback As BitmapCallback
    End Class
    ''' <summary>
    ''' One cached source with its frames. Each worker delivery and each AddFromDocument call adds a
    ''' reference, and each ReturnResources or RemoveFromDocument call removes one.
    ''' </summary>
    Private Class BitmapCacheItem
        Public Source As String
        Public Resources As GraphicsBitmapResource()
        Private m_FromDocument As Boolean
        Private m_ReferenceCount As Integer
        Public Generalized As Boolean = False
        Sub AddRef()
            Interlocked.Increment(m_ReferenceCount)
        End Sub
        ''' <summary>
        ''' True when this call brought the count to zero or below, which tells the caller to
        ''' dispose the frames and drop the entry.
        ''' </summary>
        Function Release() As Boolean
            Return Interlocked.Decrement(m_ReferenceCount) <= 0
        End Function
        Sub AddRefFromDocument()
            m_FromDocument = True
            AddRef()
        End Sub
        ''' <summary>
        ''' A document entry keeps one reference of its own, so it is in use only when another
        ''' holder also has one: a count of 1 gives False and a count of 2 gives True. Any other
        ''' entry is in use from a count of 1.
        ''' </summary>
        Public Function IsInUse() As Boolean
            If m_FromDocument Then
                If m_ReferenceCount > 1 Then
                    Return True
                End If
            Else
                If m_ReferenceCount > 0 Then
                    Return True
                End If
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Keyed by the source string exactly as requested, with the default case-sensitive comparison,
    ''' so two spellings of one file make two entries.
    ''' </summary>
    Private m_Cache As Dictionary(Of String, BitmapCacheItem) = New Dictionary(Of String, BitmapCacheItem)
    Private m_Thread As Thread
    ''' <summary>
    ''' Set only by DisposeInternal; the worker checks it before and after each wait.
    ''' </summary>
    Private m_Exit As Boolean
    Private m_Requests As Queue(Of BitmapCacheRequest) = New Queue(Of BitmapCacheRequest)
    ''' <summary>
    ''' Auto-reset, so several Set calls made before a wait wake the worker only once.
    ''' </summary>
    Private m_RequestReady As AutoResetEvent

    Private m_Device As GraphicsDevice

    ''' <summary>
    ''' Keys of entries that some holder still uses, minus registered-stream sources; an entry held
    ''' only by its document is not listed.
    ''' </summary>
    Public Function GetURLsInUse() As String()
        Dim urls = New Generic.List(Of String)
        SyncLock m_Cache
            For Each szKey As String In m_Cache.Keys
                If m_Cache(szKey).IsInUse Then
                    If szKey.StartsWith(RESOURCE_PREFIX) = False Then
                        urls.Add(szKey)
                    End If
                End If
            Next
        End SyncLock

        Return urls.ToArray
    End Function

    ''' <summary>
    ''' Callers must pass a source that is cached, because the dictionary indexer throws otherwise.
    ''' The returned array is the same reference that ReturnResources later matches on.
    ''' </summary>
    Public Function GetResources(ByVal source As String) As GraphicsBitmapResource()
        SyncLock m_Cache
            Return m_Cache(source).Resources
        End SyncLock
    End Function

    ''' <summary>
    ''' Writes the first frame's raw bytes to a new temp file whose name is a random name, a dot and
    ''' the source's file name, so C:\img\a.png yields a name ending in .a.png. Returns source
    ''' unchanged when the entry, its frames or its bytes are missing. Nothing here deletes the
    ''' file.
    ''' </summary>
    Public Function GetPreviewFilename(ByVal source As String) As String
        SyncLock m_Cache
            If m_Cache.ContainsKey(source) Then
                Dim v = m_Cache(source)
                If v.Resources IsNot Nothing AndAlso v.Resources.Length() <> 0 AndAlso v.Resources(0).SourceData IsNot Nothing Then
                    Dim szFilename As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()) & "." & IO.Path.GetFileName(source)
                    IO.File.WriteAllBytes(szFilename, v.Resources(0).SourceData)
                    Return szFilename
                End If

            End If
        End SyncLock
        Return source
    End Function

    ''' <summary>
    ''' Runs on the worker thread and receives either the shared frame array or Nothing when nothing
    ''' could be loaded.
    ''' </summary>
    Public Delegate Sub BitmapCallback(ByVal source As String, ByVal r As GraphicsBitmapResource())

    ''' <summary>
    ''' Returns at once; the result arrives later through callback. A repeated request for a cached
    ''' source is answered from the cache without loading again.
    ''' </summary>
    Public Sub RequestResource(ByVal source As String, ByVal callback As BitmapCallback)
        SyncLock m_Requests
            Dim req = New BitmapCacheRequest
            req.Source = source
            req.Callback = callback
            m_Requests.Enqueue(req)
            m_RequestReady.Set()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Serves queued requests one at a time: it reuses a cached entry or builds frames, then caches
    ''' them and delivers them. An exception that escapes the per-request handling ends the loop and
    ''' the thread.
    ''' </summary>
    Private Sub _RequestThread()
        Try
            Do While m_Exit = False
                ' Waits only when the queue is empty, because one auto-reset signal can stand for
                ' several queued requests.
                If m_Requests.Count = 0 Then
                    m_RequestReady.WaitOne()
                End If
                ' DisposeInternal sets m_Exit before signalling, so a woken worker leaves without
                ' serving what is left in the queue.
                If m_Exit Then Exit Do
                Dim req As BitmapCacheRequest = Nothing
                SyncLock m_Requests
                    If m_Requests.Count > 0 Then
                        req = m_Requests.Dequeue()
                    End If
                End SyncLock
                If req IsNot Nothing Then
                    Dim ii As BitmapCacheItem = Nothing
                    Try
                        SyncLock m_Cache
                            If m_Cache.ContainsKey(req.Source) Then
                                ii = m_Cache(req.Source)
                                ' A reference is taken only for a non-empty entry, which matches
                                ' the Finally block: it delivers only such entries and answers an
                                ' empty one with Nothing.
                                If ii.Resources IsNot Nothing AndAlso ii.Resources.Length() <> 0 Then ii.AddRef()
                                GraphicsLogging.WriteInfo(req.Source, "BitmapCache.Existing")
                            End If
                        End SyncLock
                        If ii Is Nothing Then
                            Dim files = New Generic.List(Of String)()
                            Dim sourceUri = New Uri(req.Source, UriKind.RelativeOrAbsolute)
                            ' Only absolute file URIs are probed for a numbered sequence. Every
                            ' other source, including resource: names, is loaded as a single item.
                            If sourceUri.IsAbsoluteUri AndAlso sourceUri.Scheme = Uri.UriSchemeFile Then
                                Dim szFilename As String = sourceUri.LocalPath()
                                Dim fileBase = IO.Path.GetFileNameWithoutExtension(szFilename)
                                Dim digitCount As Integer = 0
                                Dim digits As String = ""
                                ' Scans backwards for the trailing run of digits in the name
                                ' without its extension; walk007 gives digits 007 and digitCount
                                ' 3.
                                For i = fileBase.Length - 1 To 0 Step -1
                                    Dim c = fileBase(i)
                                    If Char.IsNumber(c) = False Then Exit For
                                    digitCount = digitCount + 1
                                    digits = c & digits
                                Next
                                If digitCount > 0 Then
                                    Dim frame As Integer = 0
                                    ' If the run does not parse, for example because it is too
                                    ' long for Integer, the file is loaded on its own.
                                    If Integer.TryParse(digits, frame) Then
                                        fileBase = fileBase.Substring(0, fileBase.Length - digitCount)
                                        Dim path = IO.Path.GetDirectoryName(szFilename)
                                        Dim extension = IO.Path.GetExtension(szFilename)
                                        ' Zero padding keeps the original width, so with fmt 000
                                        ' frame 8 becomes 008.
                                        Dim fmt As String = New String("0"c, digitCount)
                                        ' Collects consecutive frames from the given number up to
                                        ' the first missing file: walk007.png, walk008.png and so
                                        ' on. Lower numbers are not included, and a gap ends the
                                        ' sequence.
                                        Do
                                            Dim szCheckFile As String = path & "\" & fileBase & frame.ToString(fmt) & extension
                                            If IO.File.Exists(szCheckFile) = False Then Exit Do
                                            files.Add(szCheckFile)
                                            frame = frame + 1
                                        Loop
                                    End If
                                End If
                                ' Reached with an empty list when the name has no trailing number
                                ' or the named file itself is absent. The named file is then
                                ' loaded alone, so a missing file shows up as a CreateBitmap
                                ' error.
                                If files.Count = 0 Then
                                    files.Add(szFilename)
                                End If
                            Else

                                files.Add(req.Source)

                            End If

                            Dim bmps = New Generic.List(Of GraphicsBitmapResource)
                            ' A frame that fails to load is logged and skipped, so a sequence can
                            ' come back shorter. If every frame fails, the array is empty and the
                            ' request is answered with Nothing.
                            For Each szFilename In files
                                Try
                                    Dim gb As GraphicsBitmapResource = CreateBitmap(szFilename)
                                    gb.Shared = True
                                    bmps.Add(gb)
                                Catch ex As Exception
                                    GraphicsLogging.WriteError(ex, "BitmapCache.Create: " & szFilename)
                                End Try
                            Next
                            ' A new item starts with a count of zero; its reference is taken when
                            ' the Finally block inserts it.
                            ii = New BitmapCacheItem
                            ii.Source = req.Source
                            ii.Resources = bmps.ToArray()
                        End If
                    Catch ex As Exception
                        GraphicsLogging.WriteError(ex, "BitmapCache.Request: " & req.Source)
                    Finally
                        Try
                            ' Runs even after a loading exception, so such a request is still
                            ' answered, with Nothing when no frames were built.
                            If ii IsNot Nothing AndAlso ii.Resources IsNot Nothing AndAlso ii.Resources.Length() <> 0 Then
                                SyncLock m_Cache
                                    ' Another path may have cached the same source meanwhile.
                                    ' The existing entry is kept and delivered in that case.
                                    If m_Cache.ContainsKey(req.Source) = False Then
                                        m_Cache.Add(req.Source, ii)
                                        ' The count becomes 1 for this delivery. The entry holds
                                        ' no reference of its own, so it is removed as soon as its
                                        ' last holder returns it.
                                        ii.AddRef()
                                    ElseIf m_Cache(req.Source) IsNot ii Then
                                        ' The duplicate bitmaps built by this request are disposed
                                        ' before delivery switches to the cached entry.
                                        For Each br In ii.Resources
                                            br.Dispose()
                                        Next
                                        ii = m_Cache(req.Source)
                                        ii.AddRef()
                                    End If
                                End SyncLock
                                GraphicsLogging.WriteInfo(req.Source, "BitmapCache.Success")
                                ' Every successful delivery takes one reference, which the
                                ' receiver gives back through ReturnResources.
                                ' The callback runs on the worker thread, and any exception it
                                ' throws is logged so the loop keeps serving requests.
                                req.Callback(req.Source, ii.Resources)
                                GraphicsLogging.WriteInfo(req.Source, "BitmapCache.Callback")
                            Else
                                ' Nothing is cached in this case, so a later request for the same
                                ' source tries again.
                                req.Callback(req.Source, Nothing)
                                GraphicsLogging.WriteInfo(req.Source, "BitmapCache.SourceNotFound")
                            End If
                        Catch ex As Exception
                            GraphicsLogging.WriteError(ex, "BitmapCache.Callback")
                        End Try
                    End Try
                End If
            Loop
        Catch ex As Exception
            GraphicsLogging.WriteError(ex, "BitmapCache.Thread")
        End Try
    End Sub
    ''' <summary>
    ''' Named streams for resource: sources. The first stream registered under a name is kept and
    ''' later ones are ignored. CreateBitmap rewinds a stream each time it uses it.
    ''' </summary>
    Private m_Resources As Dictionary(Of String, IO.Stream) = New Dictionary(Of String, IO.Stream)
    Public Sub AddResource(ByVal szSource As String, ByVal s As IO.Stream)
        SyncLock m_Resources
            If m_Resources.ContainsKey(szSource) = False Then
                m_Resources.Add(szSource, s)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' For resource:name, the text between the first and second colon is lowercased (resource:Logo
    ''' gives logo) and the bitmap is created from that stream. The stream is rewound first because
    ''' the same stream serves every request. Unknown names and all other sources go to the device
    ''' overload that takes only the source.
    ''' </summary>
    Private Function CreateBitmap(ByVal szSource As String) As GraphicsBitmapResource
        If szSource IsNot Nothing AndAlso szSource.ToLower.StartsWith(RESOURCE_PREFIX) Then
            Dim nme As String = szSource.Split(":"c)(1).ToLower()
            ' The lock is held while the device reads the shared stream.
            SyncLock m_Resources
                If m_Resources.ContainsKey(nme) Then
                    Dim s As IO.Stream = m_Resources(nme)
                    s.Position = 0
                    Return m_Device.CreateBitmap(szSource, s)
                End If
            End SyncLock
        End If
        Return m_Device.CreateBitmap(szSource)
    End Function

    ''' <summary>
    ''' Registers bitmaps a document already holds under szFilename. A new entry is marked as
    ''' document-owned with a count of 1. For an existing entry the given array is not stored, and
    ''' one reference is added.
    ''' </summary>
    Public Sub AddFromDocument(ByVal szFilename As String, ByVal r As GraphicsBitmapResource())
        SyncLock m_Cache
            If m_Cache.ContainsKey(szFilename) = False Then
                Dim ii = New BitmapCacheItem
                ii.Source = szFilename
                ii.Resources = r
                ii.AddRefFromDocument()
                m_Cache.Add(szFilename, ii)
            Else
                m_Cache(szFilename).AddRef()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Drops one reference for szFilename; if that was the last one, the entry is disposed and
    ''' removed.
    ''' </summary>
    Public Sub RemoveFromDocument(ByVal szFilename As String)
        SyncLock m_Cache
            If m_Cache.ContainsKey(szFilename) Then
                Dim ii = m_Cache(szFilename)
                ReturnResources(ii)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Callers must hold the m_Cache lock. At zero, this disposes every frame and removes the
    ''' entry, so a later request for that source builds it again.
    ''' </summary>
    Private Sub ReturnResources(ByVal ii As BitmapCacheItem)
        If ii.Release() Then
            GraphicsLogging.WriteInfo(ii.Source, "BitmapCache.ReturnResources")
            For Each br In ii.Resources
                br.Dispose()
            Next
            m_Cache.Remove(ii.Source)
        End If
    End Sub
    ''' <summary>
    ''' Matches by array identity, so callers must pass back the exact array they were given; an
    ''' array that is not found is ignored.
    ''' </summary>
    Public Sub ReturnResources(ByVal r As GraphicsBitmapResource())
        SyncLock m_Cache
            For Each ii In m_Cache.Values.ToArray()
                If ii.Resources Is r Then
                    ReturnResources(ii)
                    Return
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' The worker is a background thread, so it does not keep the process alive if DisposeInternal
    ''' is never called.
    ''' </summary>
    Public Sub New(ByVal d As GraphicsDevice)
        m_Device = d
        m_RequestReady = New AutoResetEvent(False)
        m_Thread = New Thread(AddressOf _RequestThread)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub
    ''' <summary>
    ''' Stops the worker before it touches the cache: m_Exit plus the signal wakes a waiting worker,
    ''' and Join waits for any request in progress, including its callback. Cached frames are then
    ''' disposed whatever their reference counts.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        If m_Thread IsNot Nothing Then
            m_Exit = True
            m_RequestReady.Set()
            m_Thread.Join()
            m_RequestReady.Close()
            m_Thread = Nothing
            m_RequestReady = Nothing
        End If
        If m_Cache IsNot Nothing Then
            For Each br In m_Cache.Values
                If br IsNot Nothing Then
                    For Each bbb In br.Resources
                        bbb.Dispose()
                    Next
                End If
            Next
            m_Cache.Clear()
            m_Cache = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub
End Class

''' <summary>
''' A bitmap element in a composition. Its frames come from the device's bitmap cache, and Position
''' chooses which frame CreateResource returns.
''' </summary>
<GraphicsXMLAttribute("Bitmap", True)>
Public Class GraphicsBitmapSource
    Inherits GraphicsBitmap
    Public Const SOURCE_PROPERTY As String = "Source"
    Public Const POSITION_PROPERTY = "Position"
    Public Const POSITION_MODE_PROPERTY = "PositionMode"


    ''' <summary>
    ''' Set when a request is issued so that CreateResource does not queue another on every call. A
    ''' successful callback or a Source change from outside clears it.
    ''' </summary>
    Private m_PendingRequest As Boolean = False

    ''' <summary>
    ''' The shared array delivered by the cache. This element holds one cache reference for it until
    ''' ClearFrames returns it.
    ''' </summary>
    Private m_Frames As GraphicsBitmapResource()
    Private m_Frame As Integer = 0
    ''' <summary>
    ''' True while this class assigns Source itself, so OnPropertyChanged does not clear the frames
    ''' that were just set.
    ''' </summary>
    Private m_Updating As Boolean = False
    ''' <summary>
    ''' Guards m_Frames in CreateResource and ClearFrames; other readers copy the array into a local
    ''' first.
    ''' </summary>
    Private m_FramesSync As Object = New Object


    ''' <summary>
    ''' Copies only property values. The clone loads its frames through its own request and holds
    ''' its own cache reference.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return New GraphicsBitmapSource(m_Composition) With
                    {
                      .Source = Source,
                      .Position = Position,
                      .PositionMode = PositionMode
                    }
    End Function
    ''' <summary>
    ''' Size of the first frame, or GraphicsSize.Empty before any frames arrive.
    ''' </summary>
    Public ReadOnly Property NativeSize() As GraphicsEngine.GraphicsSize
        Get
            If m_Frames IsNot Nothing AndAlso m_Frames.Length() <> 0 Then
                Return m_Frames(0).Size
            End If
            Return GraphicsSize.Empty
        End Get
    End Property
    Public Property Source() As String
        Get
            Return GetProperty(GraphicsBitmapSource.SOURCE_PROPERTY).Value
        End Get
        Set(ByVal value As String)
            GetProperty(GraphicsBitmapSource.SOURCE_PROPERTY).Value = value
        End Set
    End Property
    Public Property Position() As Single
        Get
            Return GetProperty(GraphicsBitmapSource.POSITION_PROPERTY).Value
        End Get
        Set(ByVal value As Single)
            GetProperty(GraphicsBitmapSource.POSITION_PROPERTY).Value = value
        End Set
    End Property
    Public Property PositionMode() As GraphicsBitmapPositionMode
        Get
            Return GetProperty(GraphicsBitmapSource.POSITION_MODE_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsBitmapPositionMode)
            GetProperty(GraphicsBitmapSource.POSITION_MODE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the current frame once frames are loaded. Otherwise it issues at most one cache
    ''' request per pending cycle and returns Nothing until the callback stores frames. With an
    ''' empty Source the flag is still set, and nothing is requested until a Source change clears
    ''' it.
    ''' </summary>
    Protected Overrides Function CreateResource() As GraphicsResource
        SyncLock m_FramesSync
            Dim bmps = m_Frames
            If bmps IsNot Nothing Then
                If bmps(m_Frame) IsNot Nothing Then
                    Return bmps(m_Frame)
                End If
            End If
        End SyncLock
        If m_PendingRequest = False Then
            m_PendingRequest = True
            Dim szSource = Source
            If String.IsNullOrEmpty(szSource) = False Then
                m_Composition.Device.BitmapCache.RequestResource(szSource, AddressOf _BitmapCallback)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs on the cache worker thread. A result for a Source that has since changed is
    ''' handed back to the cache.
    ''' </summary>
    Private Sub _BitmapCallback(ByVal source As String, ByVal bitmaps As GraphicsBitmapResource())
        If source = Me.Source Then
            ' SetSource returns any earlier frames to the cache and keeps the reference that came
            ' with this delivery.
            SetSource(source, bitmaps)
            ' After a failed load the flag stays set, so CreateResource does not retry until
            ' Source changes.
            If Not bitmaps Is Nothing Then
                m_PendingRequest = False
            End If
        ElseIf bitmaps IsNot Nothing Then
            m_Composition.Device.BitmapCache.ReturnResources(bitmaps)
        End If
    End Sub

    ''' <summary>
    ''' True from the moment a request is issued until a successful callback or an outside Source
    ''' change; it stays True after a failed load.
    ''' </summary>
    Public ReadOnly Property Pending() As Boolean
        Get
            Return m_PendingRequest
        End Get
    End Property

    ''' <summary>
    ''' Polls every 50 ms on the calling thread and issues no request itself, so it can succeed only
    ''' after CreateResource has requested the Source. A timeout of zero or less returns False at
    ''' once.
    ''' </summary>
    Public Function WaitForImage(ByVal timeoutMilliseconds As Integer) As Boolean
        Dim sw = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < timeoutMilliseconds
            ' Reads m_Frames once so that the null check and the length check apply to the same
            ' array.
            Dim bmps = m_Frames
            If bmps IsNot Nothing AndAlso bmps.Length() <> 0 Then
                Return True
            End If
            Thread.Sleep(50)
        End While
        Return False
    End Function
    ''' <summary>
    ''' Returns the cache reference and leaves the shared list that ResetAll scans.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        ClearFrames()
        RemoveInstance(Me)
        MyBase.DisposeInternal()
    End Sub


    Public Event SourceChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Every live instance, added by the constructor and removed on dispose, so ResetAll can reach
    ''' each element that shows a given source.
    ''' </summary>
    Private Shared m_Instances As New Generic.List(Of GraphicsBitmapSource)
    Private Shared m_InstanceLock As New GraphicsLock
    Private Shared Sub AddInstance(ByVal src As GraphicsBitmapSource)
        SyncLock m_InstanceLock
            m_Instances.Add(src)
        End SyncLock
    End Sub
    Private Shared Sub RemoveInstance(ByVal src As GraphicsBitmapSource)
        SyncLock m_InstanceLock
            If m_Instances.Contains(src) Then
                m_Instances.Remove(src)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Makes every element that shows src load it again. ClearSource returns each element's frames,
    ''' and the cache disposes the entry only once every holder has returned it. The matches are
    ''' collected under the lock, and Source is reassigned only after the lock is released.
    ''' </summary>
    Public Shared Sub ResetAll(ByVal src As String)
        Dim adj = New List(Of GraphicsBitmapSource)
        SyncLock m_InstanceLock
            For Each ins In m_Instances
                If ins.Source = src Then
                    ins.ClearSource()
                    adj.Add(ins)
                End If
            Next
        End SyncLock
        For Each a In adj
            a.Source = src
        Next
    End Sub
    Protected Sub OnSourceChanged()
        RaiseEvent SourceChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns the held reference to the cache once: m_Frames is cleared afterwards, so a second
    ''' call has nothing to return. If the composition, device or cache is gone, the reference is
    ''' dropped without being returned.
    ''' </summary>
    Private Sub ClearFrames()
        SyncLock m_FramesSync
            If m_Frames IsNot Nothing AndAlso m_Frames.Length() <> 0 Then
                If m_Composition IsNot Nothing AndAlso
                   m_Composition.Device IsNot Nothing AndAlso
                  m_Composition.Device.BitmapCache IsNot Nothing Then
                    m_Composition.Device.BitmapCache.ReturnResources(m_Frames)
                End If
                m_Frame = 0
                m_Frames = Nothing
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Empties Source with m_Updating on, which leaves m_PendingRequest unchanged.
    ''' </summary>
    Public Sub ClearSource()
        ClearFrames()
        m_Updating = True
        Source = ""
        m_Updating = False

    End Sub
    ''' <summary>
    ''' Installs frames for szSource. It returns the earlier frames, sets Source with m_Updating on
    ''' so OnPropertyChanged keeps the new frames and the pending flag, picks the frame for the
    ''' current Position, and then invalidates and raises both notifications. bitmaps may be
    ''' Nothing, which leaves the element without frames.
    ''' </summary>
    Public Sub SetSource(ByVal szSource As String, ByVal bitmaps As GraphicsBitmapResource())
        ClearFrames()
        m_Updating = True
        Source = szSource
        m_Updating = False
        m_Frames = bitmaps
        UpdatePosition()
        Invalidate()
        MyBase.OnPropertyChanged(New GraphicsPropertyEventArgs(GetProperty(SOURCE_PROPERTY)))
        OnSourceChanged()
    End Sub

    ''' <summary>
    ''' Registers the instance first. Source starts empty, Position at 0 and PositionMode at
    ''' Stretched.
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddInstance(Me)
        AddProperty(SOURCE_PROPERTY, "")
        AddProperty(POSITION_PROPERTY, 0.0F)
        AddProperty(POSITION_MODE_PROPERTY, GraphicsBitmapPositionMode.Stretched)
        GetProperty(POSITION_PROPERTY).StaticOnly = True
    End Sub
    ''' <summary>
    ''' Maps Position to a frame index. In Stretched mode the range 0 to 1 spans every frame. In
    ''' other modes only the direction of change from the previous value matters: it moves one frame
    ''' back or forward, Looped wraps past the end to 0, and the result is clamped to the array.
    ''' </summary>
    Private Sub UpdatePosition()
        Dim bmps = m_Frames
        If bmps IsNot Nothing Then
            Dim mode As GraphicsBitmapPositionMode = PositionMode
            Dim gp = GetProperty(POSITION_PROPERTY)
            Dim pos As Single = gp.Value
            If pos < 0 Then
                pos = 0.0F
            End If
            ' A value above 1 starts again at 0 rather than stopping on the last frame.
            If pos > 1.0F Then
                pos = 0.0F
            End If
            ' Writes the corrected value back so the property agrees with the frame shown.
            If pos <> gp.Value Then
                gp.SetValue(pos, gp.CurrentChangeSource, False)
            End If
            Dim frame As Integer = 0
            ' Position 0 shows the first frame in every mode.
            If pos > 0.0F Then
                If mode = GraphicsBitmapPositionMode.Stretched Then
                    ' With 10 frames, 0.75 gives 9 * 0.75 = 6.75, which the implicit conversion
                    ' rounds to 7.
                    frame = (bmps.Length() - 1) * pos
                Else
                    Dim prev As Single = gp.PreviousValue
                    If prev > pos Then
                        frame = m_Frame - 1
                    Else
                        If prev < pos Then
                            frame = m_Frame + 1
                            ' With 5 frames and m_Frame at 4, a rise gives 5, which Looped turns
                            ' into 0 and other modes clamp to 4 below.
                            If mode = GraphicsBitmapPositionMode.Looped AndAlso frame >= bmps.Length() Then
                                frame = 0
                            End If
                        End If
                    End If
                End If
                ' Covers a step back from frame 0.
                If frame < 0 Then
                    frame = 0
                End If
                If frame >= bmps.Length() Then
                    frame = bmps.Length() - 1
                End If
            End If


            ' Invalidates only when the frame shown actually changes.
            If frame <> m_Frame Then
                m_Frame = frame
                Invalidate()
            End If
        End If
    End Sub
    Public ReadOnly Property FrameCount() As Integer
        Get
            Dim bmps As GraphicsBitmapResource() = m_Frames
            If bmps IsNot Nothing Then
                Return bmps.Length()
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' A Source set from outside returns the current frames and clears the pending flag, so the
    ''' next CreateResource requests the new source. A Position change chooses the frame again.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim prop As GraphicsProperty = e.Property
        If prop.Name = GraphicsBitmapSource.SOURCE_PROPERTY Then
            If m_Updating = False Then
                ClearFrames()
                m_PendingRequest = False
            End If

        ElseIf prop.Name = GraphicsBitmapSource.POSITION_PROPERTY Then
            UpdatePosition()
        End If
        MyBase.OnPropertyChanged(e)
    End Sub
    Public Overrides Function ToString() As String
        Return Source
    End Function

End Class
