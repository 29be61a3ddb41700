''' <summary>
''' Auswahl der Protokolldaten im DBReportPro.
''' </summary>
Public Enum DBReportMode
    ByDate
    ByName
    Database
    VDF
End Enum
