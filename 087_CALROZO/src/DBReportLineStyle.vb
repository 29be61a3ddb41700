''' <summary>
''' Stil der Kurven im DBReportPro.
''' </summary>
Public Enum DBReportLineStyle
    Line
    Dot
    Box
    FilledArea
End Enum
