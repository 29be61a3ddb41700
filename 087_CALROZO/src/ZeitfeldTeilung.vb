''' <summary>
''' Teilung der Zeiteingabe im frmNumerisch; der Wert ist der Teiler (Zeit_Click reicht die Teilung
''' des Zeitfelds, 60 oder 100, durch, GetTimeValue rechnet mit ihr).
''' </summary>
Public Enum ZeitfeldTeilung
    KEINE
    T60 = 60
    T100 = 100
End Enum
