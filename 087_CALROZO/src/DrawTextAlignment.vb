''' <summary>
''' Ausrichtung für CFont.DrawTextRotate/DrawTextExt (Ausrichtung 0 links, 1 mittig, 2 rechts).
''' </summary>
Public Module DrawTextAlignment
    Public Enum RotateAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum
End Module
