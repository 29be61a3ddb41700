''' <summary>
''' Bit in Projekt.MeldeProtoDatei: Protokolldateien nach Jahr_Monat_Tag benennen (Bits 1, 2, 4
''' wählen das Ziel: Datei, MGD, Datenbank).
''' </summary>
Public Enum E_DateiSortierung
    eJahrMonatTag = 8
End Enum
