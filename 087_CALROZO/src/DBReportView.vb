''' <summary>
''' Diagramm oder Tabelle im DBReportPro.
''' </summary>
Public Enum DBReportView
    Diagram
    Table
End Enum
