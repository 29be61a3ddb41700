''' <summary>
''' Lage der Skala.
''' </summary>
Public Enum SkalaPosition
    Right
    Left
    Bottom
    Top
End Enum
