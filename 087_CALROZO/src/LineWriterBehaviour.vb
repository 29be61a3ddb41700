''' <summary>
''' Anzeige des aktuellen Werts am Linienschreiber (DBReportPro, Skala).
''' </summary>
Public Enum LineWriterBehaviour
    None
    Symbol
    NumericValue
    SymbolAndNumericValue
End Enum
