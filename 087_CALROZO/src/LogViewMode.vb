''' <summary>
''' Anzeigeart der Protokollansicht (LogView, LogViewMenu).
''' </summary>
Public Enum LogViewMode
    SysLOG
    NotificationLOG
End Enum
