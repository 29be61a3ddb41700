''' <summary>
''' Menüform der Protokollansicht (LogView, LogViewMenu).
''' </summary>
Public Enum MenuMode
    FullMenu
    CompactMenu
End Enum
