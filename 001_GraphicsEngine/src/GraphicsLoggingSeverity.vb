''' <summary>
''' Severity of a log entry.
''' </summary>
Public Enum GraphicsLoggingSeverity
    Info
    Warning
    [Error]
End Enum
