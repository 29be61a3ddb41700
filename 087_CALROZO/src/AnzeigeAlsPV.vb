''' <summary>
''' Anzeige des PV-Werts an der Skala (Skala.AnzeigeAls); 0 = dezimal.
''' </summary>
Public Enum AnzeigeAlsPV
    Hexadezimal = 1
    Fließkomma = 2
End Enum
