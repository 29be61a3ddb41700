''' <summary>
''' Zustand der Feldgruppierung im Systemfeld; ein Klick schaltet weiter (Systemfeld.vb).
''' </summary>
Public Enum Systemfeld_FeldGruppierung_Modus
    Aus
    Aktiv
    Edit
End Enum
