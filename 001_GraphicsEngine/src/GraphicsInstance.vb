Imports System.IO

#If GRAPHICS_EDITOR = 1 Then
''' <summary>
''' Holds the composition for one editor view and delivers its composed frames to registered
''' destinations, with optional grid and safe-area overlays.
''' </summary>
Public Class GraphicsInstance
    Inherits GraphicsBase

    Public WithEvents m_Composition As GraphicsComposition
    ''' <summary>
    ''' The SizeChanged event of the window destination is handled below and triggers a redraw.
    ''' </summary>
    Public WithEvents m_WindowDestination As GraphicsSwapChainDestination

    Private m_Grid As GraphicsObject
    ''' <summary>
    ''' Starts at (0,0,1); SetPanZoom only accepts vectors whose Z is above zero.
    ''' </summary>
    Private m_PanZoom As New GraphicsVector(0, 0, 1)

    Private m_Document As GraphicsDocument
    Private m_Factory As GraphicsFactory
    Private m_Context As GraphicsContext

    Private m_CompositionTarget As GraphicsRenderTarget
    Private m_Destinations As New List(Of GraphicsDestination)
    ''' <summary>
    ''' Set by Compose when a new frame was composed, and cleared by Present once that frame has
    ''' been handed to the destinations.
    ''' </summary>
    Private m_Invalidated As Boolean = False

    Private m_SafeAreas As GraphicsObject
    Private m_GridVisible As Boolean = False
    Private m_SafeAreasVisible As Boolean = False
    ''' <summary>
    ''' Set by the TimelinesCompleted handler and consumed by Present, but only on a pass with no
    ''' new frame to deliver.
    ''' </summary>
    Private m_PendingTimelineCompleted As Boolean = False

    Public Property GridVisible As Boolean
        Get
            Return m_GridVisible
        End Get
        Set(value As Boolean)
            m_GridVisible = value
        End Set
    End Property

    Public Property SafeAreasVisible As Boolean
        Get
            Return m_SafeAreasVisible
        End Get
        Set(value As Boolean)
            m_SafeAreasVisible = value
        End Set
    End Property


    Public ReadOnly Property Factory As GraphicsFactory
        Get
            Return m_Factory
        End Get
    End Property

    ''' <summary>
    ''' The document size is read before the dispatcher call, so the grid and safe-area overlays
    ''' start at the document's dimensions. RefreshZoom needs the render target created inside the
    ''' Invoke. Registering with the renderer comes last, so the renderer only sees a fully built
    ''' instance.
    ''' </summary>
    Friend Sub New(ByVal f As GraphicsFactory, ByVal d As GraphicsDocument)
        m_Factory = f
        m_Document = d
        AddDisp(m_Document)

        Dim sz As GraphicsSize = m_Document.Size
        GraphicsDispatcher.Current.Invoke(Sub()
                                              m_Composition = New GraphicsComposition(m_Factory.Device, m_Document)
                                              m_Context = m_Factory.Device.GetContext
                                              m_CompositionTarget = m_Composition.CreateRenderTarget(GraphicsPixelFormat.BGRA)
                                              m_Grid = New GridObject(m_Composition)
                                              m_Grid.Width = sz.Width
                                              m_Grid.Height = sz.Height

                                              m_SafeAreas = New SafeAreaObject(m_Composition)
                                              m_SafeAreas.Width = sz.Width
                                              m_SafeAreas.Height = sz.Height
                                          End Sub)

        RefreshZoom()

        m_Factory.Renderer.AddInstance(Me)
    End Sub

    Public Sub UpdateDocument(d As GraphicsDocument)
        m_Document = d
        ' Only the document reference and an undo checkpoint change here; the composition built in
        ' the constructor is kept.
        m_Composition.Undo.Checkpoint()
    End Sub

    Public ReadOnly Property PanZoom As GraphicsVector
        Get
            Return m_PanZoom
        End Get
    End Property

    Public Sub SetPanZoom(z As GraphicsVector)
        ' An unchanged vector, or a Z of zero or below, is ignored.
        If m_PanZoom <> z And z.Z > 0 Then
            m_PanZoom = z
            ' The box runs from the origin to the document's current width and height, for example
            ' (0,0,0) to (1920,1080,0), so both overlays follow a document that was resized.
            Dim box As GraphicsCubeF = New GraphicsCubeF(GraphicsVector.Zero, New GraphicsVector(m_Document.Width, m_Document.Height, 0))
            m_Grid.Location = box.Location
            m_Grid.Dimensions = box.Dimensions

            m_SafeAreas.Location = box.Location
            m_SafeAreas.Dimensions = box.Dimensions

            RefreshZoom()
        End If
    End Sub

    Private Sub RefreshZoom()
        ' Invalidating after pushing the new pan and zoom makes the next Compose pass redraw with
        ' it.
        m_CompositionTarget.SetPanZoom(m_PanZoom)
        Invalidate()
    End Sub

    Public ReadOnly Property Size As GraphicsSize
        Get
            Return m_Document.Size
        End Get
    End Property

    Public ReadOnly Property Composition As GraphicsComposition
        Get
            Return m_Composition
        End Get
    End Property

    Public ReadOnly Property Target As GraphicsRenderTarget
        Get
            Return m_CompositionTarget
        End Get
    End Property

    Public ReadOnly Property Document As GraphicsDocument
        Get
            Return m_Document
        End Get
    End Property

    Public Sub Invalidate()
        m_Composition.Invalidate()
    End Sub

    ''' <summary>
    ''' Besides the top composition, every top-level LayerObject is marked for render and its own
    ''' nested composition is invalidated, so layer contents are redrawn too.
    ''' </summary>
    Public Sub InvalidateAll()
        m_Composition.Invalidate()

        For Each o As GraphicsObject In m_Composition.Objects
            If TypeOf (o) Is LayerObject Then
                Dim lo As LayerObject = CType(o, LayerObject)
                lo.Invalidate(InvalidatedType.Render)
                lo.Composition.Invalidate()
            End If
        Next
    End Sub

    Public Sub Render()
        Try
            ' The clock ticks before rendering so that animated objects draw at the advanced time;
            ' errors are logged so the render loop keeps running.
            m_Composition.GetClock.Tick()
            m_Composition.RenderObjects()
        Catch ex As Exception
            GraphicsLogging.WriteError(ex, "GraphicsInstance.Render")
        End Try
    End Sub

    Friend Sub Compose()
        ' Nothing is composed unless the composition is invalid, so idle views cost nothing here.
        If m_Composition.Invalidated Then
            Try
                ' Set before the work starts, so Present still delivers the target even if
                ' composing throws partway.
                m_Invalidated = True

                ' The overlays draw their own content first, then are placed into the frame: the
                ' grid under the document's objects and the safe areas on top of them.
                If m_GridVisible Then
                    m_Grid.Render(m_Context)
                End If

                If m_SafeAreasVisible Then
                    m_SafeAreas.Render(m_Context)
                End If

                m_Composition.BeginCompose(m_CompositionTarget)
                If m_GridVisible Then
                    m_Composition.ComposeObject(m_Grid)
                End If
                m_Composition.ComposeObjects()

                If m_SafeAreasVisible Then
                    m_Composition.ComposeObject(m_SafeAreas)
                End If

                m_Composition.EndCompose()
            Catch ex As Exception
                GraphicsLogging.WriteError(ex, "GraphicsInstance.Compose")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a newly composed frame was sent out. Timeline completion is reported
    ''' on a later idle pass, and its flag is cleared before notifying, so each completion is
    ''' reported once.
    ''' </summary>
    Friend Function Present() As Boolean
        If m_Invalidated Then
            Try
                ' The lock keeps AddDestination and RemoveDestination from changing the list while
                ' it is being enumerated.
                SyncLock (m_Destinations)
                    For Each de As GraphicsDestination In m_Destinations
                        de.FrameRendered(m_CompositionTarget)
                    Next
                End SyncLock
            Catch ex As Exception
                GraphicsLogging.WriteError(ex, "GraphicsInstance.Present")
            End Try
            ' Cleared even when a destination threw, so the same frame is not sent again on the
            ' next pass.
            m_Invalidated = False
            Return True
        Else
            If m_PendingTimelineCompleted Then
                m_PendingTimelineCompleted = False

                Try
                    SyncLock (m_Destinations)
                        For Each de As GraphicsDestination In m_Destinations
                            de.TimelineCompleted()
                        Next
                    End SyncLock
                Catch ex As Exception
                    GraphicsLogging.WriteError(ex, "GraphicsInstance.Present")
                End Try
            End If
            Return False
        End If
    End Function

    Public Sub AddDestination(ByVal d As GraphicsDestination)
        SyncLock (m_Destinations)
            ' Adding a destination that is already registered does nothing, so it never receives a
            ' frame twice.
            If m_Destinations.Contains(d) = False Then
                m_Destinations.Add(d)
            End If
        End SyncLock
    End Sub

    Public Sub RemoveDestination(ByVal d As GraphicsDestination)
        SyncLock (m_Destinations)
            If m_Destinations.Contains(d) Then
                m_Destinations.Remove(d)
            End If
        End SyncLock
    End Sub

    Public Sub SetWindowDestination(ByVal w As GraphicsWindow)
        ' The old window destination is unregistered before it is disposed, so Present cannot hand
        ' a frame to a disposed swap chain.
        GraphicsDispatcher.Current.Invoke(Sub()
                                              If m_WindowDestination IsNot Nothing Then
                                                  RemoveDestination(m_WindowDestination)
                                                  m_WindowDestination.Dispose()
                                                  m_WindowDestination = Nothing
                                              End If
                                              m_WindowDestination = New GraphicsSwapChainDestination(m_Factory.Device, w)
                                              AddDestination(m_WindowDestination)
                                          End Sub)
    End Sub

    Public Sub SaveSnapshot(filename As String)
        ' FileMode.Create overwrites an existing file; the snapshot is taken at the composition's
        ' full size without the grid.
        Using f As New FileStream(filename, FileMode.Create)
            Dim b() As Byte = CreateThumbnail(m_Composition.Size, False)
            f.Write(b, 0, b.Length)
        End Using
    End Sub

    ''' <summary>
    ''' The current overlay and pan/zoom state is saved and swapped for a neutral view with editor
    ''' visuals hidden. A scaled destination is registered only while its data is read, and the
    ''' Finally block restores the view and invalidates it again.
    ''' </summary>
    Public Function CreateThumbnail(sz As GraphicsSize, grid As Boolean) As Byte()
        Dim safestate As Boolean = Me.SafeAreasVisible
        Dim gridstate As Boolean = Me.GridVisible
        Dim pz As GraphicsVector = Me.PanZoom
        Try
            SafeAreasVisible = False
            GridVisible = grid
            SetPanZoom(New GraphicsVector(0, 0, 1))
            ' HideEditor is shared, so it affects every composition until it is reset in the
            ' Finally block.
            GraphicsCompositionRenderBase.HideEditor = True
            Using d As New GraphicsScaledDestination(m_Factory.Device, sz)
                AddDestination(d)
                Try
                    InvalidateAll()
                    Return d.GetData
                Finally
                    ' Unregistering here, inside the Using block, takes the destination out of the
                    ' list before it is disposed.
                    RemoveDestination(d)
                End Try
            End Using
        Finally
            SafeAreasVisible = safestate
            GridVisible = gridstate
            SetPanZoom(pz)
            GraphicsCompositionRenderBase.HideEditor = False
            InvalidateAll()
        End Try
    End Function

    Protected Overrides Sub DisposeInternal()
        ' Leaving the renderer first stops further Compose and Present calls on objects that are
        ' about to be disposed.
        m_Factory.Renderer.RemoveInstance(Me)
        DisposeMTA()
        MyBase.DisposeInternal()
    End Sub

    Private Sub DisposeMTA()
        ' When called on an STA thread, the method runs itself again through the dispatcher and
        ' returns, so the disposal below happens on the dispatcher thread where these objects were
        ' created. The composition is disposed last, after the objects built from it.
        If GraphicsDispatcher.IsThreadSTA Then
            GraphicsDispatcher.Current.Invoke(Sub()
                                                  DisposeMTA()
                                              End Sub)
            Return
        End If

        If m_Grid IsNot Nothing Then
            m_Grid.Dispose()
        End If

        If m_SafeAreas IsNot Nothing Then
            m_SafeAreas.Dispose()
        End If

        If m_CompositionTarget IsNot Nothing Then
            m_CompositionTarget.Dispose()
            m_CompositionTarget = Nothing
        End If

        If m_WindowDestination IsNot Nothing Then
            m_WindowDestination.Dispose()
            m_WindowDestination = Nothing
        End If

        If m_Composition IsNot Nothing Then
            m_Composition.Dispose()
            m_Composition = Nothing
        End If
    End Sub

    Private Sub m_WindowDestination_SizeChanged(sender As Object, e As EventArgs) Handles m_WindowDestination.SizeChanged
        Invalidate()
    End Sub

    Private Sub m_Composition_TimelinesCompleted(sender As Object, e As EventArgs) Handles m_Composition.TimelinesCompleted
        ' Only a flag is set here; the notification itself goes out from Present.
        m_PendingTimelineCompleted = True
    End Sub

End Class
#End If
