Partial Public Class cFB

#Region "Enums"

    ' Listo of available conditions that make sense for your FB
    Private Enum Conditions
        FB_No_condition = 0 'Never executed - must be the first element
        FB_Zyklisch = 1     'Cyclic - ms depends on the configured sampling rate of the PLC
        FB_VDF_BEDINGUNG = 2 ' defined by a configured VDF condition
        FB_Sekuendlich = 3      'every second
        FB_Sekuendlich_10 = 4     'every 10 seconds
        FB_Minütlich = 5        'every minute
        FB_Minütlich_5 = 6        'every 5 minutes
        FB_Minütlich_10 = 7        'every 10 minutes
        FB_Minütlich_15 = 8        'every 15 minutes
        FB_Stündlich = 9        'every hour
        FB_Tageswechsel = 10    'every day at 00:00:00
        FB_TagesAbschluss = 11    'every day at 23:59:59
        FB_Wochenwechsel = 12   'every monday at 00:00:00
        FB_Monatswechsel = 13   'every month when changed from one into the next month at 00:00:00
        FB_Jahreswechsel = 14   'every year when changed from one into the next year at 00:00:00
        FB_Bildwechsel = 30     'executed everytime when the screen where the FB is used on is re-displayed (e.g. after coming back from a sub page / screen)
        FB_Startabgeschlossen = 31  'executed when the first cycle of the PLC is completed, directly after startup
        FB_Beenden = 32     'called as last during closedown of the runtime
        FB_FehlerCALROZO = 33   'error detected on building the VarObjektList (CALROZO)
        FB_Feldeingabe = 34     'executed everytime when a input field (where the FB is used on) is deleted (e.g. after pressing the ESC key)
        FB_LayerÄnderung = 35     'executed everytime when any input value inside the layer (where the FB is used on) was changed
        FB_LAST = 36        'LAST defined Condition - used for internal check only !!!
    End Enum

    Private Enum CategorieType
        none
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        control
        handling_input_ass
    End Enum
#End Region

#Region "Properties"

    ' Property FB_Paused - internal value holding the Pause flag
    ' -1 - FB is paused
    '  0 - FB is not paused. This is the default value
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

#End Region


#Region "global Definitions"
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG 'This is a RUNTIME internal interface and must not be changed - it will kill your FB when it is available currently 
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK 'This is a RUNTIME internal interface and must not be changed - it will kill your FB when it is available currently 
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    Private p_ErrorString As String = ""
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct           'represents all required input parameters for our FB
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct          'represents all returned output parameters to our FB
    Private VOKVERS_OK As Boolean
    Private CALROZOHochlaufFertig As Boolean = False
    Private m_Name As String = "CALLARO FB AC_AF_Ventilation"
    Private m_IN_Parameter_Length As Integer = 11
    Private m_Out_Parameter_Length As Integer = 4
    Private Inx As Integer
    Private Gleich As Boolean = False
    Private EingangNr As Integer
    Private AusgangNr As Integer
    Private StartZeit As Integer
    Private LuSp_StartZeit As Integer
    Private LuSp_EndeZeit As Integer
    Private AutoInitOK As Boolean = False
    Private FB_dA_Status As Integer = 0
    Private Luftspuelung_aktiv As Integer = 0
    Private Luftspuelung_fertig As Integer = 0
    Private Aussenluftkuehlung_aktiv As Integer = 0
    Private Betriebsstatus As Integer = 1
    Private RaumIst_Temp_Start As Integer = 0
    Private RaumSoll_Temp_Start As Integer = 0
    Private TempDiff_Start As Integer = 0
    Private DiffFaktorT As Single
    Private DiffFaktorA As Single
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
#End Region

End Class
