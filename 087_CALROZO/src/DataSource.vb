''' <summary>
''' Datenquelle des DBReportPro.
''' </summary>
Public Enum DataSource
    CSV
    VDF
    MDB
    SQL
End Enum
