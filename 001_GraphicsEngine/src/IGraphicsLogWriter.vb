''' <summary>
''' Receives every log entry that GraphicsLogging writes.
''' </summary>
Public Interface IGraphicsLogWriter
    Sub Write(ByVal s As GraphicsLoggingSeverity, ByVal message As String)
End Interface
