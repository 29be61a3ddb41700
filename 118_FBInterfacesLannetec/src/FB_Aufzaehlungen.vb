'Aufzählungen, die Bausteine (NNN_cFB) im Namensraum FB_Interfaces.Lannetec nennen, nur mit den benutzten Werten.
'Sprache 0 = Deutsch, 1 = Englisch wie m_LanguageID; Parameter optional 0 = nicht optional, 1 = optional (051);
'FB_Parameter_Status und FB_ConditionsMust wie der Schwesterbaustein 137 (Eingang 2, Ausgänge 1, alle = -1); Pause wie FB_Paused = -1 (003).

Public Enum Language
    C_Deutsch = 0
    C_Englisch = 1
End Enum

Public Enum FBLanguage
    German = 0
    English_US = 1
End Enum

Public Enum LanguageID
    German = 0
    English = 1
End Enum

'FB_Execute gibt 0 zurück, wenn kein Fehler vorliegt; FB_IsLicensed 1 wie in den anderen Bausteinen
Public Enum Result
    eNothing = 0
    LicOK = 1
End Enum

Public Enum FB_ExecError
    NoError_ = 0
End Enum

Public Enum eOPTIONAL
    eFalse = 0
    eTrue = 1
End Enum

Public Enum FB_Parameter_Status
    Beibehalten = 0
    OptionalAll = 1
    [Optional] = 2
End Enum

Public Enum FB_ConditionsMust
    ALL = -1
End Enum

Public Enum Parameter_Options
    Normal = 0
    ReadOnly_ = 1
    HideFromUser = 2
    ReadWhenIDLE = 3
End Enum

Public Enum TBlockCmd
    Pause = -1
End Enum

Namespace Global.FB_Interfaces
    Public Enum FB_Language
        GER = 0
        ENG = 1
    End Enum
End Namespace
