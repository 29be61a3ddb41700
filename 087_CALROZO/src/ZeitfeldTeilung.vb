''' <summary>
''' Teilung der Zeiteingabe im frmNumerisch.
''' </summary>
Public Enum ZeitfeldTeilung
    KEINE
    T60
    T100
End Enum
