''' <summary>
''' Art des Systemfelds (Feldwert EinFeld, frmRuntime.Systemfeld).
''' </summary>
Public Enum Systemfeld_Modus
    ''' <summary>
    ''' Members take implicit values in declaration order, DateTime 0 through ProtUpdate 19, so
    ''' inserting a member shifts every later value.
    ''' </summary>
    DateTime
    CALROZOInfo
    VKKInfo
    Hardcopy
    Meldesystem
    Benutzerverwaltung
    CleanScreen
    PVMonitor
    Bildname
    Analoguhr
    Meldeliste
    ScriptUpdate
    TextUpdate
    WhitelistUpdate
    FeldGruppierung
    FeldGruppierungRahmen
    BenutzerAbmelden
    VDFUpdate
    FBUpdate
    ProtUpdate
End Enum
