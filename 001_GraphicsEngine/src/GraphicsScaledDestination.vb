' Takes each rendered frame from a render target and draws it into a fixed-size, low-quality
' surface. It then copies that surface into a readable one and serializes it to a byte array for
' GetData callers and FrameReady handlers. Both surfaces are created on the first frame from the
' source surface's properties, with size and quality overridden. An auto-reset event lets GetData
' wait until the first frame arrives.
Imports System.IO
Imports System.Threading

''' <summary>
''' GraphicsDestination used to stream data from a render target
''' </summary>
Public Class GraphicsScaledDestination
    Inherits GraphicsDestination
    Private m_Size As GraphicsSize
    Private m_System As GraphicsSurface
    Private m_RenderTarget As GraphicsSurface
    Private m_Context As GraphicsContext
    Private m_Data As Byte()
    Private m_WaitEvent As AutoResetEvent

    Public Sub New(ByVal dev As GraphicsDevice, ByVal sz As GraphicsSize)
        MyBase.New(dev)
        m_Size = sz
        Me.m_Context = Me.m_Device.GetContext()
        m_WaitEvent = New AutoResetEvent(False)
        AddDisp(m_WaitEvent)
    End Sub
    Private Sub CreateSurfaces(ByVal rt As GraphicsRenderTarget)
        If m_System Is Nothing Then
            Dim props As GraphicsSurfaceProperties = rt.Surface.Properties
            props.Size = m_Size
            props.Quality = GraphicsQuality.Low
            m_RenderTarget = m_Device.CreateSurface(props)
            AddDisp(m_RenderTarget)
            props.Type = GraphicsSurfaceType.Read
            m_System = m_Device.CreateSurface(props)
            AddDisp(m_System)
        End If
    End Sub

    Public Function GetData() As Byte()

        If m_Data Is Nothing Then
            ' Waits only while no frame has ever been stored. If no frame arrives within two
            ' seconds, it returns Nothing; once a frame exists, every call returns the latest
            ' buffer at once.
            m_WaitEvent.WaitOne(2000)
        End If
        Return m_Data

    End Function

    Public Overrides Sub FrameRendered(ByVal rt As GraphicsRenderTarget)
        CreateSurfaces(rt)
        Using bmp As GraphicsBitmapResource = m_Device.CreateBitmap(rt.Surface)
            m_Context.BeginRender(m_RenderTarget)
            Dim data As New GraphicsBitmapProperties
            data.Bitmap = bmp
            data.Opacity = 1
            data.Source = New GraphicsRectangleF(0, 0, 1, 1)
            data.Destination = New GraphicsRectangleF(0, 0, 1, 1)
            m_Context.DrawBitmap(data)
            m_Context.EndRender()
            m_Context.CopySurface(m_RenderTarget, m_System)

            Using m As New System.IO.MemoryStream()
                m_System.ToStream(m)

                m_Data = m.ToArray()
            End Using
            m_WaitEvent.Set()

            RaiseEvent FrameReady(Me, New EventArgs())


        End Using
    End Sub
    Public Event FrameReady As EventHandler

End Class
