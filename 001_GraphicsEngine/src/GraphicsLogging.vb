''' <summary>
''' Routes log lines to two optional sinks held in shared state, so the whole process shares one
''' configuration. Write stamps the current time and severity onto the console copy, but passes the
''' writer only the severity and the bare message. The writer is copied to a local first, so a
''' concurrent reassignment cannot null it between the check and the call. WriteInfo and
''' WriteWarning join the source to the message with a colon, while WriteError puts the source on
''' its own line followed by the exception's full ToString text.
''' </summary>
Public Class GraphicsLogging
    Private Shared m_Console As Boolean
    Private Shared m_Writer As IGraphicsLogWriter

    Public Shared Property ToConsole As Boolean
        Get
            Return m_Console
        End Get
        Set(value As Boolean)
            m_Console = value
        End Set
    End Property

    Public Shared Property Writer As IGraphicsLogWriter
        Get
            Return m_Writer
        End Get
        Set(value As IGraphicsLogWriter)
            m_Writer = value
        End Set
    End Property


    Public Shared Sub Write(ByVal s As GraphicsLoggingSeverity, ByVal message As String)
        Dim line As String = Now.ToString & " [" & s.ToString & "] " & message
        If m_Console Then
            Console.WriteLine(line)
        End If

        Dim w As IGraphicsLogWriter = m_Writer
        If w IsNot Nothing Then
            w.Write(s, message)
        End If
    End Sub

    Public Shared Sub WriteInfo(message As String, source As String)
        Write(GraphicsLoggingSeverity.Info, source & ": " & message)
    End Sub

    Public Shared Sub WriteError(ex As Exception, source As String)
        Write(GraphicsLoggingSeverity.Error, source & vbCrLf & ex.ToString)
    End Sub

    Public Shared Sub WriteWarning(message As String, source As String)
        Write(GraphicsLoggingSeverity.Warning, source & ": " & message)
    End Sub
End Class
