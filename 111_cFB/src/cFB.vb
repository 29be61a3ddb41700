Imports FB_Interfaces.Lannetec
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Statistics block run by the host once per second. It reads a DINT plant counter and keeps
''' running and completed consumption per minute, hour, weekday, calendar week, month, quarter, year
''' and billing year in the INT array linked to m_Out(1). The array layout used below is: 0 and 1
''' minute values (completed, running); 2/3, 6/7, 10/11, 14/15, 18/19, 22/23 and 26/27 completed
''' hour, day, week, month, quarter, year and billing-year pairs; 4/5, 8/9, 12/13, 16/17, 20/21,
''' 24/25 and 57/58 the matching running pairs; 28/29 the usage since FB_Init; 30..36 the live
''' quarter, week, weekday, month, year, hour and minute; 37/38 the last counter value; 56 the live
''' billing year; 59..74 the counter baselines for minute through billing year. Every 32-bit value
''' occupies two INT slots written by Int32ToInt16.
''' </summary>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Dim Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Host parameters are copied into fixed 256-entry arrays. m_IN(n) is the input that
    ''' IN_Parameter_Description lists at index n-1, and m_Out(n) is the output listed at index n-1.
    ''' For example, m_IN(1) is "Counter" and m_Out(6) is "Time jump".
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB CounterStatsAy"
    ''' <summary>
    ''' Must equal the number of cases 0..11 answered by the IN_Parameter_* properties.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 12
    ''' <summary>
    ''' Must equal the number of cases 0..12 answered by the Out_Parameter_* properties.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 13
    Dim aktAbrJahr As Short
    Dim aktJahr As Short
    Dim aktMonat As Short
    Dim aktWoche As Short
    Dim aktTag As Short
    Dim aktMTag As Short
    Dim aktStd As Short
    Dim aktMinu As Short
    Dim aktKaWo As Short
    Dim aktQuartal As Short
    Dim lebAbrJahr As Short
    Dim lebJahr As Short
    Dim lebQuartal As Short
    Dim lebMonat As Short
    Dim lebKaWo As Short
    Dim lebTag As Short
    Dim lebStd As Short
    Dim lebMinu As Short
    Dim aktZaeWert As Integer
    Dim InitZaeWert As Integer
    Dim ZwWert As Integer
    Dim hWort As Short
    Dim lWort As Short
    Dim ZStand_vor_AbrJahr As Integer
    Dim ZStand_vor_Jahr As Integer
    Dim ZStand_vor_Monat As Integer
    Dim ZStand_vor_Woche As Integer
    Dim ZStand_vor_Tag As Integer
    Dim ZStand_vor_Quart As Integer
    Dim ZStand_vor_Std As Integer
    Dim ZStand_vor_Minu As Integer
    Dim ZStand_bei_RT_Start As Integer
    ''' <summary>
    ''' True from FB_Init until the counter has been seen changing for a while. While it is set,
    ''' FB_Execute computes nothing, so restart readings do not become consumption.
    ''' </summary>
    Dim Neustart_Verz As Boolean
    Dim StartTime As DateTime
    Dim DisAutoReset As Boolean = False
    Dim CALROZOHochlaufFertig As Boolean = False
    Dim VOKVERS_OK As Boolean = False
    Dim asTag As Short
    Dim asMonat As Short
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    Dim AktSeku As Short
    Dim AktStatus As Integer
    Dim DifSek As Short
    Dim Ix As Integer
    Dim Zeitsprung As Boolean = False
    ''' <summary>
    ''' Set when the counter is lower than a stored baseline. It is handled and cleared in the reset
    ''' block at the end of the same FB_Execute cycle.
    ''' </summary>
    Dim ZaeUeberlauf As Boolean = False
    Dim AktMinuMerker As Boolean = False
    ''' <summary>
    ''' Latched. A high reset input sets it, and only the reset block clears it. A short pulse on
    ''' the input therefore still leads to one full reset.
    ''' </summary>
    Dim ResetEing As Boolean = False
    Dim AktMerker As Boolean = False
    Dim Arraygroesse As Integer
    Dim StdBerDone As Boolean = False
    Dim TagBerDone As Boolean = False
    Dim LeMonatsTag As Short
    Dim AktMonatsTag As Short
    ''' <summary>
    ''' Shared scratch value. The limit checks that follow each difference step compare against
    ''' whatever this holds at that point, so the order of assignment and check matters.
    ''' </summary>
    Dim DiffZaeWert As Integer = 0
    Dim EingangNR As Integer = 0
    Dim AusgangNR As Integer = 0
    Dim MaxWert As Integer = 0
    Dim SysStatuswort As Integer = 0

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return (p_ErrorString)
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private Enum CategorieType
        none = 0
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9
    End Enum
    ''' <summary>
    ''' The array order must match the CategorieType values, because entries are looked up by
    ''' number. IN_Parameter_Description(-1) returns entry 6, "management_ratios".
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", _
                            "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", _
                            "handling_input_ass"}

    Private Enum Conditions As Integer
        FB_No_condition = &H0
        FB_Zyklisch = &H1
        FB_VDF_BEDINGUNG = &H2
        FB_Sekuendlich = &H3
        FB_Sekuendlich_10 = &H4
        FB_Minütlich = &H5
        FB_Minütlich_5 = &H6
        FB_Minütlich_10 = &H7
        FB_Minütlich_15 = &H8
        FB_Stündlich = &H9
        FB_Tageswechsel = &HA
        FB_TagesAbschluss = &HB
        FB_Wochenwechsel = &HC
        FB_Monatswechsel = &HD
        FB_Jahreswechsel = &HE
        FB_Bildwechsel = &H1E
        FB_Startabgeschlossen = &H1F
        FB_Beenden = &H20
        FB_FehlerCALROZO = &H21
        FB_Feldeingabe = &H22
        FB_LayerÄnderung = &H23
        FB_LAST = &H24
    End Enum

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

    ''' <summary>
    ''' Copies the parameter descriptors, writes a start snapshot and loads the stored baselines. If
    ''' the host passes more than 256 entries in either array, the copy raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        Neustart_Verz = True
        ' The start snapshot in slots 39..45 and the usage-since-start base are written only when
        ' a DINT counter is linked and the array has at least 72 INTs. Otherwise
        ' ZStand_bei_RT_Start stays 0.
        If m_IN(1).Anzahl > 31 Then           'nur wenn Zählerwert als DINT vorhanden ist
            If VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) >= 72 Then
                aktMinu = VB.DateAndTime.Minute(VB.DateAndTime.Now)
                aktStd = VB.DateAndTime.Hour(VB.DateAndTime.Now)
                aktMTag = VB.DateAndTime.Day(VB.DateAndTime.Now)
                AktuelleKalWocheQuartal(aktTag, aktKaWo, aktQuartal)
                aktMonat = VB.DateAndTime.Month(VB.DateAndTime.Now)
                aktJahr = VB.DateAndTime.Year(VB.DateAndTime.Now)
                aktAbrJahr = aktJahr
                aktZaeWert = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)               'aktuell eingelesener Zählerwert
                ' FB_Execute compares later readings with this value to tell when the counter has
                ' started moving after the restart.
                InitZaeWert = aktZaeWert
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 39, CInt(aktTag))                        'aktueller Tag (Wochentag)
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 40, CInt(aktMonat))                      'aktueler Monat
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 41, CInt(aktJahr))                       'aktuelles Jahr
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 42, CInt(aktStd))                        'aktuelle Stunde
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 43, CInt(aktMinu))                       'aktuelle Minute
                ' Slots 44/45 receive the counter value at start, split the same way as every
                ' other 32-bit pair.
                Int32ToInt16(aktZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 44, CInt(hWort))                         'HighWord geschrieben
                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 45, CInt(lWort))                         'LowWord geschrieben
                ZStand_bei_RT_Start = aktZaeWert
            End If

        End If
        ' Baselines are loaded from slots 59..74 rather than set to the current counter. Whatever
        ' the array holds at start therefore continues the running periods, and a counter below
        ' these values is reported as overflow. ZwWert only serves as scratch for the ByRef
        ' parameter here.
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 59)                       ' min AltWert
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 60)
        ZStand_vor_Minu = Int16ToInt32(ZwWert, hWort, lWort)                   ' min Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 61)                        ' h Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 62)
        ZStand_vor_Std = Int16ToInt32(ZwWert, hWort, lWort)                   ' h Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 63)                        ' d Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 64)
        ZStand_vor_Tag = Int16ToInt32(ZwWert, hWort, lWort)                   ' d Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 65)                   ' w Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 66)
        ZStand_vor_Woche = Int16ToInt32(ZwWert, hWort, lWort)                   ' w Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 67)                   ' M Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 68)
        ZStand_vor_Monat = Int16ToInt32(ZwWert, hWort, lWort)                   ' M Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 69)                   ' q Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 70)
        ZStand_vor_Quart = Int16ToInt32(ZwWert, hWort, lWort)                   ' q Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 71)                   ' j Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 72)
        ZStand_vor_Jahr = Int16ToInt32(ZwWert, hWort, lWort)                   ' j Z-Stand vor dem Start und Jahreswechsel
        hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 73)                   ' Abrechn. j Z-Stand vor dem Start und Jahreswechsel
        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 74)
        ZStand_vor_AbrJahr = Int16ToInt32(ZwWert, hWort, lWort) ' Abrechn. j Z-Stand vor dem Start und Jahreswechsel
        ' StartTime gives the restart delay an initial 5 seconds. FB_Execute pushes it forward
        ' while the counter is still 0 or unchanged.
        StartTime = GetNow()
        StartTime = StartTime.AddMilliseconds(5000)
        DisAutoReset = False
        ' A non-empty constant wins over a link. Only the constant value 1 disables auto reset. A
        ' link counts only when it is a single bit that reads 1.
        If Not (m_IN(9).Konstante Is Nothing) AndAlso m_IN(9).Konstante.Length > 0 Then
            If CInt(m_IN(9).Konstante) = 1 Then                     ' AutoReset_Dis konstant eingegeben
                DisAutoReset = True
            End If
        Else
            If m_IN(9).Anzahl = 1 Then                                              ' 1 bit
                If 1 = VDF.ReadBitB(m_IN(9).GR, m_IN(9).PV, m_IN(9).Offset, 1) Then ' AutoReset_Dis Verknüpfung vorhanden
                    DisAutoReset = True
                End If
            End If
        End If
        ' asTag and asMonat stay 0 unless a positive constant or an 8-bit link supplies them.
        ' While either is 0, the billing year is never closed by the date rule further down.
        asTag = 0
        If Not (m_IN(10).Konstante Is Nothing) AndAlso m_IN(10).Konstante.Length > 0 Then
            If CInt(m_IN(10).Konstante) > 0 Then                     'aktueller Tag konstante Eingabe
                asTag = CType(m_IN(10).Konstante, Integer)
            End If
        Else
            If m_IN(10).Anzahl > 7 Then
                asTag = VDF.ReadBitB(m_IN(10).GR, m_IN(10).PV, m_IN(10).Offset, 8)
            End If
        End If
        asMonat = 0
        If Not (m_IN(11).Konstante Is Nothing) AndAlso m_IN(11).Konstante.Length > 0 Then
            If CInt(m_IN(11).Konstante) > 0 Then                     'aktueller Monat konstante Eingabe
                asMonat = CType(m_IN(11).Konstante, Integer)
            End If
        Else
            If m_IN(11).Anzahl > 7 Then
                asMonat = VDF.ReadBitB(m_IN(11).GR, m_IN(11).PV, m_IN(11).Offset, 8)
            End If
        End If
        ' aktuelle VisamVersion ermitteln CALROZO_VISAM
        Dim sysDatMin As Integer
        Dim sysDatMax As Integer
        Dim sysDatYear As Integer
        Dim sysDatMon As Integer
        Dim sysDatDate As Integer
        Dim sysTimeHOUR As Integer
        ' The six values are read from the fixed group 999 addresses named in the comments.
        sysDatMin = VDF.ReadInt(999, 991)                                   ' SYSTEM_MIN
        sysDatMax = VDF.ReadInt(999, 992)                                  ' SYSTEM_MAX
        sysDatYear = VDF.ReadInt(999, 993)                                  ' SYSTEM_YEAR
        sysDatMon = VDF.ReadInt(999, 994)                                   ' SYSTEM_MON
        sysDatDate = VDF.ReadInt(999, 995)                                  ' SYSTEM_DATE
        sysTimeHOUR = VDF.ReadInt(999, 996)                                  ' SYSTEM_HOUR
        ' Any one of the three conditions is enough to make FB_Execute wait for the system status
        ' word before doing any work. If none holds, there is no wait.
        If sysDatMin >= 11 And sysDatMon > 4 Then VOKVERS_OK = True
        If sysDatMin >= 11 And sysDatMax > 0 Then VOKVERS_OK = True
        If sysDatMin >= 11 And sysDatYear > 0 Then VOKVERS_OK = True
    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function
    ''' <summary>
    ''' Called by the host every second (FB_ConditionMust). The steps run in a fixed order: startup
    ''' wait, reset latch, restart delay, and then either the running values or the period changes.
    ''' Overflow and reset handling follow, and the pulse outputs come last. Any exception ends the
    ''' cycle and its text goes to FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If VOKVERS_OK And Not CALROZOHochlaufFertig Then        'Versionen von CALROZO und Visam frei gegeben und Visamhochlauf noch nicht Fertig
                SysStatuswort = VDF.ReadInt(999, 988)           ' Systemstatuswort angeforderten Ele ist CALROZO
                ' Masking with -1 keeps every bit, so any nonzero status word ends the wait. The
                ' cycle that sees it still returns without work.
                If (SysStatuswort And -1) Then      'Visamhochlauf gestartet und Rezept geladen
                    CALROZOHochlaufFertig = True
                End If
                Exit Function
            End If
            ' The latch is read before the restart delay, because a set reset is the only thing
            ' that skips that delay.
            If m_IN(2).Anzahl > 0 Then ' Reseteingang ist verknüpft
                If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                    ResetEing = True
                End If
            End If
            ' Without a 32-bit counter link nothing is computed, but the pulse outputs at the end
            ' are still evaluated.
            If m_IN(1).Anzahl > 31 Then           'nur wenn Zählerwert als DINT vorhanden ist
                aktZaeWert = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)               'aktuell eingelesener Zählerwert
                If Neustart_Verz And Not ResetEing Then

                    ' The delay restarts while the counter reads 0 or still shows its value from
                    ' FB_Init. Each such cycle moves StartTime to 10 seconds ahead. Example: the
                    ' counter first differs at t = 0 and the last unchanged reading was at t = -1
                    ' s, so the work starts at about t = 9 s.
                    If aktZaeWert = 0 Or aktZaeWert = InitZaeWert Then
                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(10000)
                        Exit Function
                    End If
                    ' The counter has moved. Work begins once the latest StartTime has passed, and
                    ' this cycle still returns.
                    If GetNow() > StartTime Then
                        Neustart_Verz = False
                    End If
                    Exit Function
                End If
                ' 72 INTs is the least size for which the block computes anything. Longer arrays
                ' enable the history tables, checked against 128, 144, 212 and 244 further down.
                Arraygroesse = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV)
                If Arraygroesse >= 72 Then
                    aktMinu = VB.DateAndTime.Minute(VB.DateAndTime.Now)
                    aktStd = VB.DateAndTime.Hour(VB.DateAndTime.Now)
                    AktuelleKalWocheQuartal(aktTag, aktKaWo, aktQuartal)
                    aktMonat = VB.DateAndTime.Month(VB.DateAndTime.Now)
                    aktJahr = VB.DateAndTime.Year(VB.DateAndTime.Now)
                    ' The billing year is counted by calendar year number. Its closing date is
                    ' decided by asTag and asMonat further down.
                    aktAbrJahr = aktJahr
                    aktMTag = VB.DateAndTime.Day(VB.DateAndTime.Now)
                    lebQuartal = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 30)        ' Array 30..Quartal;31..kw; 32..Tag; 33..Mon; 34..Jahr; 35..Std; 36..Min; 37..hWort; 38..lWort
                    lebKaWo = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 31)          ' Array 30..Quartal;31..kw; 32..Tag; 33..Mon; 34..Jahr; 35..Std; 36..Min; 37..hWort; 38..lWort
                    lebTag = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 32)                     ' lebender Tag
                    lebMonat = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 33)                      ' lebender Monat
                    lebJahr = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 34)                       ' lebendes Jahr
                    lebAbrJahr = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 56)                       ' lebendes Abrechnungsjahr
                    lebStd = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 35)
                    lebMinu = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 36)
                    ' Steady state. No tracked calendar field has changed since the last cycle, so
                    ' only the running values are refreshed. The billing year is not part of this
                    ' test, but the minute changes at least once a minute, so its check below
                    ' still runs regularly.
                    If lebMinu = aktMinu And lebStd = aktStd And lebTag = aktTag And lebMonat = aktMonat And lebJahr = aktJahr And lebKaWo = aktKaWo And lebQuartal = aktQuartal Then
                        ' Only the minute baseline is compared. A counter lower than that baseline
                        ' is taken as overflow and none of the running values are written.
                        ' Example: baseline 1000, reading 40 gives overflow.
                        If aktZaeWert >= ZStand_vor_Minu Then
                            DiffZaeWert = aktZaeWert - ZStand_vor_Minu     'Differenz seit letzter min
                            ' Slot 1 takes the whole Integer as one item, unlike the split pairs
                            ' that follow.
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 1, DiffZaeWert)                         'DiffZaeWert für aktuelle min geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Std     'Differenz seit letzter Std
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 4, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 5, CInt(lWort))                         'LowWord geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Tag     'Differenz seit letztem Tag
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 8, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 9, CInt(lWort))                         'LowWord geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Woche     'Differenz seit letzter Woche
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 12, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 13, CInt(lWort))                         'LowWord geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Monat    'Differenz seit letztem Monat
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 16, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 17, CInt(lWort))                            'LowWord geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Quart    'Differenz seit letztem Quartal
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 20, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 21, CInt(lWort))                            'LowWord geschrieben
                            DiffZaeWert = aktZaeWert - ZStand_vor_Jahr     'Differenz seit letztem Jahr
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 24, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 25, CInt(lWort))             'LowWord geschrieben
                            ' This running pair sits at 57/58, not next to its completed pair at
                            ' 26/27.
                            DiffZaeWert = aktZaeWert - ZStand_vor_AbrJahr     'Differenz seit Start VISAM und Jahreswechsel
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 57, CInt(hWort))             'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 58, CInt(lWort))             'LowWord geschrieben
                            ' Slots 37/38 keep the last counter value. The reset block copies them
                            ' into 51/52 as "counter before reset".
                            Int32ToInt16(aktZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 37, CInt(hWort))      'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 38, CInt(lWort))      'LowWord geschrieben
                            ' Measured against the counter value captured in FB_Init, not against
                            ' a stored baseline. A restart therefore starts this value again from
                            ' 0.
                            DiffZaeWert = aktZaeWert - ZStand_bei_RT_Start
                            Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 28, CInt(hWort))                         'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 29, CInt(lWort))                         'LowWord geschrieben
                            'Ende Differenz=pos.
                            If Not ResetEing Then
                                ' A set reset latch skips this return, so the reset block further
                                ' down runs in the same cycle.
                                Exit Function
                            End If
                        Else
                            ' Nothing is written this cycle. The reset block further down clears
                            ' the running values and rebaselines unless auto reset is disabled.
                            ZaeUeberlauf = True   'Differenz Count/DT negativ = Zählerüberlauf
                        End If
                    Else        '           ************************ hier Zeitsprung, Min,std, Tag,Woche, Mon, Jahr nicht gleich in Out_x und aktuell
                        ' At least one calendar field differs from the live fields stored in the
                        ' array. Each period below is handled the same way. Current minus stored
                        ' equal to 1, or an exact rollover, closes that period. Any other backward
                        ' step, or a step of more than 1, is a time jump: the baseline is set to
                        ' the current counter, the period's values are zeroed, and the jump time
                        ' is logged.
                        AktMinuMerker = False  'aktuelle min > 1 anders als letzte gespeicherte (Zeitsprung)
                        AktMerker = False
                        ' Baselines are reloaded from the array so that the completed values are
                        ' measured against the persisted baselines, not the in-memory copies used
                        ' for the running values.
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 59))                             'min ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 60)                             'min Z-Stand
                        ZStand_vor_Minu = Int16ToInt32(ZStand_vor_Minu, hWort, lWort)        'min ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 61))                             'h ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 62)                             'h Z-Stand
                        ZStand_vor_Std = Int16ToInt32(ZStand_vor_Std, hWort, lWort)        'h ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 63))                             'd ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 64)                             'd Z-Stand
                        ZStand_vor_Tag = Int16ToInt32(ZStand_vor_Tag, hWort, lWort)        'd ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 65))                             'w ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 66)                             'w Z-Stand
                        ZStand_vor_Woche = Int16ToInt32(ZStand_vor_Woche, hWort, lWort)        'w ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 67))                             'M ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 68)                             'M Z-Stand
                        ZStand_vor_Monat = Int16ToInt32(ZStand_vor_Monat, hWort, lWort)        'M ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 69))                             'q ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 70)                             'q Z-Stand
                        ZStand_vor_Quart = Int16ToInt32(ZStand_vor_Quart, hWort, lWort)        'q ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 71))                             'j ZST vor Start und Jahreswechsel
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 72)                             'j Z-Stand
                        ZStand_vor_Jahr = Int16ToInt32(ZStand_vor_Jahr, hWort, lWort)        'j ZST vor Start und Jahreswechsel
                        hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 73))                             'ZST vor Start und Jahreswechsel Abrechnungsjahr
                        lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 74)                             'Z-Stand Abrechnungsjahr
                        ZStand_vor_AbrJahr = Int16ToInt32(ZStand_vor_AbrJahr, hWort, lWort)        'ZST vor Start und Jahreswechsel Abrechnungsjahr
                        If lebMinu > aktMinu Then '                 Minute Ende Son
                            ' Only 59 -> 0 counts as a normal change across the hour. Any other
                            ' backward step, such as 30 -> 10 after a clock change, is a time
                            ' jump.
                            If lebMinu = 59 And aktMinu = 0 Then ' Wechsel in die nächste Stunde
                                AktMinuMerker = True
                                Zeitsprung = False            'keine längere Zeitdifferenz
                            Else                            ' ********************** ab hier länger als eine Minute Zeitsprung
                                ' Time jump for the minute. The baseline becomes the current
                                ' counter, so consumption during the gap is counted in no minute.
                                ' Slot 50 logs the minute the jump was seen.
                                ZStand_vor_Minu = aktZaeWert                                              'min ZST vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Minu, hWort, lWort)                              'min ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 59, CInt(hWort))                           'pseudo min Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 60, CInt(lWort))                           'pseudo min Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0, 0)                                   'pseudo min Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 1, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 50, CInt(aktMinu))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 36, CInt(aktMinu))     ' ehemal. lebMin jetzt aktuell
                                Zeitsprung = True
                                AktMinuMerker = False
                            End If
                        Else
                            ' Example: 12 -> 15 is a jump, 12 -> 13 is a normal change, and equal
                            ' minutes mean only a higher field changed.
                            If aktMinu - lebMinu > 1 Then      ' ************************   ab hier länger als eine Minute Zeitsprung ohne Übergang min59/60 >1
                                ZStand_vor_Minu = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Minu, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 59, CInt(hWort))           'pseudo min Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 60, CInt(lWort))           'pseudo min Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0, 0)                   'pseudo min Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 1, 0)                   'pseudo min Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 50, CInt(aktMinu))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 36, CInt(aktMinu))
                                AktMinuMerker = False
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                If lebMinu <> aktMinu Then      ' nächsteMinute
                                    AktMinuMerker = True
                                End If
                                Zeitsprung = False
                            End If
                            ' Not reached on the 59 -> 0 path, where slot 36 is written later in
                            ' the minute-change step.
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 36, CInt(aktMinu))                          'aktuelle Minute geschrieben als lebende min
                            Int32ToInt16(aktZaeWert, hWort, lWort)                   'Zählerwert auf High- und Lowword
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 37, CInt(hWort))                        'HighWord geschrieben
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 38, CInt(lWort))                         'LowWord geschrieben
                        End If

                        If AktMinuMerker Then
                            ' The counter is read again. The minute value and every later period
                            ' difference in this cycle use this reading.
                            aktZaeWert = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)
                            hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 59)                'min AltWert
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 60)
                            ' Compared against the persisted minute baseline in 59/60, not
                            ' ZStand_vor_Minu, which may have been set to the current counter by a
                            ' jump above.
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then
                                ' Slot 0 holds the completed minute as one INT. CShort raises
                                ' OverflowException above 32767. The outer Catch then stores the
                                ' text in FB_ErrorText, and the rest of the cycle is skipped.
                                DiffZaeWert = CShort(aktZaeWert - ZwWert)                'Differenz seit letzter Minute
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 0, DiffZaeWert)  'DiffZaeWert für aktuelle Minute geschrieben
                                ' The running minute value restarts at 0 for the new minute.
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 1, 0)                         'Reset Anwender Statistik
                                ZStand_vor_Minu = aktZaeWert
                                Int32ToInt16(ZStand_vor_Minu, hWort, lWort)  'Zählerwert auf High- und Lowword
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 59, CInt(hWort))      'ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 60, CInt(lWort))      'ZST LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 36, CInt(aktMinu))    'lebende min = aktuelle min
                                'Merker zyklische Ausgänge
                                AusgangNR = 7 ' Out_8
                                ' Limit check pattern, used for each completed period: m_IN(3) is
                                ' the limit and m_Out(7) is the flag bit. A non-empty constant
                                ' takes precedence, then a DINT link, then an INT link. A limit of
                                ' 0 or less, or none, disables the check. The flag is set only
                                ' when the difference is strictly greater, e.g. limit 500 and
                                ' difference 501.
                                MaxWert = 0                               'Ausgang vom Typ Bit
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 3                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                                'erster Teil zyklischer Ausgänge auf Maximalwert überprüfen Ende
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If
                        AktMerker = False
                        If lebStd > aktStd Then ' ************************************************************************************* Stündliche Differenzbildung Anfang
                            ' Only 23 -> 0 is a normal change across the day. Any other backward
                            ' hour step is a time jump.
                            If lebStd = 23 And aktStd = 0 Then ' Wechsel von 2300 auf 0000
                                AktMerker = True                        'Stundenwechsel
                            Else           ' ********************** ab hier länger als eine Std Zeitsprung
                                ZStand_vor_Std = aktZaeWert                                              'h ZST vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Std, hWort, lWort)                              'h ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 61, CInt(hWort))                           'pseudo h Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 62, CInt(lWort))                           'pseudo h Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 2, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 3, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 4, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 5, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 49, CInt(aktStd))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 35, CInt(aktStd))     ' ehemal. lebStd jetzt aktuell
                                Zeitsprung = True
                                AktMerker = False  'Zeitsprung
                            End If
                        Else
                            If aktStd - lebStd > 1 Then      ' ************************************************************  Zeitdiff. größer als eine Std
                                ZStand_vor_Std = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Std, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 61, CInt(hWort))           'pseudo h Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 62, CInt(lWort))           'pseudo h Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 2, 0)                   'pseudo h Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 3, 0)                   'pseudo h Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 4, 0)                 'pseudo h Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 5, 0)                  'pseudo h Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 49, CInt(aktStd))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 35, CInt(aktStd))
                                AktMerker = False  'Zeitsprung
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                If lebStd <> aktStd Then      ' nächsteStd
                                    AktMerker = True
                                End If
                            End If
                        End If
                        If AktMerker Then                   'Stundenwechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 61))                             'h ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 62)                             'h Z-Stand
                            ' The completed hour is measured against the persisted baseline in
                            ' 61/62.
                            ZwWert = (Int16ToInt32(ZwWert, hWort, lWort))
                            StdBerDone = True
                            ' StdBerDone is set before the overflow test, so the hour pulse is
                            ' sent even when the difference is negative.
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letzter Stunde
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                                   'Umwandeln von I32 in I16-Wortpaar

                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 2, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 3, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 4, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 5, 0)
                                ZStand_vor_Std = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Std, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 61, CInt(hWort))       'h ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 62, CInt(lWort))             'h ZST LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 35, CInt(aktStd))          'lebende Std = aktuelle Std
                                ' Hourly history: the hour that just ended, lebStd 0..23, goes to
                                ' 80 + 2 * lebStd. Example: 13:00 to 14:00 is written to 106/107,
                                ' and hour 23 to 126/127, which is why 128 INTs are needed.
                                If Arraygroesse >= 128 Then
                                    Int32ToInt16(DiffZaeWert, hWort, lWort)                         'Umwandeln von I32 in I16-Wortpaar
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 80 + lebStd * 2, CInt(hWort))                  'Stunden Stat Diff HighWord geschrieben
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 81 + lebStd * 2, CInt(lWort))                  'Stunden Stat Diff LowWord geschrieben
                                End If
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 8                            'Ausgang vom Typ Bit
                                MaxWert = 0
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 4                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                               'Differenzbildung Ende
                        AktMerker = False
                        If lebTag > aktTag Then ' ********************************************************************************** Tagesberechnung Differenzbildung Anfang
                            ' Weekday values are 1 (Monday) to 7 (Sunday). Only Sunday -> Monday
                            ' is a normal backward change.
                            If lebTag = 7 And aktTag = 1 Then ' Wechsel Sonntag auf Montag
                                AktMerker = True                      'Merker für Tageswechsel
                            Else           ' ********************** ab hier länger als einen Tag Zeitsprung
                                ZStand_vor_Tag = aktZaeWert                                              'd Z-Stand vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Tag, hWort, lWort)                              'd ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 63, CInt(hWort))                           'pseudo d Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 64, CInt(lWort))                           'pseudo d Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 6, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 7, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 8, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 9, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 46, CInt(aktTag))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 32, CInt(aktTag))     ' ehemal. lebTag jetzt aktuell
                                Zeitsprung = True
                                AktMerker = False  'Zeitsprung
                            End If
                        Else
                            If aktTag - lebTag > 1 Then      ' ************************************************************  Zeitdiff. größer als einen Tag
                                ZStand_vor_Tag = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Tag, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 63, CInt(hWort))           'pseudo d Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 64, CInt(lWort))           'pseudo d Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 6, 0)                   'pseudo d Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 7, 0)                   'pseudo d Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 8, 0)                 'pseudo d Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 9, 0)                  'pseudo d Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 46, CInt(aktTag))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 32, CInt(aktTag))
                                AktMerker = False  'Zeitsprung
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                If lebTag <> aktTag Then      ' nur anders
                                    AktMerker = True
                                End If
                            End If
                        End If
                        ' The day pulse flag is set before the overflow test, as for the hour.
                        If AktMerker Then                  'Tageswechsel
                            TagBerDone = True
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 63))                             'd ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 64)                             'd Z-Stand
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                ' Differenz seit letztem Tag
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                      ' Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 6, CInt(hWort))       'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 7, CInt(lWort))       'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 8, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 9, 0)
                                ZStand_vor_Tag = aktZaeWert                            ' letzten d Z-Stand ablegen
                                Int32ToInt16(ZStand_vor_Tag, hWort, lWort)                  ' letzten d Z-Stand auf High- und Lowword
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 63, CInt(hWort))       'd ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 64, CInt(lWort)) 'd ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 32, CInt(aktTag))          'TagWechsel 
                                ' Weekday history: lebTag 1..7 maps to 130/131 for Monday up to
                                ' 142/143 for Sunday, which needs 144 INTs.
                                If Arraygroesse >= 144 Then
                                    Int32ToInt16(DiffZaeWert, hWort, lWort)                         'Umwandeln von I32 in I16-Wortpaar
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 128 + lebTag * 2, CInt(hWort))                  'Wochentag Stat Diff Alt1 HighWord geschrieben
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 129 + lebTag * 2, CInt(lWort))                  'Wochentag Stat Diff Alt1 LowWord geschrieben
                                End If
                                ' Day-of-month history with slot 218 as its live day. Day n is
                                ' written at 148 + 2 * n, so day 1 goes to 150/151 and day 31 to
                                ' 210/211.
                                If Arraygroesse >= 212 Then
                                    AktMonatsTag = VB.DateAndTime.Day(VB.DateAndTime.Now)
                                    ' On first use, slot 218 usually holds a value outside 1..31.
                                    ' No history is then written; only the current day is stored
                                    ' below.
                                    LeMonatsTag = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 218)        'lebender Monatstag
                                    If LeMonatsTag >= 1 And LeMonatsTag <= 31 Then
                                        ' hWort and lWort still hold the day difference from the
                                        ' weekday step. A size of 212 or more always passed that
                                        ' step's 144 check.
                                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 148 + LeMonatsTag * 2, CInt(hWort)) 'Monatstag Stat Diff Alt1 HighWord geschrieben
                                        VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 149 + LeMonatsTag * 2, CInt(lWort)) 'Monatstag Stat Diff Alt1 LowWord geschrieben
                                        ' Leaving the last day of a short month: days after it up
                                        ' to 31 are set to 0 so that the previous month's values
                                        ' do not remain. Example: leaving the 28th zeroes days 29,
                                        ' 30 and 31. Leaving the 31st needs no fill.
                                        If AktMonatsTag = 1 And LeMonatsTag > 27 And LeMonatsTag < 31 Then
                                            For Ix = LeMonatsTag + 1 To 31
                                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 148 + Ix * 2, 0) 'fehlende Monatstage auf 0 aktualisieren
                                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 149 + Ix * 2, 0) 'fehlende Monatstage auf 0 aktualisieren
                                            Next
                                        End If
                                    End If

                                    ' The day-of-month change is driven by the weekday change.
                                    ' Slot 218 is moved on only here.
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 218, CInt(AktMonatsTag))  'hochzählen des Monatstages
                                End If
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 9                            'Ausgang vom Typ Bit
                                MaxWert = 0
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 5                    'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If
                        AktMerker = False
                        If lebKaWo > aktKaWo Then ' ******************************************************************************* KalWochenberechnung Differenzbildung Anfang
                            ' Week numbers use Monday as the first day, and week 1 is the week
                            ' containing 1 January. Only 53 -> 1 is a normal backward change. Any
                            ' other backward week step is a time jump.
                            If lebKaWo = 53 And aktKaWo = 1 Then ' Wechsel 53->1 
                                AktMerker = True                        ' Merker für Wochenwechsel
                            Else           ' ********************** ab hier länger als eine Woche Zeitsprung
                                ZStand_vor_Woche = aktZaeWert                                              'w ZST vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Woche, hWort, lWort)                  'w ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 65, CInt(hWort))                           'pseudo w Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 66, CInt(lWort))                           'pseudo w Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 10, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 11, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 12, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 13, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 54, CInt(aktKaWo))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 31, CInt(aktKaWo))     ' ehemal. lebKaWo jetzt aktuell
                                Zeitsprung = True
                                AktMerker = False  'Zeitsprung
                            End If
                        Else
                            If aktKaWo - lebKaWo > 1 Then      ' ************************************************************  Zeitdiff. größer als eine KalWoche
                                ZStand_vor_Woche = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Woche, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 65, CInt(hWort))           'pseudo w Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 66, CInt(lWort))           'pseudo w Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 10, 0)                   'pseudo w Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 11, 0)                   'pseudo w Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 12, 0)                 'pseudo w Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 13, 0)                  'pseudo w Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 54, CInt(aktKaWo))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 31, CInt(aktKaWo))
                                Zeitsprung = True         'größere Zeitdifferenz
                                AktMerker = False  'Zeitsprung
                            Else
                                If lebKaWo <> aktKaWo Then      ' nur anders
                                    AktMerker = True
                                End If
                            End If
                        End If
                        If AktMerker Then                   'Wochenwechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 65))                             'w ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 66)                             'w Z-Stand
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letzter Woche
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 10, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 11, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 12, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 13, 0)
                                ZStand_vor_Woche = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Woche, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 65, CInt(hWort))       'w ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 66, CInt(lWort)) 'w ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 31, CInt(aktKaWo))          'lebende KaWo = aktuelle KaWo
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 10
                                ' mögl. Überlauf zykl. Ausgänge überprüfen
                                MaxWert = 0                               'Ausgang vom Typ Bit
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 6                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                              'Differenzbildung Ende
                        AktMerker = False
                        If lebMonat > aktMonat Then ' *********************************************************************************** Monatsdifferenz Anfang
                            ' Only December -> January is a normal backward change.
                            If lebMonat = 12 And aktMonat = 1 Then ' Wechsel Dezember auf Januar
                                AktMerker = True                'Merker für Monatswechsel
                            Else           ' ********************** ab hier länger als einen Monat Zeitsprung
                                ZStand_vor_Monat = aktZaeWert                                              'M ZST vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Monat, hWort, lWort)                              'M ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 67, CInt(hWort))                           'pseudo M Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 68, CInt(lWort))                           'pseudo M Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 14, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 15, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 16, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 17, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 47, CInt(aktMonat))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 33, CInt(aktMonat))     ' ehemal. lebMon jetzt aktuell
                                Zeitsprung = True
                                AktMerker = False  'Zeitsprung
                            End If
                        Else
                            If aktMonat - lebMonat > 1 Then      ' ************************************************************  Zeitdiff. größer als ein Monat
                                ZStand_vor_Monat = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Monat, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 67, CInt(hWort))           'pseudo M Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 68, CInt(lWort))           'pseudo M Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 14, 0)                   'pseudo M Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 15, 0)                   'pseudo M Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 16, 0)                 'pseudo M Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 17, 0)                  'pseudo M Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 47, CInt(aktMonat))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 33, CInt(aktMonat))
                                AktMerker = False  'Zeitsprung
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                If lebMonat <> aktMonat Then      ' nur anders
                                    AktMerker = True
                                End If
                            End If
                        End If
                        If AktMerker Then                   'Monatswechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 67))                             'M ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 68)                             'M Z-Stand
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letztem Monat
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 14, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 15, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 16, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 17, 0)
                                ZStand_vor_Monat = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Monat, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 67, CInt(hWort))       'M ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 68, CInt(lWort)) 'M ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 33, CInt(aktMonat))          'lebender Monat = aktueller Monat
                                ' Monthly history: the month that just ended, 1..12, goes to 218 +
                                ' 2 * lebMonat. January uses 220/221 and December 242/243, which
                                ' needs 244 INTs and never touches slot 218.
                                If Arraygroesse >= 244 Then
                                    Int32ToInt16(DiffZaeWert, hWort, lWort)                         'Umwandeln von I32 in I16-Wortpaar
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 218 + lebMonat * 2, CInt(hWort))                  'Alter MonatsDiff.HighWord geschrieben
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 219 + lebMonat * 2, CInt(lWort))                  'Alter MonatsDiff.LowWord geschrieben
                                End If
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 11                             'Ausgang vom Typ Bit
                                MaxWert = 0
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 7                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                              'Differenzbildung Ende
                        AktMerker = False
                        If lebQuartal > aktQuartal Then ' *************************************************************************** Quartals Differenzbildung Anfang
                            ' Only quarter 4 -> 1 is a normal backward change.
                            If lebQuartal = 4 And aktQuartal = 1 Then ' Wechsel Quartal 4 auf Quartal 1 des neuen Jahres
                                AktMerker = True                  'Merker für Quartalswechsel
                            Else           ' ********************** ab hier länger als ein Quartal Zeitsprung
                                ZStand_vor_Quart = aktZaeWert                                              'q ZST vor Start und Jahreswechsel
                                Int32ToInt16(ZStand_vor_Quart, hWort, lWort)                      'q ZST vor Start und Jahreswechsel
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 69, CInt(hWort))                           'pseudo q Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 70, CInt(lWort))                           'pseudo q Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 18, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 19, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 20, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 21, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 53, CInt(aktQuartal))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 30, CInt(aktQuartal))     ' ehemal. lebQuartal jetzt aktuell
                                Zeitsprung = True
                                AktMerker = False  'Zeitsprung
                            End If
                        Else
                            If aktQuartal - lebQuartal > 1 Then      ' ************************************************************  Zeitdiff. größer als ein Quartal
                                ZStand_vor_Quart = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Quart, hWort, lWort)                 'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 69, CInt(hWort))           'pseudo q Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 70, CInt(lWort))           'pseudo q Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 18, 0)                   'pseudo q Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 19, 0)                   'pseudo q Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 20, 0)                 'pseudo q Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 21, 0)                  'pseudo q Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 53, CInt(aktQuartal))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 30, CInt(aktQuartal))
                                Zeitsprung = True         'größere Zeitdifferenz
                                AktMerker = False  'Zeitsprung
                            Else
                                If lebQuartal <> aktQuartal Then      ' nur anders
                                    AktMerker = True
                                End If
                            End If ' hier Zeitsprung, Quartalswechsel für Quartal. 
                        End If
                        ' The quarter has no limit input and no limit flag. Its completed value
                        ' only goes to 18/19.
                        If AktMerker Then                   'Quartalswechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 69))                             'q ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 70)                             'q Z-Stand
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letztem Quartal
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 18, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 19, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 20, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 21, 0)
                                ZStand_vor_Quart = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Quart, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 69, CInt(hWort))       'q ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 70, CInt(lWort)) 'q ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 30, CInt(aktQuartal))          'lebendes Quartal = aktuelles Quartal
                                AktMerker = False
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                              'Differenzbildung Ende
                        AktMerker = False
                        ' A year has no rollover case, so any backward step is a time jump.
                        If lebJahr > aktJahr Then ' ***************************************************************************** Jahresdifferenz Anfang
                            ZStand_vor_Jahr = aktZaeWert                                              'j ZST vor Start und Jahreswechsel
                            Int32ToInt16(ZStand_vor_Jahr, hWort, lWort)                              'j ZST vor Start und Jahreswechsel
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 71, CInt(hWort))                           'pseudo j Z-Stand
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 72, CInt(lWort))                           'pseudo j Z-Stand
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 22, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 23, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 24, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 25, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 48, CInt(aktJahr))
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 34, CInt(aktJahr))     ' ehemal. lebJahr jetzt aktuell
                            Zeitsprung = True
                            AktMerker = False  'Zeitsprung
                        Else
                            ' A step of exactly one year closes the year. Larger steps are time
                            ' jumps.
                            If aktJahr - lebJahr > 1 Then      ' *********************************************************************************************  Zeitdiff. größer als 1 Jahr
                                ZStand_vor_Jahr = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Jahr, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 71, CInt(hWort))           'pseudo j Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 72, CInt(lWort))           'pseudo j Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 22, 0)                   'pseudo j Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 23, 0)                   'pseudo j Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 24, 0)                 'pseudo j Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 25, 0)                  'pseudo j Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 48, CInt(aktJahr))
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 34, CInt(aktJahr))
                                AktMerker = False  'Zeitsprung
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                If lebJahr <> aktJahr Then      ' nur anders
                                    AktMerker = True
                                End If
                            End If
                        End If
                        If AktMerker Then                   'Jahreswechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 71))                             'j ZST vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 72)                             'j Z-Stand
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letztem Jahr
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 22, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 23, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 24, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 25, 0)
                                ZStand_vor_Jahr = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_Jahr, hWort, lWort)                  'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 71, CInt(hWort))       'j ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 72, CInt(lWort)) 'j ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 34, CInt(aktJahr))          'lebendes Jahr = aktuelles Jahr
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 12                             'Ausgang vom Typ Bit
                                MaxWert = 0
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 8                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                              'Differenzbildung Ende
                        AktMerker = False
                        ' Billing year. A backward step or a step over more than one year is a
                        ' time jump. The year is closed only by the date rule below, once the year
                        ' number has advanced by one and the date in asTag and asMonat has been
                        ' reached. Until then slot 56 keeps the previous year, and the running
                        ' value in 57/58 keeps growing.
                        If lebAbrJahr > aktAbrJahr Then ' *************************************************************************** Abrechnungsjahrdifferenz Anfang
                            ZStand_vor_AbrJahr = aktZaeWert                                              'ZST Abrechnungsjahr vor Start und Jahreswechsel
                            Int32ToInt16(ZStand_vor_AbrJahr, hWort, lWort)                              'ZST Abrechnungsjahr vor Start und Jahreswechsel
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 73, CInt(hWort))                           'pseudo Abrechnungsjahr Z-Stand
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 74, CInt(lWort))                           'pseudo Abrechnungsjahr Z-Stand
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 26, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 27, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 57, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 58, 0)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 56, CInt(aktAbrJahr)) 'ehemal lebAbrJahr
                            Zeitsprung = True
                            AktMerker = False  'Zeitsprung
                        Else
                            If aktAbrJahr - lebAbrJahr > 1 Then      ' ************************************************************  Zeitdiff. größer als ein Abrechnungsjahr
                                ZStand_vor_AbrJahr = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_AbrJahr, hWort, lWort)                 'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 73, CInt(hWort))           'pseudo Abrechnungsjahr Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 74, CInt(lWort))           'pseudo Abrechnungsjahr Z-Stand
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 26, 0)                   'pseudo Abrechnungsjahr Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 27, 0)                   'pseudo Abrechnungsjahr Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 57, 0)                 'pseudo Abrechnungsjahr Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 58, 0)                  'pseudo Abrechnungsjahr Stat Differenz
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 56, CInt(aktAbrJahr))
                                AktMerker = False
                                Zeitsprung = True         'größere Zeitdifferenz
                            Else
                                ' Abrechnungsstichtag (Tag und Monat) im neuen Jahr erreicht
                                If asMonat > 0 And asTag > 0 Then
                                    If aktAbrJahr > lebAbrJahr Then
                                        ' Example with asMonat = 10 and asTag = 15: September 20
                                        ' does not close, October 14 does not, October 15 does,
                                        ' and November 1 does. The test repeats every minute
                                        ' change until it is met.
                                        If aktMonat >= asMonat Then
                                            If aktMTag >= asTag Or aktMonat > asMonat Then
                                                AktMerker = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' The billing limit uses m_IN(12) and m_Out(13), which are outside the
                        ' order used by the other periods.
                        If AktMerker Then                   'Abrechnungsjahreswechsel
                            hWort = (VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 73))                             'ZST Abrechnungsjahr vor Start und Jahreswechsel
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 74)                             'Z-Stand Abrechnungsjahr
                            ZwWert = Int16ToInt32(ZwWert, hWort, lWort)
                            If aktZaeWert >= ZwWert Then      ' ************************************************************ Differenzbildung Anfang
                                DiffZaeWert = aktZaeWert - ZwWert                                    'Differenz seit letztem Abrechnungsjahr
                                Int32ToInt16(DiffZaeWert, hWort, lWort)                   'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 26, CInt(hWort))                         'Hauptspeicher Statistikcounter HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 27, CInt(lWort))                         'Hauptspeicher Statistikcounter LowWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 57, 0)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 58, 0)
                                ZStand_vor_AbrJahr = aktZaeWert                            'Setzen des Zählerstandes
                                Int32ToInt16(ZStand_vor_AbrJahr, hWort, lWort)              'Umwandeln von I32 in I16-Wortpaar
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 73, CInt(hWort))       'ZST HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 74, CInt(lWort)) 'ZST Lowword ins aktuelle Out_1
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 56, CInt(aktAbrJahr))          'lebendes Abrechnungsjahr = aktuelles
                                AktMerker = False
                                'Merker zyklische Ausgänge
                                AusgangNR = 13                             'Ausgang vom Typ Bit
                                MaxWert = 0
                                If m_Out(AusgangNR).Anzahl = 1 Then         'nur ein Bit Max
                                    EingangNR = 12                          'Eingang mit Maximalwert
                                    If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then '   Maxwert konstant im Editor eingegeben
                                        MaxWert = CType(m_IN(EingangNR).Konstante, Long)
                                    ElseIf m_IN(EingangNR).Anzahl > 31 Then                '                   Maxwert als DINT verknüpft
                                        MaxWert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    ElseIf m_IN(EingangNR).Anzahl > 15 Then                '                   Maxwert als INT verknüpft
                                        MaxWert = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                    If MaxWert > 0 Then
                                        If DiffZaeWert > MaxWert Then
                                            VDF.WriteBitB(m_Out(AusgangNR).GR, m_Out(AusgangNR).PV, CInt(m_Out(AusgangNR).Offset), 1, CInt(1), CInt(False))
                                        End If
                                    End If
                                End If
                            Else
                                ZaeUeberlauf = True                                  'Zähler hat  Überlauf
                            End If
                        End If                                                                              'Differenzbildung Ende
                        AktMerker = False

                    End If
                    ' Runs when overflow was detected anywhere above or the reset latch is set.
                    ' Both flags are cleared at the end of this block.
                    If ZaeUeberlauf Or ResetEing Then                             ' Zählerüberlauf
                        If VDF.Array_Length(m_Out(1).GR, m_Out(1).PV) >= 72 Then
                            If ResetEing Then                           'Reseteingang ist gesetzt
                                ' A manual reset clears slots 0..29: every completed and running
                                ' period value and the usage since start. The billing running pair
                                ' 57/58 is not cleared.
                                For Ix = 0 To 29
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, Ix, 0)
                                Next
                            Else
                                ' Auto reset after overflow clears slot 1, every running pair, and
                                ' the billing pair 26/27. The completed values in 0, 2/3, 6/7,
                                ' 10/11, 14/15, 18/19 and 22/23 are kept.
                                If DisAutoReset = False Then            'kein Löschen des Arrays bei Zählerüberlauf und DisAutoreset=1
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 1, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 4, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 5, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 8, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 9, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 12, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 13, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 16, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 17, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 20, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 21, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 24, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 25, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 26, 0)
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 27, 0)
                                End If
                            End If
                            ' With auto reset disabled and no manual reset, nothing is
                            ' rebaselined. The minute baseline stays above the counter, so the
                            ' steady-state check reports overflow again on the next cycle, until a
                            ' reset or a minute time jump moves that baseline.
                            If DisAutoReset = False Or ResetEing = True Then
                                ' Slots 46..50, 53 and 54 log the time of this reset, in the same
                                ' slots the time jumps use.
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 46, CInt(aktTag))      ' Tag
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 47, CInt(aktMonat))    ' Monat
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 48, CInt(aktJahr))    ' Jahr
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 49, CInt(aktStd))           ' Stunde
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 50, CInt(aktMinu))           ' Minute
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 53, CInt(aktQuartal))           ' Quartal
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 54, CInt(aktKaWo))           ' Kalenderwoche
                                ' Slots 51/52 get the last counter value before the reset, taken
                                ' from 37/38 and written back unchanged.
                                hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 37)
                                lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 38)
                                ZStand_vor_Minu = Int16ToInt32(ZStand_vor_Minu, hWort, lWort)        'letzter Z-Stand
                                Int32ToInt16(ZStand_vor_Minu, hWort, lWort)
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 51, CInt(hWort))     ' Z-Stand vor Reset HighWord
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 52, CInt(lWort))     ' Z-Stand vor Reset LowWord
                                DiffZaeWert = aktZaeWert
                                Int32ToInt16(DiffZaeWert, hWort, lWort)
                                ' Sets the baseline pairs 59/60 through 71/72, minute to year, to
                                ' the current counter.
                                For Ix = 59 To 71 Step 2                                          'alle ZStände auf Wert setzen
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, Ix, CType(hWort, Integer))
                                    VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, Ix + 1, CType(lWort, Integer))
                                Next
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 30, CInt(aktQuartal))          'lebendes Quartal
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 31, CInt(aktKaWo))          'lebende KaWo
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 32, CInt(aktTag))          'lebender Tag
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 33, CInt(aktMonat))          'lebender Monat
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 34, CInt(aktJahr))          'lebendes Jahr
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 35, CInt(aktStd))          'lebende Std
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 36, CInt(aktMinu))          'lebende min
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 56, CInt(aktAbrJahr))       'lebendes Abrechnungsjahr
                                ' Relies on hWort and lWort still holding the words of aktZaeWert
                                ' from the split above the loop.
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 37, CInt(hWort))      'Z-Stand HighWord geschrieben
                                VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 38, CInt(lWort))      'Z-Stand LowWord geschrieben
                                ' The in-memory baselines are set as well, so the next
                                ' steady-state cycle starts every running value at 0.
                                ZStand_vor_Minu = aktZaeWert
                                ZStand_vor_Std = aktZaeWert
                                ZStand_vor_Tag = aktZaeWert
                                ZStand_vor_Woche = aktZaeWert
                                ZStand_vor_Monat = aktZaeWert
                                ZStand_vor_Quart = aktZaeWert
                                ZStand_vor_Jahr = aktZaeWert
                                ZStand_vor_AbrJahr = aktZaeWert
                            End If
                        End If
                        ' The overflow bit is set only for an overflow, never for a manual reset.
                        ' It is set even when auto reset is disabled.
                        If ResetEing = False Then           'autoreset Out_5
                            If m_Out(5).Anzahl = 1 Then                       ' 1 bitAusgang ist verdrahtet
                                VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, CInt(m_Out(5).Offset), 1, CInt(1), CInt(False))
                            End If
                        End If
                        ' This is the only place the reset latch is cleared. That also happens
                        ' when the array is shorter than 72 INTs and nothing was reset.
                        ResetEing = False
                        ZaeUeberlauf = False
                    End If
                End If
            End If
            ' The pulse outputs are handled after the calculation so that one cycle sets them all.
            ' This block only ever writes 1 to these bits and never clears them.
            If AktMinuMerker Then ' Ausgang setzen für I/O in VISAM.dat
                If m_Out(2).Anzahl = 1 Then                       ' 1 bitAusgang ist verdrahtet   'Minutenwechsel
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, CInt(1), CInt(False))
                End If
                AktMinuMerker = False
            End If
            ' The hour and day pulses use their own flags, because AktMerker has already been
            ' cleared and reused by the later periods.
            If StdBerDone Then ' Ausgang setzen für I/O in VISAM.dat
                If m_Out(3).Anzahl = 1 Then  ' 1 bitAusgang ist verdrahtet 'Stundenwechsel
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, CInt(1), CInt(False))
                End If
                StdBerDone = False
            End If
            If TagBerDone Then ' Ausgang setzen für I/O in VISAM.dat
                If m_Out(4).Anzahl = 1 Then  ' 1 bitAusgang ist verdrahtet  'Tageswechsel
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, CInt(m_Out(4).Offset), 1, CInt(1), CInt(False))
                End If
                TagBerDone = False
            End If

            If Zeitsprung Then
                Zeitsprung = False
                If m_Out(6).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, CInt(m_Out(6).Offset), 1, 1, 0)  'Ausgang Zeitsprung
                End If
                Zeitsprung = False
            End If

        Catch ex As Exception
            ' Any exception ends the cycle at the point it was raised. Writes already made to the
            ' array stay, and the next cycle starts again from the array contents.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Dim MilliSeconds_offset As Integer
    Dim HasMSInited As Boolean

    ''' <summary>
    ''' On Windows CE only, it waits until Now.Second changes and records TickCount mod 1000 at that
    ''' moment as the offset. It runs at most once and can block for up to one second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If HasMSInited Then Exit Sub
        HasMSInited = True
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            'Hole den Offset
            Dim akt_second As Integer = 0
            Dim akt_second1 As Integer = 0
            akt_second = Now.Second
            akt_second1 = akt_second
            While akt_second1 = akt_second
                akt_second1 = Now.Second
            End While

            ' TickCount becomes negative after about 24.9 days of uptime. Mod then yields a
            ' negative remainder, so 1000 is added here and in Milliseconds.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
        End If
    End Sub

    ''' <summary>
    ''' Milliseconds since the last second boundary, estimated from TickCount and the offset and
    ''' kept within 0..999. Example: with offset 300, a remainder of 750 gives 450 and a remainder
    ''' of 100 gives 800.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim akt As Integer = Environment.TickCount Mod 1000
        Dim rc As Integer
        If akt < 0 Then akt += 1000
        If akt >= MilliSeconds_offset Then
            rc = akt - MilliSeconds_offset
        Else
            rc = (1000 + akt - MilliSeconds_offset)
        End If
        If rc < 0 Then rc = 0
        If rc > 999 Then rc = 999
        Return rc
    End Function

    ''' <summary>
    ''' Used for the restart delay. On Windows CE the estimated milliseconds are added to
    ''' DateTime.Now. On other platforms Now is returned as is and the offset is never measured.
    ''' </summary>
    Public Function GetNow() As DateTime
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim rc As DateTime = System.DateTime.Now
            rc = rc.AddMilliseconds(Milliseconds())
            Return rc
        Else
            Return System.DateTime.Now
        End If
    End Function
    ''' <summary>
    ''' Splits an Integer into two Shorts from its BitConverter bytes: w1 gets bytes 0..1 and w2
    ''' gets bytes 2..3. On a little-endian machine, 70000 gives w1 = 4464 and w2 = 1. Int16ToInt32
    ''' uses the same order, so every pair in the array round-trips.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            'Aufteilen eines I32 auf Highword und LowWord
            Dim b(3) As Byte
            b = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(b, &H0)
            w2 = BitConverter.ToInt16(b, &H2)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the Integer from w1 in bytes 0..1 and w2 in bytes 2..3, the inverse of
    ''' Int32ToInt16. The result is stored in s and also returned, so callers may pass any Integer
    ''' variable as scratch.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        ' Zusammenfügen zweier I16-Worte zu einem I32-Wort
        Dim b1() As Byte = BitConverter.GetBytes(w1)
        Dim b2() As Byte = BitConverter.GetBytes(w2)
        Dim b(3) As Byte
        b1.CopyTo(b, &H0)
        b2.CopyTo(b, &H2)
        s = BitConverter.ToInt32(b, &H0)
        Return s
    End Function
    ''' <summary>
    ''' All three values come from a fresh read of Now.
    ''' </summary>
    Private Sub AktuelleKalWocheQuartal(ByRef WoTag As Short, ByRef KalWo As Short, ByRef Quartal As Short)
        ' WoTag liefert den Wochentag von Montag bis Sonntag als Integer Montag=1 ...Sonntag=7, 
        ' KalWo liefert die Kalenderwoche des aktuellen Jahres
        ' Quartal liefert das akt. Kalenderquartal als Integer
        Dim aktDatZeit As DateTime
        aktDatZeit = VB.DateAndTime.Now()
        WoTag = VB.DateAndTime.DatePart(VB.DateInterval.Weekday, aktDatZeit,
                             VB.FirstDayOfWeek.Monday, VB.FirstWeekOfYear.Jan1)
        ' Week 1 is the week containing 1 January, with Monday as the first day.
        KalWo = VB.DateAndTime.DatePart(VB.DateInterval.WeekOfYear, aktDatZeit, VB.FirstDayOfWeek.Monday, VB.FirstWeekOfYear.Jan1)
        Quartal = VB.DateAndTime.DatePart(VB.DateInterval.Quarter, aktDatZeit, VB.FirstDayOfWeek.Monday, VB.FirstWeekOfYear.Jan1)
    End Sub

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2019 Example Automation GmbH, www.fb-vendor.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.2.7"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.01.17"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes, takes the square root and stores it in an Integer, so the fraction
    ''' is rounded. Example: "AB" gives 65 + 66 = 131, whose root 11.45 becomes 11. An empty string
    ''' returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim i As Integer
        Dim NValue As Integer
        If t.Length = 0 Then Return ""
        For i = 0 To t.Length - 1
            NValue += Asc(t.Substring(i, 1))
        Next
        NValue = Math.Sqrt(NValue)
        Return NValue.ToString
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return (m_FB_RunningTime)
        End Get
    End Property
    ''' <summary>
    ''' Index n describes m_IN(n + 1).
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index

                Case 0
                    Return "DINT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "DINT"
                Case 3
                    Return "DINT"
                Case 4
                    Return "DINT"
                Case 5
                    Return "DINT"
                Case 6
                    Return "DINT"
                Case 7
                    Return "DINT"
                Case 8
                    Return "BIT"
                Case 9
                    Return "BYTE"
                Case 10
                    Return "BYTE"
                Case 11
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return (2)
                Case 1
                    Return (0)
                Case 2, 3, 4, 5, 6, 7, 8, 9, 10, 11
                    Return (0)
                Case Else
                    Return (0)
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 returns the category name, not a parameter.
                Case -1
                    Return Categories(6)
                Case 0
                    Return "Counter"
                Case 1
                    Return "Reset"
                Case 2
                    Return "m max."
                Case 3
                    Return "h max."
                Case 4
                    Return "d max."
                Case 5
                    Return "w max."
                Case 6
                    Return "M max."
                Case 7
                    Return "j max."
                Case 8
                    Return "disable auto reset"
                Case 9
                    Return "as day"
                Case 10
                    Return "as month"
                Case 11
                    Return "as max."
                Case Else
                    Return ("")
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return (m_IN_Parameter_Length)
        End Get
    End Property

    ''' <summary>
    ''' Index n describes m_Out(n + 1). Only the statistics array is not a bit.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "Array of INT"
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12
                    Return "BIT"
                Case Else
                    Return ("BIT")
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return ("Stats")
                Case 1
                    Return ("m done")
                Case 2
                    Return ("h done")
                Case 3
                    Return ("d done")
                Case 4
                    Return ("Overflow")
                Case 5
                    Return ("Time jump")
                Case 6
                    Return ("m > max.")
                Case 7
                    Return ("h > max.")
                Case 8
                    Return ("d > max.")
                Case 9
                    Return ("w > max.")
                Case 10
                    Return ("M > max.")
                Case 11
                    Return ("j > max.")
                Case 12
                    Return ("as j > max.")
                Case Else
                    Return (" ")
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return (2)
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12
                    Return (0)
                Case Else
                    Return (0)
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return (m_Out_Parameter_Length)
        End Get
    End Property
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return (m_Condition)
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' FB_Sekuendlich makes the host call FB_Execute once per second, which the restart delay and
    ''' the minute change detection depend on.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return (Conditions.FB_Sekuendlich)
        End Get
    End Property
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return (m_LanguageID)
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return ("Zählerstatistik - Array")

                Case 1
                    Return ("Counter stats to array")

                Case Else
                    Return ("Counter stats to array")
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return (m_Name)
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return (m_FB_NR)
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return (m_Timeout)
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return (True)
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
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
    Dim m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return (m_MainForm)
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
