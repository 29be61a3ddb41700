''' <summary>
''' Ausrichtung für CFont.DrawTextExt: 0 links, 1 mittig, 2 rechts.
''' </summary>
Public Enum DrawTextFormat
    Left = 0
    HorizontalCenter = 1
    Right = 2
End Enum
