''' <summary>
''' Lage des DBReportPro-Menüs.
''' </summary>
Public Enum MenuPosition
    Middle
    Left
    Top
    Right
    Bottom
    Positionable
End Enum
