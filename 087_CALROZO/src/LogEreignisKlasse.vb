''' <summary>
''' Nummer eines Bedienprotokoll-Eintrags (ModLOGGING.SysLog); 2 = Bedienung, auch Bildwechsel.
''' </summary>
Public Enum LogEreignisKlasse
    PICTURE_CHANGE = 2
End Enum
