''' <summary>
''' Linientyp einer Diagrammlinie (LAInfo, LDInfo).
''' </summary>
Public Enum Linientyp
    DURCHGEHEND
End Enum
