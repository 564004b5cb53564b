' Renders thumbnails of graphics objects. The constructor creates a private 1920 by 1080 document
' and a composition on the graphics dispatcher through GraphicsDispatcher.Current.Invoke, and
' hands both to AddDisp. GetThumbnail runs RenderToStream on that same dispatcher.
Imports System.Threading
Imports System.IO

Public Class GraphicsPreview
    Inherits GraphicsBase

    Private m_Device As GraphicsDevice
    Private m_Composition As GraphicsComposition
    Sub New(ByVal dev As GraphicsDevice)
        m_Device = dev
        CreateMTA()
    End Sub

    Private Sub CreateMTA()
        GraphicsDispatcher.Current.Invoke(New WaitCallback(Sub()
                                                               Dim doc As New GraphicsDocument(1920, 1080)
                                                               m_Composition = New GraphicsComposition(m_Device, doc)
                                                               AddDisp(m_Composition)
                                                               AddDisp(doc)
                                                           End Sub))
    End Sub

    ''' <summary>
    ''' The composition for the thumbnail
    ''' </summary>
    Public ReadOnly Property Composition() As GraphicsComposition
        Get
            Return m_Composition
        End Get
    End Property

    Public Function GetThumbnail(ByVal o As GraphicsObject) As Stream
        Dim s As Stream = Nothing
        ' The stream is read from the captured variable after Invoke returns, so the result is
        ' only set if the callback has already run by then; otherwise Nothing is returned.
        GraphicsDispatcher.Current.Invoke(New WaitCallback(Sub() s = o.RenderToStream()))
        Return s
    End Function

End Class
