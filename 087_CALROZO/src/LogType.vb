''' <summary>
''' Nummer eines Bedienprotokoll-Eintrags (ModLOGGING.SysLog); 2 = Bedienung eines Feldes.
''' </summary>
Public Enum LogType
    SwitchClick = 2
End Enum
