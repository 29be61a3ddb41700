''' <summary>
''' Linienbreite einer Diagrammlinie (LDInfo).
''' </summary>
Public Enum Linienbreite
    NORMAL
End Enum
