''' <summary>
''' Datenquelle der Protokollansicht (LogView).
''' </summary>
Public Enum DataMode
    ASCII
    MDB
    DBConnection
End Enum
