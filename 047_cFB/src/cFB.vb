' Keeps running averages of one REAL input over minutes, hours, days, months, quarters and years,
' and stores them as pairs of 16-bit words in an integer array reached through the VDF interface.
' The host first sets the interface objects, then calls FB_Init once with the parameter
' descriptors, then calls FB_Execute repeatedly. FB_Execute works at most once per wall-clock
' second: it buffers per-second samples in member arrays and, when the minute, hour, day, month,
' quarter or year changes, rolls the finished period's average into the stats array's current,
' last, previous and history slots. The stats array also holds its own period stamps and entry
' counters in slots 50 to 63, and these are read back every second, so period tracking lives in
' the array rather than only in members. Optional extra arrays get each new value shifted in at
' the front, optional bits are set when a period closes, and a reset input clears all of it.
Option Strict Off
Option Explicit On
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading


#End Region

''' <summary>
''' Each instance keeps its own sample buffers, stamps and Static locals, so one instance serves
''' exactly one configured input and one stats array.
''' </summary>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB



#Region "Regionframe"


    '====================================================================================================
    'Function Block: AverageStats 
    '____________________________________________________________________________________________________
    '   Description / Functions :
    ' -  getrennt nach Array Durchschnitt
    '____________________________________________________________________________________________________
    'Gruppe OutPara
    ' Durchschnitt Array REAL
    '  50 Timestamp
    '____________________________________________________________________________________________________
    'Gruppe IN Parameter
    ' Werte eintragen über Nr in IN_Array
    '
#End Region

    ''' <summary>
    ''' The values match the positions of the strings that New puts into Categories, so category 6,
    ''' which IN_Parameter_Description reports for index -1, is "management_ratios".
    ''' </summary>
    Private Enum CategorieType
        none = 0
        logic = 1
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        controlling
        handling_input_ass
    End Enum

    ''' <summary>
    ''' Only FB_Sekuendlich is used in this class, as the value of FB_ConditionMust; FB_Execute does
    ''' its own per-second gating on top of whatever condition the host applies.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2                         'Die Kontrolle über die Taktung wird mit der Bedingung: Parameter des FB_Interface.Ausführen gesteuert und durch die Funktionen Ein und Ausschalten aktiv gestellt

        FB_Sekuendlich = 3                           'Ausführung 1mal in der Sekunde
        FB_Sekuendlich_10 = 4                        'Ausführung 1mal in den Sekunden 0 und 10, 20 etc nach scan Takt synchronisiert
        FB_Minütlich = 5                             'Ausführung 1mal in der Minute
        FB_Minütlich_5 = 6                           'Ausführung 1mal in den Minuten 0 und 5 20 etc nach scan Takt synchronisiert
        FB_Minütlich_10 = 7                          'Ausführung 1mal in den Minuten 0 und 10 20 etc nach scan Takt synchronisiert
        FB_Minütlich_15 = 8                          'Ausführung 1mal in den Minuten 0 und 15 20 etc nach scan Takt
        FB_Stündlich = 9                             'Ausführung 1mal pro Stunde
        FB_Tageswechsel = 10                         'Ausführung 1 beim Tageswechsel 00:00:00 Uhr nach scan Takt
        FB_TagesAbschluss = 11                       '1mal nach Ausführung ALLER FB Aktionen

        FB_Wochenwechsel = 12                        'bei Wochensprung
        FB_Monatswechsel = 13                        'bei Monatssprung
        FB_Jahreswechsel = 14                        'bei Jahressprung

        FB_Bildwechsel = 30                          'Ausführung nach Darstellung des 1. Bildes (incl vor allen Sonderbedingungen) in visu32 und bedeutet eine Mittelung der Abarbeitungszeit
        FB_Startabgeschlossen = 31                   'Ausführung einmalig nur in Startabgeschlossen nach Auftruf aller FBs
        FB_Beenden = 32                              'Ausführung nur beim Programmende
        FB_FehlerCALROZO = 33                            'Ausführung nur bei einem bestehendem CALLARO/CALROZO Fehler
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35                        'Ausführung nur nach Layerwechsel
        FB_LAST = 36
    End Enum

#Region "member"

    ''' <summary>
    ''' Every input read and every output write goes through this object, and FB_Init and FB_Execute
    ''' call it without a Nothing check, so the host must set VDF before FB_Init.
    ''' </summary>
    Private m_VDF As FB_Interfaces.Lannetec.IVDF                    'DatenManagement und Datenweitergabe
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG                'Fehlerausgabe und Protokollierung
    ''' <summary>
    ''' FB_Execute calls KW() on this object each executed second to get the current week, so it
    ''' must be set before FB_Execute runs.
    ''' </summary>
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    Private m_Timeout As Integer = 1000          'Ausnahmebehandlung
    Private m_Modus As Integer = False           'Ausführungstyp....Alle cycl
    Private m_Error As Int32                     'ErrorType -aus Dll übernehmen
    Private m_Fehlerstring As String             'ErrorInfo welche Symbole oder was nicht da ist
    Private m_BinNochDran As Boolean
    Private Helper As Boolean                    'zukünftiger Debug enable
    Private m_LanguageID As Integer              'Sprache 0=Deutsch 1=Englisch
    Private m_Condition As Integer               'Bedingungen, sofort Startabgeschlossen etc
    Private m_FB_RunningTime As Int64            'RuntimeDesVBausführens gemessen bei VisualisierungsCycles
    Private m_FB_NR As Integer                   'nummer des FBs bei Start Abgeschlossen (Daisey Chain) und char und Connectlayer

    ''' <summary>
    ''' Holds 256 descriptors. FB_Init copies the host entries by position, so a host array longer
    ''' than 256 entries throws in that copy. FB_Execute reads the value through entry 1 and the
    ''' reset bit through entry 2.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct           'Arrays der Parameter VB Seitig
    ''' <summary>
    ''' FB_Execute uses entry 1 as the stats array, entries 9 to 12 as optional history arrays, and
    ''' entries 2, 3, 4, 6, 7 and 8 as optional done bits.
    ''' </summary>
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private m_Name As String = "CALLARO FB AverageStatsAy REAL"
    Private m_IN_Parameter_Length As Integer = 2      'Wert über Oberfläche machbar
    Private m_Out_Parameter_Length As Integer = 12    'Wert über Oberfläche machbar
    ''' <summary>
    ''' The current calendar parts are refreshed from the clock at the start of each executed second
    ''' and compared against the stamps stored in the stats array.
    ''' </summary>
    Dim aktJahr As Integer
    Dim aktQuartal As Integer
    Dim aktMonat As Integer
    Dim aktKaWo As Integer
    Dim aktWoche As Integer
    Dim aktTag As Integer

    Dim aktStd As Integer
    Dim aktMin As Integer

    ''' <summary>
    ''' These are the stamps of the last closed periods, loaded from stats slots 50 to 57 each
    ''' second; a period closes when its current value differs from its stamp.
    ''' </summary>
    Dim lebJahr As Integer
    Dim lebQuartal As Integer
    Dim lebMonat As Integer
    Dim lebWoche As Integer
    Dim lebTag As Integer
    Dim lebStd As Integer
    Dim lebMin As Integer

    ''' <summary>
    ''' Samples are indexed by second 0 to 59. The entry flags mark the filled slots, so the minute
    ''' average divides only by seconds that were actually sampled. For example, 20 filled seconds
    ''' summing to 300 give 15.
    ''' </summary>
    Dim ArraySekundenAktuellerWert(59) As Double
    Dim ArraySekundenAktuellerWertEintrag(59) As Boolean

    ''' <summary>
    ''' Minute averages are indexed by minute of the hour; they feed the running hour average in
    ''' stats slots 6 and 7 and are cleared at each hour change.
    ''' </summary>
    Dim ArrayMinutenAktuellerWert(59) As Double
    Dim ArrayMinutenAktuellerWertEintrag(59) As Boolean

    ''' <summary>
    ''' Hour averages are indexed by hour of the day; they feed the running day average in stats
    ''' slots 12 and 13 and are cleared at each day change.
    ''' </summary>
    Dim ArrayStundenAktuellerWert(23) As Double
    Dim ArrayStundenAktuellerWertEintrag(23) As Boolean

    Dim ArrayTagAktuellerWertEintrag(30) As Boolean


    ''' <summary>
    ''' These are working copies of stats slots 60 to 63: the number of entries logged in the
    ''' minute, hour, day and month history blocks. They are reloaded every second and written back
    ''' at the end of FB_Execute.
    ''' </summary>
    Dim AnzMinuten As Integer
    Dim AnzStunden As Integer
    Dim AnzTage As Integer
    Dim AnzMonate As Integer

    Dim hWort As Short
    Dim lWort As Short

    Dim Neustart_Verz As Boolean
    ''' <summary>
    ''' After FB_Init, sampling waits this many seconds, measured from GetNow.
    ''' </summary>
    Dim Neustart_Verzögerung_Sekunden As Integer = 10
    Dim StartTime As DateTime

    Dim DisAutoReset As Boolean = False

    ''' <summary>
    ''' This latches true once bit 0 of the host status word reads 1, and it is only consulted while
    ''' VOKVERS_OK is true.
    ''' </summary>
    Dim CALROZOHochlaufFertig As Boolean = False
    ''' <summary>
    ''' FB_Init sets this flag from host words; when it stays false, FB_Execute skips the
    ''' status-word wait entirely.
    ''' </summary>
    Dim VOKVERS_OK As Boolean = False
    ''' <summary>
    ''' This is the working copy of the stats array. FB_Execute replaces it with a fresh ReadArray
    ''' every second, edits it in place and writes it back once.
    ''' </summary>
    Dim ARY() As Int32
    Dim GrößeArray As Integer
    ''' <summary>
    ''' This is the minimum stats array length. Both FB_Init and FB_Execute stop with an error text
    ''' when the host array is shorter.
    ''' </summary>
    Dim SollGrößeArray As Integer = 370
    Dim strMessageboxtext As String = ""
    ''' <summary>
    ''' This holds the last error text, set on a too-short stats array or an unhandled exception in
    ''' FB_Execute; nothing in this class clears it again.
    ''' </summary>
    Dim p_ErrorString As String = ""
    Dim AktSeku As Short
    Dim AktStatus As Integer

    Dim DifSek As Short




    Dim ResetEing As Boolean = False
    Dim EingangNR As Integer = 0
    Dim AusgangNR As Integer = 0
    Dim SysStatuswort As Int32 = 0


    ''' <summary>
    ''' This is only set on Windows CE, by InitMilliSeconds; elsewhere it stays 0 and GetNow does
    ''' not use it.
    ''' </summary>
    Dim MilliSeconds_offset As Integer                     ' Differenz der Millisekunden zwischen der Sekundenumschaltung und dem System Tickcnt (0..999)

    Private Categories() As String
