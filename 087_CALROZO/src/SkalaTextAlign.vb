''' <summary>
''' Textausrichtung der Skala.
''' </summary>
Public Enum SkalaTextAlign
    LeftTop
    Center
    RightBottom
End Enum
