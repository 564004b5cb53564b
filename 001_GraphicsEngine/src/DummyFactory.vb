''' <summary>
''' The factory for the placeholder back end. It fixes the frame rate at 60/1 and builds DummyDevice
''' instances with that rate.
''' </summary>
Public Class DummyFactory
    Inherits GraphicsFactory

    ''' <summary>
    ''' </summary>
    Public Sub New()
        MyBase.New(New GraphicsRational(60, 1))
    End Sub

    ''' <summary>
    ''' </summary>
    Public Overrides Function CreateDevice() As GraphicsDevice
        Return New DummyDevice(m_FPS)
    End Function
End Class
