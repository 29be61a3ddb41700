''' <summary>
''' Umfang der Protokollausgabe des WebSocketServers.
''' </summary>
Public Enum ServerLogLevel
    Subtle
    Verbose
End Enum
