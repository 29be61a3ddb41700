' Holds module-wide FB state: a master list, separate cyclic, per-second and threaded lists, three
' working-time counters, an error text and a restart flag, alongside the FB_Trigger values and a
' trigger-variable structure. Every public sub, function and property shown has an empty body, so
' none of them reads or changes that state. The functions and getters return their type's default
' value, and the FB_ErrorText setter discards what it is given.
Imports CALROZO.ModGlobal

Module ModFB

#Region "Statische Vars"
    ''' <summary>
    ''' Because it is declared in a Module, this list and the fields below exist once for the whole
    ''' process and are shared by every caller.
    ''' </summary>
    Private FB_LIST As New ArrayList
#End Region

#Region "Variablen"
    Private FB_LIST_ZYKLISCH As New ArrayList
    Private FB_LIST_SEKÜNDLICH As New ArrayList
    Private FB_LIST_Threaded As New ArrayList
    Private m_FB_WorkingTime As Integer
    Private m_FB_WorkingTime_sekündlich As Integer
    Private m_FB_WorkingTime_zyklisch As Integer

    Private m_FB_ErrorText As String = ""
#End Region

#Region "Konstanten / Enumerationen"
    Public Enum FB_Trigger
        Zyklisch = 1  ' jede ausführbare Iteration (Idle)
        VDF = 2
        Sekuendlich = 3
        Sekuendlich_10 = 4
        Minütlich = 5
        Minütlich_5 = 6
        Minütlich_10 = 7
        Minütlich_15 = 8
        Stündlich = 9
        Tageswechsel = 10
        TagesAbschluss = 11
        Wochenwechsel = 12
        Monatswechsel = 13
        Jahreswechsel = 14
        UHRZEIT = 15
        Bildwechsel = 30
        Startabgeschlossen = 31
        Beenden = 32
        FehlerCALROZO = 33
        Feldeingabe = 34
        LayerÄnderung = 35
        VDF_HIGH = 36
        VDF_LOW = 37
        ''' <summary>
        ''' LAST has the same value as VDF_LOW (37). A loop from Zyklisch to LAST therefore covers 1
        ''' through 37, including 16 to 29, which no member names, and never reaches Deaktiviert at
        ''' 255.
        ''' </summary>
        LAST = 37

        Deaktiviert = 255
    End Enum

    Public Structure structTriggerVars
        Dim T As Integer
        Dim T_BCK As Integer
        Dim T_Flag As Boolean
    End Structure
#End Region

#Region "Subprozeduren"

    Public Sub FB_Handler_Zyklisch()

    End Sub
    Public Sub FB_Handler_Sekündlich()

    End Sub
    Public Sub FB_Handler_NON_THREADED()

    End Sub
    Public Sub FB_Handler()

    End Sub

    Public Sub RestartFBs()

    End Sub

    Public Sub Check_4_gui_Change()

    End Sub


    Public Sub Update_FB_Parameter(Optional ByVal FBNR As Integer = -1)

    End Sub
    Public Sub Load_FB_from_Project(Optional ByVal FBNR As Integer = -1)
    End Sub

    ''' <summary>
    ''' A call with no arguments resolves to the overload below, because this one requires fbL.
    ''' </summary>
    Public Sub LoadFBFromDisk(ByVal fbL As ArrayList, Optional ByVal FBNR As Integer = -1)

    End Sub
    Public Sub LoadFBFromDisk(Optional ByVal FBNR As Integer = -1)

    End Sub
#End Region

#Region "Functions"
    Public Function GetFB(ByVal FBNr As Integer) As structFB

    End Function

    Public ReadOnly Property GetFB_List() As ArrayList
        Get

        End Get
    End Property

    Public ReadOnly Property GetFB_WorkingTime() As Integer
        Get

        End Get
    End Property

    Public ReadOnly Property GetFB_Count() As Integer
        Get

        End Get
    End Property
    Private RestartFB_Flag As Boolean
    Public Property FB_ErrorText() As String
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region

#Region "Prototypes"

    Public Sub FB_Init(ByVal FBNr As Integer)

    End Sub

    Public Sub FB_Close(ByVal FBNr As Integer)

    End Sub

    Public Sub FB_Execute(ByVal FBNr As Integer)

    End Sub
    Public Sub FB_Pause(ByVal FBNr As Integer)
    End Sub

    Public Sub FB_Resume(ByVal FBNr As Integer)
    End Sub

#End Region


End Module
