''' <summary>
''' Passwortverwaltung des Projekts (Projekt.PasswortVerwaltung); 1 = aktiv.
''' </summary>
Public Enum enuPasswort
    Aktiv = 1
End Enum