#End Region

    ''' <summary>
    ''' Reads and writes the same field that FB_Init and FB_Execute fill with error text, so the
    ''' host sees the last error until it overwrites it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' This is the slot layout of the stats array. Each REAL takes two consecutive slots, low word
    ''' then high word. Single-word slots from 50 to 63 hold stamps and counters, and history blocks
    ''' start at 80 (months), 130 (days), 200 (hours) and 250 (minutes). FB_Execute indexes ARY with
    ''' the same numbers written as literals.
    ''' </summary>
    Private Enum ArDef
        AktSchnittMinuten = 0
        LetzteMinute = 2             'TRENDCHARTgeeignet
        VorletzteMinute = 4          'TRENDCHARTgeeignet

        AktSchnittStunden = 6
        LetzteStunde = 8             'TRENDCHARTgeeignet
        VorletzteStunde = 10         'TRENDCHARTgeeignet

        AktSchnittTag = 12
        LetzterTag = 14
        VorletzterTag = 16

        AktSchnittWoche = 18
        LetzteWoche = 20
        VorletzteWoche = 22

        AktSchnittMonat = 24          'für Quartalsrechnung
        LetzterMonat = 26
        VorLetzterMonat = 28

        AktSchnittQuartal = 30        'für Jahresrechnung
        LetztesQuartal = 32
        VorLetztesQuartal = 34

        AktSchnittJahr = 36
        LetztesJahr = 38
        VorletztesJahr = 40

        'Definition für einen Timestamp
        Timestamp_Jahr = 50
        Timestamp_Quartal = 51
        Timestamp_Monat = 52
        Timestamp_Tag = 53
        Timestamp_Stunde = 54
        Timestamp_Minute = 55
        Timestamp_Sekunde = 56
        Timestamp_woche = 57
        Anzahl_Tage_im_Monat = 58
        Kalenderwoche = 59
        GeleseneMinuten = 60
        GeleseneStunden = 61
        GeleseneTage = 62
        GeleseneMonate = 63

        Monat_01 = 80
        Monat_02 = 82
        Monat_03 = 84
        Monat_04 = 86           'Geleste Werte mit einem Durchschnittstamestamp bei Monat abschluß
        Monat_05 = 88
        Monat_06 = 90
        Monat_12 = 102
        Woche_01 = 120
        Woche_02 = 122
        Woche_03 = 124
        Woche_04 = 126
        Woche_05 = 128
        Monat_Tag_01 = 130
        Monat_Tag_31 = 192
        Stunde_01 = 200 'TRENDCHARTgeeignet
        Stunde_25 = 248 'TRENDCHARTgeeignet
        Minute_01 = 250 'TRENDCHARTgeeignet
        Minute_02 = 252 'TRENDCHARTgeeignet
        Minute_60 = 370
        Minute_62 = 372
    End Enum

    ''' <summary>
    ''' Fills the category names, whose positions match CategorieType; IN_Parameter_Description(-1)
    ''' depends on index 6 existing.
    ''' </summary>
    Sub New()
        Categories = {"none",
                      "logic",
                      "data_management",
                      "math_functions",
                      "converter",
                      "impulse_signal_gen",
                      "management_ratios",
                      "timer",
                      "controlling",
                      "handling_input_ass"}
    End Sub
#Region "CRC -Interface"
    ''' <summary>
    ''' Adds up the character codes from Asc, takes the square root and assigns it to an Integer,
    ''' which rounds to nearest under Option Strict Off. Example: "AB" gives 65 + 66 = 131, whose
    ''' root 11.45 becomes "11". An empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim k As Integer

        If t.Length = 0 Then Return ""
        Dim c As Integer
        For k = 0 To t.Length() - 1
            c += Asc(t.Substring(k, 1))
        Next k
        c = Math.Sqrt(c)
        FB_CRC = c.ToString()
    End Function
#End Region

	''' <summary>
	''' The empty getter returns 0, the Integer default, and the setter discards the value.
	''' </summary>
	Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
		Get
		End Get
		Set(ByVal Value As Integer)
		End Set
	End Property

    ''' <summary>
    ''' Returns 0 unconditionally.
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

