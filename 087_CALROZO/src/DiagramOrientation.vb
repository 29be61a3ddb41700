''' <summary>
''' Ausrichtung des DBReportPro-Diagramms.
''' </summary>
Public Enum DiagramOrientation
    Horizontal_LeftToRight
    Horizontal_RightToLeft
    Vertical_TopDown
    Vertical_BottomUp
End Enum
