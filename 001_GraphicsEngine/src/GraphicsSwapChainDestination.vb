''' <summary>
''' Shows a rendered surface in a window by compositing it onto a plane and presenting it through a
''' swap chain made for that window. The constructor builds the swap chain, a composition and a
''' plane model with full opacity at the origin, and only then sizes them with SetDimensions, which
''' needs those objects to exist. Each FrameRendered call draws the given render target's surface
''' onto the plane between BeginCompose and EndCompose on the swap chain's own target, then presents
''' it. A swap-chain size change resizes the composition and the plane before SizeChanged is raised
''' again to this object's listeners.
''' </summary>
Public Class GraphicsSwapChainDestination
    Inherits GraphicsDestination
    Protected m_Window As GraphicsWindow

    Protected WithEvents m_SwapChain As GraphicsSwapChain
    Protected m_Context As GraphicsContext
    Protected m_Composition As GraphicsCompositionBase
    Protected m_Model As GraphicsModelProperties

    Public Sub New(ByVal dev As GraphicsDevice, ByVal w As GraphicsWindow)
        MyBase.New(dev)

        m_Window = w

        m_SwapChain = dev.CreateSwapChain(w)

        m_Context = m_Device.GetContext()

        m_Composition = New GraphicsCompositionBase(m_Device)

        m_Model = New GraphicsModelProperties()

        m_Model.Opacity = 1.0F

        m_Model.Transform = New GraphicsTransform(m_Composition)

        m_Model.Location = New GraphicsVector(0, 0, 0)

        m_Model.Perspective = GraphicsPerspective.Offset

        m_Model.Buffer = m_Device.CreateVertexBuffer(GraphicsVertexBufferResource.CreatePlane)

        SetDimensions()
    End Sub

    ''' <summary>
    ''' Resizes the composition to the window's client area and stretches the plane to exactly that
    ''' size at the origin, so the surface covers the whole client area.
    ''' </summary>
    Private Sub SetDimensions()
        m_Composition.Resize(m_Window.ClientSize)

        Dim rtSize As GraphicsSize = m_Window.ClientSize
        Dim ratio As Double = rtSize.Width / rtSize.Height

        Dim adjustedSize As GraphicsSize = GraphicsSize.Empty
        Dim adjustedLocation As GraphicsVector2 = GraphicsVector2.Zero

        adjustedLocation.X = 0
        adjustedLocation.Y = 0

        adjustedSize.Width = rtSize.Width
        adjustedSize.Height = rtSize.Height

        m_Model.Dimensions = New GraphicsVector(adjustedSize.Width, adjustedSize.Height, 0)
        m_Model.Location = New GraphicsVector(adjustedLocation.X, adjustedLocation.Y, 0)
    End Sub

    ''' <summary>
    ''' Compares the client size with a render-target size along one axis. After SetDimensions the
    ''' plane width equals the client width, so the width axis is used. Example: client 800 by 600
    ''' and rtSize 400 by 300 give 800 / 400 = 2.
    ''' </summary>
    Public Function GetZoomRatio(ByVal rtSize As GraphicsSize) As Single
        Dim ratio As Single

        If m_Model.Dimensions.X = m_Window.ClientSize.Width Then
            ratio = m_Window.ClientSize.Width / rtSize.Width
        Else
            ratio = m_Window.ClientSize.Height / rtSize.Height
        End If
        Return ratio
    End Function

    ''' <summary>
    ''' Dimensions are updated before the event is raised again, so handlers already see the new
    ''' plane size.
    ''' </summary>
    Private Sub m_SwapChain_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_SwapChain.SizeChanged
        SetDimensions()
        RaiseEvent SizeChanged(Me, e)
    End Sub

    Public ReadOnly Property Window() As GraphicsWindow
        Get
            Return m_Window
        End Get
    End Property

    Public Event SizeChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Overrides Sub FrameRendered(ByVal rt As GraphicsRenderTarget)
        Dim baseRT As GraphicsRenderTarget = m_SwapChain.GetRenderTarget

        baseRT.BackgroundColor = ColorF.DarkerGray

        m_Context.BeginCompose(baseRT)

        ' The surface is assigned on every frame, so the plane always shows the target passed to
        ' this call.
        m_Model.Surface = rt.Surface

        m_Context.DrawModel(m_Model)

        m_Context.EndCompose()

        m_SwapChain.Present()
    End Sub

    ''' <summary>
    ''' The buffer and transform are released before the composition the transform was built from.
    ''' Each null check lets a step pass when its resource is already gone.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        m_Window = Nothing

        If (Not m_Model.Buffer Is Nothing) Then
            m_Model.Buffer.Dispose()
            m_Model.Buffer = Nothing
        End If

        If (Not m_Model.Transform Is Nothing) Then
            m_Model.Transform.Dispose()
            m_Model.Transform = Nothing
        End If

        If (Not m_Composition Is Nothing) Then
            m_Composition.Dispose()
            m_Composition = Nothing
        End If

        If (Not m_SwapChain Is Nothing) Then
            m_SwapChain.Dispose()
            m_SwapChain = Nothing
        End If

        MyBase.DisposeInternal()
    End Sub
End Class
