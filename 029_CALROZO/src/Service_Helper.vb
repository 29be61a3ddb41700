''' <summary>
''' Declares shared values only, with no methods: a constant, a set of numbered service actions, and
''' a structure that bundles integer addressing fields with a single short value and a short array.
''' </summary>
Public Module Service_Helper
    ''' <summary>
    ''' Having no As clause, the constant takes its type from the literal, Integer.
    ''' </summary>
    Public Const Anzahl_Offset = 169
    ''' <summary>
    ''' Every member has an even value and the numbering has gaps, so the values cannot serve as a
    ''' dense index from zero.
    ''' </summary>
    Public Enum Service_Aktion
        Anmeldung = 0
        LiveCounterClient = 2
        CALROZO_STATUS = 4
        VKK_STATUS = 6
        Service_Time = 8
        Benutzerverwaltung_Update = 10
        Text_Update = 12
        WhiteList_Update = 14
        FB_Update = 16
        VDF_Update = 18
        Project_End = 20
        Project_Restart = 22
        Project_Info = 24
        Project_Name = 26
        Project_Directories = 28
        Script_Update = 30
        Script_Debug = 32
        DB_Debug = 38
        VDF_WATCH_Add = 40
        VDF_WATCH_Start = 42
        VDF_WATCH_End = 44
        VDF_WATCH_GetGroup = 46
        VDF_WATCH_GetArray = 48
        VDF_WATCH_GetPV = 50
        VDF_GetPV = 52
        VDF_GetGroup = 54
        VDF_GetArray = 56
        VDF_SetPV = 58
        Channel_Info = 80
        Channel_Info_Debug = 82
        Get_File = 90
        Put_File = 92
        Token = 250
        Fehler = 252
    End Enum


    Public Structure l_struct
        Public GR, PV, Datenbereich, Offset, Anzahl As Integer
        Public Wert As Short
        ''' <summary>
        ''' Copying an l_struct copies only this array's reference, so both copies share one array;
        ''' it is Nothing until assigned.
        ''' </summary>
        Public aWert As Short()
        Public From_GR, From_PV As Integer
    End Structure
End Module