#Region "Parameter Interface spezifische Implementierung"
    ''' <summary>
    ''' Only index 0 is a REAL; every other index, including the reset input at index 1, is reported
    ''' as BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index 0 reports 2, marked Multistate; all other inputs report 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2                                                                'Multistate
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name rather than a parameter name; indexes other than -1, 0
    ''' and 1 fall through to an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(6)
                Case 0
                    Return "Value"
                Case 1
                    Return "Reset"
            End Select
            Return ""
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            IN_Parameter_Length = m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 8 to 11 are arrays and everything else is BIT, so the Case 1 to 7 branch and
    ''' Case Else give the same answer.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index

                Case 0, 8, 9, 10, 11
                    Return ("Array of INT")
                Case 1, 2, 3, 4, 5, 6, 7

                    Return ("BIT")
                Case Else

                    Return ("BIT")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Names are reported for indexes 0 to 11; any other index returns a single space, not an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Stats"
                Case 1
                    Return "min done"
                Case 2
                    Return "hour done"
                Case 3
                    Return "day done"
                Case 4
                    Return "week done"
                Case 5
                    Return "month done"
                Case 6
                    Return "Quart done"
                Case 7
                    Return "year done"

                Case 8
                    Return "minute array"
                Case 9
                    Return "hour array"
                Case 10
                    Return "day array"
                Case 11
                    Return "month array"

                Case Else
                    Return " "
            End Select
        End Get
    End Property

    ''' <summary>
    ''' False converts to 0 under Option Strict Off, so only index 0 reports a nonzero value (2).
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2                                                                    'Multistate
                Case 1
                    Return False
                Case 2
                    Return False
                Case 3
                    Return False
                Case 4
                    Return False
                Case 5
                    Return False
                Case 6
                    Return False
                Case 7
                    Return False
                Case 8
                    Return False
                Case 9
                    Return False
                Case 10
                    Return False
                Case 11
                    Return False
                Case 12
                    Return False

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Out_Parameter_Length = m_Out_Parameter_Length
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The value is stored and returned; no code in this class reads it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    'Bedingung für minimalen Zyklus. Manche Funktionen müssen Jede Sekunde/Minute/Takt aufgerufen werden,
    'andere nur, wenn was passiert (EDGE) oder nur in der Startphase.
    'Dieser Parameter signalisiert die unterste unterstützte Bedingungsart.
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' This reports FB_Sekuendlich as the lowest condition the block supports, matching
            ' FB_Execute's once-per-second gating.
            FB_ConditionMust = Conditions.FB_Sekuendlich
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property


    ''' <summary>
    ''' Language 0 gives the German text; 1 and any other value give the English text.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return ("Durchschnitt Statistik - Array REAL")
                Case 1
                    Return ("average stats to array REAL")
                Case Else
                    Return ("average stats to array REAL")
            End Select
        End Get
    End Property

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "M.Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Sample Controls Ltd, www.samplecontrols.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.09.25"
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 unconditionally.
    ''' </summary>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property
    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout            'Max. Ausführungszeit
        Get
            FB_Timeout = m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            FB_Available_in_CE = True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            FB_Available_in_Win32 = True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property


    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored; the getter and setter only pass the stored object through.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            FB_MainForm = m_MainForm

        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    'VDF DateMangement
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            VDF = m_VDF

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            ' This must be assigned before FB_Init, which calls Array_Length and ReadInt on it
            ' immediately.
            m_VDF = Value
        End Set
    End Property


    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            CALROZO = Me.m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            ' The object's KW() supplies the week number that FB_Execute writes into stats slots
            ' 57 (on reset) and 59.
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            DEBUG = Me.m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            ' FB_Execute's Catch blocks call DPrint on this object, so it must be set for errors
            ' to be reported.
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return Me.m_VISAMVB

        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
    'Work startt hier
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        ' Copies the descriptors, checks that the stats array behind output 1 is long enough, arms
        ' the restart delay, and derives VOKVERS_OK from host words. An early exit on a short
        ' array leaves the delay unarmed and VOKVERS_OK false.
        Dim i, j, k As Integer
        Dim Version As Int32
        Dim PV, GR, [OF] As Int32
        Dim BI As Int32

        ' The descriptors are copied element by element into the fixed 256-slot members;
        ' FB_Execute only ever reads these copies.
        For j = 0 To IN_P.Length() - 1
            m_IN(j) = IN_P(j)
        Next j
        For k = 0 To Out_P.Length - 1
            m_Out(k) = Out_P(k)
        Next k


        ' The length is taken from output descriptor 1. For example, a 300-word array fails
        ' against 370, sets the error text and returns; GrößeArray keeps 300, so FB_Execute
        ' refuses every call as well.
        GrößeArray = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV)
        If GrößeArray < SollGrößeArray Then
            FB_ErrorText = "FB AverageStatistic - Array < " & SollGrößeArray.ToString & " at PV= " & m_Out(1).GR.ToString & "/" & m_Out(1).PV.ToString
            Exit Sub
        End If
        ' ReDim gives GrößeArray + 1 elements. The first ReadArray in FB_Execute replaces this
        ' array.
        ReDim ARY(GrößeArray)

        ' StartTime becomes the current time plus 10 seconds, and FB_Execute samples nothing until
        ' GetNow passes it.
        Neustart_Verz = True
        StartTime = GetNow()
        StartTime = StartTime.AddSeconds(Neustart_Verzögerung_Sekunden)

        ' Six words are read from group 999; only j, k, i and PV feed the conditions below.
        j = VDF.ReadInt(999, 991)
        k = VDF.ReadInt(999, 992)
        i = VDF.ReadInt(999, 993)
        PV = VDF.ReadInt(999, 994)
        [OF] = VDF.ReadInt(999, 995)
        BI = VDF.ReadInt(999, 996)


        ' VOKVERS_OK becomes true when j is at least 11 and at least one of PV > 4, k > 0 or i > 0
        ' holds. Each line can only set the flag and never clears it.
        If j >= 11 And PV > 4 Then VOKVERS_OK = True
        If j >= 11 And k > 0 Then VOKVERS_OK = True
        If j >= 11 And i > 0 Then VOKVERS_OK = True
    End Sub

    ''' <summary>
    ''' Empty; nothing is released on close.
    ''' </summary>
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close


    End Sub

    ''' <summary>
    ''' Returns 0 and does nothing; statistics are cleared only through the reset input handled in
    ''' FB_Execute.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Never assigns its return value, so it always returns 0. The order of steps is: a guard on
    ''' input 1 and the array size, once-per-second gating, reading the clock, an optional wait for
    ''' the host status bit, reset handling, reading the value, the restart delay, sampling, then
    ''' the period closes from minute up to year, and finally one write of the stats array.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' The Static value keeps the last processed second between calls and starts at 0, so a
        ' first call during second 0 is skipped.
        Static LetzteSekunde As Integer
        Dim Sekunde As Integer
        Dim Eingangswert As Double
        Dim Minutenwert As Double
        Dim Stundenwert As Double
        Dim Tageswert As Double
        Dim Monatswert As Double
        Dim Quartalswert As Double
        Dim Jahreswert As Double
        Dim Schnitt As Double
        Dim Summe As Double
        Dim AnzahlEintraege As Integer
        Dim AnzahlWerte As Integer
        Dim Laenge As Integer
        Dim Werte() As Integer
        Dim Hilfswert As Single
        Dim i As Integer

        Try
            ' With no configured value input, FB_Execute returns before doing anything.
            If m_IN(1).Anzahl < 1 Then Exit Function

            ' This repeats the FB_Init size check every call, so a too-short stats array keeps
            ' refreshing the error text.
            If GrößeArray < SollGrößeArray Then
                FB_ErrorText = "FB AverageStatistic - Array < " & SollGrößeArray.ToString & " at PV= " & m_Out(1).GR.ToString & "/" & m_Out(1).PV.ToString
                Exit Function
            End If

            ' Repeated calls within the same second return here. A second the host never calls in
            ' is simply missing from the minute average.
            Sekunde = Second(Now)
            If LetzteSekunde <> Sekunde Then
                LetzteSekunde = Sekunde
            Else
                Exit Function
            End If

            aktMin = Minute(Now)
            aktStd = Hour(Now)
            aktTag = Day(Now)
            ' The quarter is 1 to 4; the week settings passed have no effect on the quarter.
            aktQuartal = DatePart(DateInterval.Quarter, DateTime.Now, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
            aktMonat = Month(Now)
            aktJahr = Year(Now)
            ' The week comes from the host object rather than from AktuelleKalWocheQuartal.
            aktWoche = CALROZO.KW()

            ' While VOKVERS_OK is set and the status word in group 999 lacks bit 0, each second
            ' returns here without sampling. Once the bit is seen, the flag latches and the wait
            ' ends for good, starting from the next second.
            If VOKVERS_OK AndAlso Not CALROZOHochlaufFertig Then
                SysStatuswort = VDF.ReadInt(999, 988)
                If (SysStatuswort And 1) = 1 Then
                    CALROZOHochlaufFertig = True
                End If
                Exit Function
            End If

            ' Reset: Statistik und Ausgangsarrays löschen
            If m_IN(2).Anzahl > 0 AndAlso VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, CInt(m_IN(2).Offset), 1) = 1 Then
                ' Entered when input 2 is configured and its bit reads 1. The bit is written back
                ' to 0 so the reset acts once. The whole stats array is zeroed and re-stamped with
                ' the current period, and history outputs 9 to 12 are zeroed. The in-memory
                ' second, minute and hour buffers are left as they are.
                ResetEing = True
                VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, CInt(m_IN(2).Offset), 1, 0, 0)
                ARY = VDF.ReadArray(m_Out(1).GR, m_Out(1).PV, 0, -1)
                Array.Clear(ARY, 0, ARY.Length)
                ' Stamping the current year, quarter, month, day, week, hour and minute means no
                ' period closes on the next second, and with the counters zeroed the hour and
                ' higher closes wait until new minutes are logged.
                ARY(50) = aktJahr
                ARY(52) = aktMonat
                ARY(51) = aktQuartal
                ARY(53) = aktTag
                ARY(57) = aktWoche
                ARY(54) = aktStd
                ARY(55) = aktMin
                VDF.WriteArray(m_Out(1).GR, m_Out(1).PV, ARY, 0)
                ' i from 0 to 3 covers outputs 9 to 12. Each configured output longer than one
                ' word is overwritten with a new all-zero array of its own length.
                For i = 0 To 3
                    If m_Out(9 + i).Anzahl > 0 Then
                        Laenge = VDF.Array_Length(m_Out(9 + i).GR, m_Out(9 + i).PV)
                        If Laenge > 1 Then
                            Werte = New Integer(Laenge - 1) {}
                            VDF.WriteArray(m_Out(9 + i).GR, m_Out(9 + i).PV, Werte, 0)
                            Werte = Nothing
                        End If
                    End If
                Next
                Exit Function
            End If

            ' The value is read only when input 1's Anzahl exceeds 31; otherwise the call ends
            ' without sampling.
            If m_IN(1).Anzahl > 31 Then
                Eingangswert = VDF.ReadReal(m_IN(1).GR, m_IN(1).PV)
            Else
                Exit Function
            End If

            ' Until the delay set in FB_Init expires, every second exits here; after that, the
            ' flag stays false.
            If Neustart_Verz Then
                If GetNow() > StartTime Then
                    Neustart_Verz = False
                Else
                    Exit Function
                End If
            End If

            ' Sekundenwerte sammeln und Minutendurchschnitt bilden
            ArraySekundenAktuellerWert(Sekunde) = Eingangswert
            ' Writing the sample into the slot for the current second overwrites whatever that
            ' slot held from the previous minute.
            ArraySekundenAktuellerWertEintrag(Sekunde) = True
            ' The stats array is re-read every second, so changes the host makes to it are picked
            ' up. All edits below go into this copy and are committed by the single WriteArray at
            ' the end; an exception that reaches the outer Catch skips that write.
            ARY = VDF.ReadArray(m_Out(1).GR, m_Out(1).PV, 0, -1)
            Summe = 0
            AnzahlEintraege = 0
            For i = 0 To 59
                If ArraySekundenAktuellerWertEintrag(i) Then
                    Summe += ArraySekundenAktuellerWert(i)
                    AnzahlEintraege += 1
                End If
            Next
            ' The current second was just flagged, so at least one entry exists. Minutenwert is
            ' the mean of all flagged seconds.
            If AnzahlEintraege <> 0 Then
                Minutenwert = Summe / AnzahlEintraege
            End If
            ' The float is split into its low and high 16-bit halves. For example, 1.0 has the
            ' IEEE bits 3F800000 hex, giving low word 0 and high word 16256. Int16ToReal reverses
            ' the split.
            ARY(0) = LowWord(CSng(Minutenwert))
            ARY(1) = HighWord(CSng(Minutenwert))
            ARY(56) = Sekunde

            ' Fallbacks for timestamps that are zero, for example right after a reset-free first
            ' start. The year becomes last year and the month becomes last month (January gives
            ' 12), so those periods close at once. Quarter, week and day fall back to the current
            ' value, so they do not close now; quarter and day are stamped with it, so they close
            ' at their next change. Hour and minute have no fallback: a zero is taken as hour or
            ' minute 0.
            lebQuartal = ARY(51)
            lebWoche = ARY(57)
            lebTag = ARY(53)
            lebMonat = ARY(52)
            lebJahr = ARY(50)
            If lebJahr = 0 Then
                lebJahr = aktJahr - 1
            End If
            If lebMonat = 0 Then
                lebMonat = aktMonat - 1
                If lebMonat = 0 Then
                    lebMonat = 12
                End If
            End If
            If lebQuartal = 0 Then
                lebQuartal = aktQuartal
                ARY(51) = aktQuartal
            End If
            If lebWoche = 0 Then
                lebWoche = aktWoche
            End If
            If lebTag = 0 Then
                lebTag = aktTag
                ARY(53) = aktTag
            End If
            lebStd = ARY(54)
            lebMin = ARY(55)
            ' The counters come from the stored array, so the history positions continue from
            ' where the array left off, not from member state.
            AnzMinuten = ARY(60)
            AnzStunden = ARY(61)
            AnzTage = ARY(62)
            AnzMonate = ARY(63)
            ' Slot 58 gets the day count of the current month and slot 59 the week; both are
            ' refreshed every second.
            ARY(58) = DateTime.DaysInMonth(aktJahr, aktMonat)
            ARY(59) = aktWoche

            ' Minutenwechsel
            If aktMin <> lebMin Then
                ' Runs on the first processed second whose minute differs from stamp 55. It clears
                ' the second buffer, records the minute average, updates the running hour average
                ' in slots 6 and 7, appends to the minute history, shifts the last and previous
                ' minute pairs, pushes into output 9, re-stamps, increments the counter and sets
                ' done bit 2.
                Try
                    For i = 0 To 59
                        ArraySekundenAktuellerWertEintrag(i) = False
                        ArraySekundenAktuellerWert(i) = 0
                    Next
                    ArrayMinutenAktuellerWert(aktMin) = Minutenwert
                    ArrayMinutenAktuellerWertEintrag(aktMin) = True
                    Summe = 0
                    AnzahlEintraege = 0
                    For i = 0 To 59
                        If ArrayMinutenAktuellerWertEintrag(i) Then
                            Summe += ArrayMinutenAktuellerWert(i)
                            AnzahlEintraege += 1
                        End If
                    Next
                    If AnzahlEintraege > 0 Then
                        Schnitt = Summe / AnzahlEintraege
                        ARY(6) = LowWord(CSng(Schnitt))
                        ARY(7) = HighWord(CSng(Schnitt))
                    End If
                    ' The minute history slot is 250 + 2 × AnzMinuten. For example, counter 0
                    ' writes slots 250 and 251, and counter 59 writes 368 and 369.
                    ARY(250 + AnzMinuten * 2) = LowWord(CSng(Minutenwert))
                    ARY(250 + AnzMinuten * 2 + 1) = HighWord(CSng(Minutenwert))
                    ' The previous pair must be copied before the last pair is overwritten, or
                    ' both would hold the new value.
                    ARY(4) = ARY(2)
                    ARY(5) = ARY(3)
                    ARY(2) = LowWord(CSng(Minutenwert))
                    ARY(3) = HighWord(CSng(Minutenwert))
                    If m_Out(9).Anzahl > 0 Then
                        Laenge = VDF.Array_Length(m_Out(9).GR, m_Out(9).PV)
                        If Laenge > 1 Then
                            Werte = New Integer(Laenge - 1) {}
                            ' The old contents shift right by one pair: Array.Copy moves the first
                            ' Laenge − 2 words to start at index 2, dropping the final pair. For
                            ' example, with Laenge 6, [a0..a5] becomes [new_lo, new_hi, a0, a1,
                            ' a2, a3].
                            Array.Copy(VDF.ReadArray(m_Out(9).GR, m_Out(9).PV, 0, -1), 0, Werte, 2, Laenge - 2)
                            Werte(0) = LowWord(CSng(Minutenwert))
                            Werte(1) = HighWord(CSng(Minutenwert))
                            VDF.WriteArray(m_Out(9).GR, m_Out(9).PV, Werte, 0)
                            Werte = Nothing
                        End If
                    End If
                    ARY(55) = aktMin
                    AnzMinuten += 1
                    ' The counter is capped at 60, so once the cap is reached, appends keep
                    ' landing on the same slots.
                    If AnzMinuten > 60 Then
                        AnzMinuten = 60
                    End If
                    ' The done bit is written only when output 2's Anzahl is exactly 1. It is set
                    ' to 1 here and never cleared by this class.
                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Minuten")
                End Try
            End If

            ' Stundenwechsel
            If aktStd <> lebStd And AnzMinuten > 0 Then
                ' Runs when the hour differs from stamp 54 and at least one minute was logged. The
                ' hour value is the mean of the logged minute entries stored in the stats array.
                ' The rest mirrors the minute close: running day average in slots 12 and 13, hour
                ' history, slots 8 to 11, output 10, stamp, counter and done bit 3.
                Try
                    Summe = 0
                    AnzahlWerte = AnzMinuten
                    If AnzahlWerte > 60 Then
                        AnzahlWerte = 60
                    End If
                    Stundenwert = 0
                    For i = 0 To 59
                        ArrayMinutenAktuellerWertEintrag(i) = False
                        ArrayMinutenAktuellerWert(i) = 0
                    Next
                    Stundenwert = 0
                    Summe = 0
                    ' Summing from the stored history rather than the member buffer means minutes
                    ' logged before a restart of the host still count. For example, three entries
                    ' of 10, 20 and 30 give 20.
                    For i = 0 To AnzahlWerte - 1
                        Summe += Int16ToReal(Hilfswert, CShort(ARY(250 + i * 2)), CShort(ARY(251 + i * 2)))
                    Next
                    ' AnzahlWerte is at least 1 here because the hour close requires AnzMinuten >
                    ' 0.
                    Stundenwert = Summe / AnzahlWerte
                    ArrayStundenAktuellerWert(aktStd) = Stundenwert
                    ArrayStundenAktuellerWertEintrag(aktStd) = True
                    Summe = 0
                    AnzahlEintraege = 0
                    For i = 0 To 23
                        If ArrayStundenAktuellerWertEintrag(i) Then
                            Summe += ArrayStundenAktuellerWert(i)
                            AnzahlEintraege += 1
                        End If
                    Next
                    If AnzahlEintraege > 0 Then
                        Schnitt = Summe / AnzahlEintraege
                        ARY(12) = LowWord(CSng(Schnitt))
                        ARY(13) = HighWord(CSng(Schnitt))
                    End If
                    ' Zeroing the counter makes the next hour's minutes overwrite the history from
                    ' slot 250 again.
                    AnzMinuten = 0
                    ' The hour history slot is 200 + 2 × AnzStunden; with the counter capped at
                    ' 24, the highest pair written is 248 and 249.
                    ARY(200 + AnzStunden * 2) = LowWord(CSng(Stundenwert))
                    ARY(200 + AnzStunden * 2 + 1) = HighWord(CSng(Stundenwert))
                    ARY(10) = ARY(8)
                    ARY(11) = ARY(9)
                    ARY(8) = LowWord(CSng(Stundenwert))
                    ARY(9) = HighWord(CSng(Stundenwert))
                    If m_Out(10).Anzahl > 0 Then
                        Laenge = VDF.Array_Length(m_Out(10).GR, m_Out(10).PV)
                        If Laenge > 1 Then
                            Werte = New Integer(Laenge - 1) {}
                            Array.Copy(VDF.ReadArray(m_Out(10).GR, m_Out(10).PV, 0, -1), 0, Werte, 2, Laenge - 2)
                            Werte(0) = LowWord(CSng(Stundenwert))
                            Werte(1) = HighWord(CSng(Stundenwert))
                            VDF.WriteArray(m_Out(10).GR, m_Out(10).PV, Werte, 0)
                            Werte = Nothing
                        End If
                    End If
                    ARY(54) = aktStd
                    AnzStunden += 1
                    If AnzStunden > 24 Then
                        AnzStunden = 24
                    End If
                    If m_Out(3).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Stunden" & vbCrLf & ex.ToString())
                End Try
            End If

            ' Tageswechsel
            If aktTag <> lebTag And AnzStunden > 0 Then
                ' Runs when the day differs from stamp 53 and at least one hour was logged. The
                ' day value is the mean of up to 24 hour entries from slot 200. It clears the hour
                ' buffer, appends to the day history at 130 + 2 × AnzTage, shifts slots 14 to 17,
                ' pushes into output 11, re-stamps, increments the counter (capped at 31) and sets
                ' done bit 4.
                Try
                    Summe = 0
                    AnzahlWerte = AnzStunden
                    If AnzahlWerte > 24 Then
                        AnzahlWerte = 24
                    End If
                    For i = 0 To AnzahlWerte - 1
                        Summe += Int16ToReal(Hilfswert, CShort(ARY(200 + i * 2)), CShort(ARY(201 + i * 2)))
                    Next
                    Tageswert = Summe / AnzahlWerte
                    For i = 0 To 23
                        ArrayStundenAktuellerWert(i) = 0
                        ArrayStundenAktuellerWertEintrag(i) = False
                    Next
                    ' With the counter capped at 31, the highest day pair written is 192 and 193.
                    ARY(130 + AnzTage * 2) = LowWord(CSng(Tageswert))
                    ARY(130 + AnzTage * 2 + 1) = HighWord(CSng(Tageswert))
                    AnzStunden = 0
                    ARY(16) = ARY(14)
                    ARY(17) = ARY(15)
                    ARY(14) = LowWord(CSng(Tageswert))
                    ARY(15) = HighWord(CSng(Tageswert))
                    If m_Out(11).Anzahl > 0 Then
                        Laenge = VDF.Array_Length(m_Out(11).GR, m_Out(11).PV)
                        If Laenge > 1 Then
                            Werte = New Integer(Laenge - 1) {}
                            Array.Copy(VDF.ReadArray(m_Out(11).GR, m_Out(11).PV, 0, -1), 0, Werte, 2, Laenge - 2)
                            Werte(0) = LowWord(CSng(Tageswert))
                            Werte(1) = HighWord(CSng(Tageswert))
                            VDF.WriteArray(m_Out(11).GR, m_Out(11).PV, Werte, 0)
                            Werte = Nothing
                        End If
                    End If
                    ARY(53) = aktTag
                    AnzTage += 1
                    If AnzTage > 31 Then
                        AnzTage = 31
                    End If
                    If m_Out(4).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, CInt(m_Out(4).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Tage")
                End Try
            End If

            ' Monatswechsel
            If aktMonat <> lebMonat And AnzTage > 0 Then
                ' Runs when the month differs from stamp 52 and at least one day was logged. The
                ' entry count is limited to the length of the month being closed, so a leap-year
                ' February averages at most 29 day entries.
                Try
                    Summe = 0
                    AnzahlWerte = AnzTage
                    ' December is measured in lebJahr because, at the January change, aktJahr
                    ' already holds the new year; every other month uses aktJahr.
                    If lebMonat = 12 Then
                        If AnzahlWerte > DateTime.DaysInMonth(lebJahr, lebMonat) Then
                            AnzahlWerte = DateTime.DaysInMonth(lebJahr, lebMonat)
                        End If
                    ElseIf AnzahlWerte > DateTime.DaysInMonth(aktJahr, lebMonat) Then
                        AnzahlWerte = DateTime.DaysInMonth(aktJahr, lebMonat)
                    End If
                    If AnzahlWerte > 31 Then
                        AnzahlWerte = 31
                    End If
                    For i = 0 To AnzahlWerte - 1
                        Summe += Int16ToReal(Hilfswert, CShort(ARY(130 + i * 2)), CShort(ARY(131 + i * 2)))
                    Next
                    ' The month value is appended to the month history at 80 + 2 × AnzMonate.
                    ' Slots 26 to 29 shift, output 12 receives the new value, the stamp is
                    ' updated, the counter increments and is capped at 24, and done bit 6 is set.
                    Monatswert = Summe / AnzahlWerte
                    ARY(80 + AnzMonate * 2) = LowWord(CSng(Monatswert))
                    ARY(80 + AnzMonate * 2 + 1) = HighWord(CSng(Monatswert))
                    AnzTage = 0
                    ARY(28) = ARY(26)
                    ARY(29) = ARY(27)
                    ARY(26) = LowWord(CSng(Monatswert))
                    ARY(27) = HighWord(CSng(Monatswert))
                    If m_Out(12).Anzahl > 0 Then
                        Laenge = VDF.Array_Length(m_Out(12).GR, m_Out(12).PV)
                        If Laenge > 1 Then
                            Werte = New Integer(Laenge - 1) {}
                            Array.Copy(VDF.ReadArray(m_Out(12).GR, m_Out(12).PV, 0, -1), 0, Werte, 2, Laenge - 2)
                            Werte(0) = LowWord(CSng(Monatswert))
                            Werte(1) = HighWord(CSng(Monatswert))
                            VDF.WriteArray(m_Out(12).GR, m_Out(12).PV, Werte, 0)
                            Werte = Nothing
                        End If
                    End If
                    ARY(52) = aktMonat
                    AnzMonate += 1
                    If AnzMonate > 24 Then
                        AnzMonate = 24
                    End If
                    If m_Out(6).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, CInt(m_Out(6).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Monat")
                End Try
            End If

            ' Quartalswechsel
            If aktQuartal <> lebQuartal Then
                ' Quarter value = the last three logged month entries (ending at AnzMonate) divided
                ' by 3. Entries that were never written are zero words and count
                ' as 0.0.
                Try
                    ' There is no counter guard here. Because the month close runs first in the
                    ' same call, AnzMonate already includes the month just closed. For example,
                    ' AnzMonate 5 gives i = 2, which sums month entries 2, 3 and 4 (slots 84 to
                    ' 89).
                    Summe = 0
                    i = AnzMonate - 3
                    If i < 0 Then
                        i = 0
                    End If
                    Summe += Int16ToReal(Hilfswert, CShort(ARY(80 + i * 2)), CShort(ARY(81 + i * 2)))
                    Summe += Int16ToReal(Hilfswert, CShort(ARY(82 + i * 2)), CShort(ARY(83 + i * 2)))
                    Summe += Int16ToReal(Hilfswert, CShort(ARY(84 + i * 2)), CShort(ARY(85 + i * 2)))
                    Quartalswert = Summe / 3
                    ARY(34) = ARY(32)
                    ARY(35) = ARY(33)
                    ARY(32) = LowWord(CSng(Quartalswert))
                    ARY(33) = HighWord(CSng(Quartalswert))
                    ' The new quarter is stamped in slot 51 and done bit 7 is set; the month
                    ' counter is not touched, so the year close still sees all of the months.
                    ARY(51) = aktQuartal
                    If m_Out(7).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, CInt(m_Out(7).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Quartal")
                End Try
            End If

            ' Jahreswechsel
            If aktJahr <> lebJahr And AnzMonate > 0 Then
                ' Runs when the year differs from stamp 50 and months were logged. The sum runs
                ' over AnzahlWerte entries and is divided by AnzMonate after capping it at 12. For
                ' example, 12 logged months divide their total by 12. The counter is then zeroed,
                ' slots 38 to 41 shift, the year is stamped and done bit 8 is set.
                Try
                    Summe = 0
                    AnzahlWerte = AnzMonate
                    If AnzMonate > 12 Then
                        AnzMonate = 12
                    End If
                    For i = 0 To AnzahlWerte - 1
                        Summe += Int16ToReal(Hilfswert, CShort(ARY(80 + i * 2)), CShort(ARY(81 + i * 2)))
                    Next
                    Jahreswert = Summe / AnzMonate
                    AnzMonate = 0
                    ARY(40) = ARY(38)
                    ARY(41) = ARY(39)
                    ARY(38) = LowWord(CSng(Jahreswert))
                    ARY(39) = HighWord(CSng(Jahreswert))
                    ARY(50) = aktJahr
                    If m_Out(8).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(8).GR, m_Out(8).PV, CInt(m_Out(8).Offset), 1, 1, 0)
                    End If
                Catch ex As Exception
                    DEBUG.DPrint("Error Jahr")
                End Try
            End If

            ' The counters go back into slots 60 to 63, and one WriteArray then commits every
            ' change made this second.
            ARY(60) = AnzMinuten
            ARY(61) = AnzStunden
            ARY(62) = AnzTage
            ARY(63) = AnzMonate
            VDF.WriteArray(m_Out(1).GR, m_Out(1).PV, ARY, 0)
        Catch ex As Exception
            ' An unexpected exception is kept as error text and printed; the stats array is not
            ' written for that second.
            p_ErrorString = ex.ToString()
            DEBUG.DPrint(p_ErrorString)
        End Try
    End Function

#Region "CALLARO-Interface"
    ''' <summary>
    ''' Runs only on Windows CE, and only once per instance because of the Static flag. The first
    ''' call busy-waits up to one second for the system clock to change its second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static AlreadyDone As Boolean                           ' erneuter aufruf nach Init ist nicht nötig

        If AlreadyDone Then
            Exit Sub
        End If
        AlreadyDone = True

        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Dim altesprocess As Integer = 0
            Dim aktprocess As Integer = 0

            altesprocess = Now.Second
            aktprocess = altesprocess

            Do While aktprocess = altesprocess                  ' Warten bis zum nächsten Sekundenwechsel
                aktprocess = Now.Second
            Loop

            ' Taken right after the busy-wait above, so this tick phase marks a second boundary of
            ' the system clock. TickCount goes negative after wrap-around, and Mod then keeps the
            ' sign, hence 1000 is added.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000         ' Ergibt den Millisekunden-Offset bis zum Sekundenwechsel der Systemzeit
            If (MilliSeconds_offset < 0) Then                                   ' Sicherstellung, dass das Vorzeichen auch bei Wraparound OK ist
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If

    End Sub

    Private Function Milliseconds() As Integer                      ' Gibt Millisekunden ab dem letzten Sekundenwechsel der Systemzeit zurück (0..999)
        Dim apmill As Integer

        ' TickCount can be negative after it wraps around, and Mod keeps the sign, so 1000 is
        ' added to bring the phase into 0 to 999.
        apmill = System.Environment.TickCount Mod 1000
        If (apmill < 0) Then
            apmill = apmill + 1000
        End If

        ' Milliseconds since the captured boundary, mod 1000. Example: offset 300, tick phase 450
        ' gives 150; tick phase 100 gives 800. Equal phases give 0.
        If (apmill >= MilliSeconds_offset) Then
            Milliseconds = apmill - MilliSeconds_offset
        Else
            Milliseconds = 1000 + apmill - MilliSeconds_offset
        End If

        ' These clamps guarantee a result from 0 to 999 even if the offset were ever out of range.
        If (Milliseconds < 0) Then                                  ' Sicherstellung, dass Milliseconds in CE unter allen Umständen im Wertebereich liegt
            Milliseconds = 0
        End If
        If (Milliseconds > 999) Then
            Milliseconds = 999
        End If

    End Function

    ''' <summary>
    ''' Used for the restart delay. On Windows CE it adds the tick-derived milliseconds since the
    ''' captured second boundary to Now; on any other platform it returns Now unchanged.
    ''' </summary>
    Public Function GetNow() As DateTime                            ' Liefert unter CE die exakte Zeit (Millisekunden ab dem letzten Sekundenwechsel addieren)
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            Call InitMilliSeconds()                                 ' Nur beim ersten Aufruf wird der MilliSeconds offset bestimmt
            GetNow = Now
            GetNow = GetNow.AddMilliseconds(Milliseconds())
        Else
            GetNow = Now
        End If
    End Function

    ''' <summary>
    ''' Returns bytes 0 and 1 of the float's BitConverter bytes as a Short; if an exception occurs,
    ''' the empty Catch leaves the result at 0.
    ''' </summary>
    Private Function LowWord(ByVal s As Single) As Short
        Try
            Dim Bytes As Byte() = New Byte(3) {}

            Bytes = BitConverter.GetBytes(s)
            LowWord = BitConverter.ToInt16(Bytes, 0)
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Returns bytes 2 and 3 of the float's bytes as a Short, the counterpart of LowWord; it yields
    ''' 0 on an exception.
    ''' </summary>
    Private Function HighWord(ByVal s As Single) As Short
        Try
            Dim Bytes As Byte() = New Byte(3) {}
            Bytes = BitConverter.GetBytes(s)
            HighWord = BitConverter.ToInt16(Bytes, 2)
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Splits an Int32 the same way the float helpers do: w1 receives bytes 0 and 1 and w2 receives
    ''' bytes 2 and 3.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Short, ByRef w2 As Short)
        ' achtet auf Little / BigEndian, macht aus einem Int32 2 INT16 Werte
        Try
            Dim Bytes As Byte() = New Byte(3) {}
            Bytes = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(Bytes, 0)
            w2 = BitConverter.ToInt16(Bytes, 2)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Places w1's bytes first and w2's bytes second, then reads them back as an Int32; the result
    ''' is both stored in s and returned.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Int32, ByVal w1 As Short, ByVal w2 As Short) As Int32
        ' achtet auf Little / BigEndian, macht aus 2 INT16 Werte 1 Int32
        Dim ComponentArray1 As Byte()
        Dim ComponentArray2 As Byte()
        Dim Bytes As Byte() = New Byte(3) {}

        ComponentArray1 = BitConverter.GetBytes(w1)
        ComponentArray2 = BitConverter.GetBytes(w2)
        ComponentArray1.CopyTo(Bytes, 0)
        ComponentArray2.CopyTo(Bytes, 2)
        s = BitConverter.ToInt32(Bytes, 0)

        Int16ToInt32 = s
    End Function
    ''' <summary>
    ''' Rebuilds a float from low and high words in the same byte order that LowWord and HighWord
    ''' produce. For example, words 0 and 16256 give 1.0. FB_Execute passes Hilfswert only as the
    ''' scratch target for s.
    ''' </summary>
    Private Function Int16ToReal(ByRef s As Single, ByVal w1 As Short, ByVal w2 As Short) As Single
        ' achtet auf Little / BigEndian, macht aus 2 INT16 Werte 1 Real
        Dim ComponentArray1 As Byte()
        Dim ComponentArray2 As Byte()
        Dim Bytes As Byte() = New Byte(3) {}

        ComponentArray1 = BitConverter.GetBytes(w1)
        ComponentArray2 = BitConverter.GetBytes(w2)
        ComponentArray1.CopyTo(Bytes, 0)
        ComponentArray2.CopyTo(Bytes, 2)
        s = BitConverter.ToSingle(Bytes, 0)

        Int16ToReal = s
    End Function


    ''' <summary>
    ''' With Monday as the first day, the weekday runs from 1 for Monday to 7 for Sunday. Week 1 is
    ''' the week containing January 1, and the quarter is 1 to 4.
    ''' </summary>
    Private Sub AktuelleKalWocheQuartal(ByRef WoTag As Integer, ByRef KalWo As Integer, ByRef Quartal As Integer)
        Dim now As System.DateTime
        now = Microsoft.VisualBasic.Now
        WoTag = Microsoft.VisualBasic.DatePart(DateInterval.Weekday, now, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
        KalWo = Microsoft.VisualBasic.DatePart(DateInterval.WeekOfYear, now, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
        Quartal = Microsoft.VisualBasic.DatePart(DateInterval.Quarter, now, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
    End Sub


#Region "File FB VBasic Runnung File"
    '======================================================================
    'File FB VBasic  Runnung File
    '----------------------------------------------------------------------
    'Visam File
    'Basis für VBasic Funktionsbausteine

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

#End Region

#End Region

End Class
