''' <summary>
''' Defines a present that is presented to the screen
''' </summary>
Public MustInherit Class GraphicsSwapChain
    Inherits GraphicsBase

    ''' <summary>
    ''' Size follows the window's client size through ClientSizeChanged.
    ''' </summary>
    Protected m_Device As GraphicsDevice
    Public MustOverride Function GetRenderTarget() As GraphicsRenderTarget
    ''' <summary>
    ''' Presents the swap chain.
    ''' </summary>
    Public MustOverride Sub Present()
    ''' <summary>
    ''' WithEvents lets the Handles clause below receive the window's ClientSizeChanged.
    ''' </summary>
    Protected WithEvents m_Window As GraphicsWindow
    Public Event SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
    Protected m_Size As GraphicsSize
    ''' <summary>
    ''' Creates a new instance of the GraphicsSwapChain class.
    ''' </summary>
    ''' <param name="dev">Device that owns the swap chain.</param>
    ''' <param name="w">GraphicsWindow that supports the swap chain.</param>
    Public Sub New(ByVal dev As GraphicsDevice, ByVal w As GraphicsWindow)
        m_Device = dev
        m_Window = w
        ' Size is taken here once and refreshed on every ClientSizeChanged.
        m_Size = w.ClientSize

    End Sub
    ''' <summary>
    ''' Overrides must call the base method, or SizeChanged is never raised.
    ''' </summary>
    Protected Overridable Sub OnSizeChanged()
        RaiseEvent SizeChanged(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Gets the size of the swap chain
    ''' </summary>
    Public ReadOnly Property Size As GraphicsSize
        Get
            Return m_Size
        End Get
    End Property
    ''' <summary>
    ''' Gets the window that supports the swap chain
    ''' </summary>
    Public ReadOnly Property Window As GraphicsWindow
        Get
            Return m_Window
        End Get
    End Property
    ''' <summary>
    ''' Gets the device that owns the swap chain
    ''' </summary>
    Public ReadOnly Property Device As GraphicsDevice
        Get
            Return m_Device
        End Get
    End Property
    Protected Overrides Sub DisposeInternal()
        ' Clearing a WithEvents field detaches its handler, so a disposed swap chain no longer
        ' reacts to resizes.
        m_Window = Nothing
        MyBase.DisposeInternal()
    End Sub

    Private Sub m_Window_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Window.ClientSizeChanged
        ' Size is updated before the event is raised, so handlers read the new size.
        m_Size = m_Window.ClientSize
        OnSizeChanged()
    End Sub


End Class
