''' <summary>
''' The base for building a graphics backend. It creates the device and renderer, and it opens
''' documents and instances on that device. The constructor creates both the device and the renderer
''' on the current graphics dispatcher. Derived classes supply only CreateDevice. Note that
''' CreateDevice runs during the base constructor, before the derived constructor body has run.
''' </summary>
Public MustInherit Class GraphicsFactory
    Inherits GraphicsBase

    Private m_Device As GraphicsDevice
    Private m_Renderer As GraphicsRenderer
    Protected m_FPS As GraphicsRational

    Public Sub New(ByVal fps As GraphicsRational)
        m_FPS = fps
        ' Device and renderer are created through the dispatcher and registered with AddDisp, in
        ' this order, because the renderer needs the device.
        GraphicsDispatcher.Current.Invoke(
            Sub()
                m_Device = CreateDevice()
                AddDisp(m_Device)
                m_Renderer = New GraphicsRenderer(m_Device)
                AddDisp(m_Renderer)
            End Sub)
    End Sub

    Public ReadOnly Property Device As GraphicsDevice
        Get
            Return m_Device
        End Get
    End Property

    Public ReadOnly Property Renderer As GraphicsRenderer
        Get
            Return m_Renderer
        End Get
    End Property

    Public Function CreateInstance(ByVal doc As GraphicsDocument) As GraphicsInstance
        Return New GraphicsInstance(Me, doc)
    End Function

    Public Function OpenInstance(ByVal szFilename As String) As GraphicsInstance
        Dim doc As GraphicsDocument = OpenDocument(szFilename)
        Return CreateInstance(doc)
    End Function

    Public Function OpenDocument(ByVal szFilename As String) As GraphicsDocument
        If Not IO.File.Exists(szFilename) Then
            Throw New GraphicsException("File Not Found: " & szFilename)
        Else
            ' The first two bytes choose the reader. A file that starts with 0x50 0x4B is opened
            ' as a zip document, and anything else is read as XML. Files shorter than two bytes
            ' are rejected.
            Using fstr As New IO.FileStream(szFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                Dim b(1) As Byte
                If (fstr.Read(b, 0, b.Length) < b.Length) Then Throw New GraphicsException("Invalid file format.")
                ' Rewinds so the chosen reader parses the file from its first byte.
                fstr.Position = 0

                If (b(0) = &H50 And b(1) = &H4B) Then
                    ' The stream is disposed once this Using block ends, so each document has it
                    ' only while its constructor runs.
                    Return New GraphicsDocumentZip(fstr, m_Device)
                Else
                    Return New GraphicsDocumentXML(fstr)
                End If
            End Using
        End If
    End Function

    Public MustOverride Function CreateDevice() As GraphicsDevice

End Class
