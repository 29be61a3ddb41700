''' <summary>
''' Textausrichtung eines Rezeptschalters (Ausrichtung wie CFont.DrawTextExt: 0 links, 1 mittig, 2 rechts).
''' </summary>
Public Enum TextAlignment
    Zentriert = 1
End Enum
