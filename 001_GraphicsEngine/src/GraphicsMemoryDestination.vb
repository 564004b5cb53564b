''' <summary>
''' Copies rendered frames into a pool of five readable surfaces for a consumer on another thread.
''' The first FrameRendered sizes the pool from the render target and puts every surface in the
''' write queue. After that, each frame takes a free surface, copies the target into it, moves it to
''' the read queue and signals the event; if no surface is free, the frame is skipped but FrameReady
''' is still raised. GetSurface blocks until a frame is queued and holds one surface at a time, so
''' Lock and Unlock must alternate, with Unlock returning the surface to the write queue.
''' </summary>
Public Class GraphicsMemoryDestination
    Inherits GraphicsDestination

    Private m_LocalSurfaces() As GraphicsSurface
    Private m_WriteQueue As New Queue(Of GraphicsSurface)
    Private m_ReadQueue As New Queue(Of GraphicsSurface)
    Private m_Context As GraphicsContext
    Private m_Size As GraphicsSize
    Private m_ReadyEvent As New Threading.AutoResetEvent(False)
    Private m_CurrentSurface As GraphicsSurface

    Protected Overrides Sub DisposeInternal()
        If m_LocalSurfaces IsNot Nothing Then
            For Each i As GraphicsSurface In m_LocalSurfaces
                If i IsNot Nothing Then
                    i.Dispose()
                End If
            Next
            m_LocalSurfaces = Nothing
        End If

        If m_WriteQueue IsNot Nothing Then
            m_WriteQueue.Clear()
        End If

        If m_ReadQueue IsNot Nothing Then
            m_ReadQueue.Clear()
        End If

        If m_ReadyEvent IsNot Nothing Then
            m_ReadyEvent.Close()
            m_ReadyEvent = Nothing
        End If

        m_CurrentSurface = Nothing

        m_Context = Nothing

        MyBase.DisposeInternal()
    End Sub

    Public Overrides Sub FrameRendered(rt As GraphicsRenderTarget)
        CreateSurface(rt)

        Dim surface As GraphicsSurface = Nothing
        SyncLock (m_WriteQueue)
            If m_WriteQueue.Count > 0 Then
                surface = m_WriteQueue.Dequeue
            End If
        End SyncLock

        If surface IsNot Nothing Then
            m_Context.CopySurface(rt.Surface, surface)

            SyncLock (m_ReadQueue)
                m_ReadQueue.Enqueue(surface)
            End SyncLock

            m_ReadyEvent.Set()
        End If
        RaiseEvent FrameReady(Me, New EventArgs)
    End Sub

    Public Sub New(ByVal dev As GraphicsDevice)
        MyBase.New(dev)
        m_Context = dev.GetContext
    End Sub

    Private Sub CreateSurface(ByVal rt As GraphicsRenderTarget)
        If m_Size = GraphicsSize.Empty Then
            m_Size = rt.Surface.Size
            m_LocalSurfaces = New GraphicsSurface(4) {}
            For i As Integer = 0 To m_LocalSurfaces.Length - 1
                Dim sp As GraphicsSurfaceProperties = Nothing
                sp.Size = m_Size
                sp.Type = GraphicsSurfaceType.Read
                m_LocalSurfaces(i) = m_Device.CreateSurface(sp)
                SyncLock (m_WriteQueue)
                    m_WriteQueue.Enqueue(m_LocalSurfaces(i))
                End SyncLock
            Next
        End If
    End Sub

    Public ReadOnly Property ReadyCount As Integer
        Get
            Return m_ReadQueue.Count
        End Get
    End Property


    Public Event FrameReady As EventHandler

    Public Function Lock() As GraphicsData
        GetSurface()
        If m_CurrentSurface IsNot Nothing Then
            Dim data As IntPtr = m_CurrentSurface.Lock
            Return New GraphicsData With {.Size = m_CurrentSurface.Size, .Stride = m_CurrentSurface.Stride, .Data = data}
        End If
        Return Nothing
    End Function

    Public Sub Unlock()
        If m_CurrentSurface IsNot Nothing Then
            m_CurrentSurface.Unlock()
            ReturnSurface()
        End If
    End Sub

    Public Function GetSurface() As GraphicsSurface
        If m_CurrentSurface IsNot Nothing Then
            Throw New GraphicsException("Already locked")
        End If

        Do While m_ReadQueue.Count = 0
            m_ReadyEvent.WaitOne()
        Loop

        SyncLock (m_ReadQueue)
            If m_ReadQueue.Count > 0 Then
                m_CurrentSurface = m_ReadQueue.Dequeue
            End If
        End SyncLock

        Return m_CurrentSurface
    End Function

    Public Sub ReturnSurface()
        If m_CurrentSurface IsNot Nothing Then
            SyncLock (m_WriteQueue)
                m_WriteQueue.Enqueue(m_CurrentSurface)
            End SyncLock

            m_CurrentSurface = Nothing
        End If
    End Sub


End Class
