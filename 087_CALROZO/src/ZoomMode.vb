''' <summary>
''' Zoomart des DBReportPro (Diagramm).
''' </summary>
Public Enum ZoomMode
    NoZoom
    ZoomX
    ZoomY
    ZoomXY
End Enum
