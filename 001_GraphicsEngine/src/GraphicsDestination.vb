''' <summary>
''' Base for receivers of rendered frames: subclasses must handle each rendered target and may react
''' when a timeline completes.
''' </summary>
Public MustInherit Class GraphicsDestination : Inherits GraphicsBase

    Public MustOverride Sub FrameRendered(rt As GraphicsRenderTarget)
    Public Overridable Sub TimelineCompleted()
    End Sub

    Public Sub New(ByVal dev As GraphicsDevice)
        m_Device = dev
    End Sub

    Protected m_Device As GraphicsDevice
End Class
