Imports System.Threading
Imports FB_Interfaces.Lannetec

''' <summary>
''' This function block tracks the minimum, maximum and average of a REAL input. Its state lives in
''' fields between calls, so one instance serves one block.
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
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB MinMaxAv REAL"
    ''' <summary>
    ''' Both lengths must match the index ranges answered by the parameter Type and Description
    ''' properties.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 3
    Private m_Out_Parameter_Length As Integer = 6
    Dim DezTrenZ As Short = 0
    Dim m_min As Single
    Dim m_max As Single
    Dim m_mittelwert As Single
    Dim altWert As Single
    ''' <summary>
    ''' The running sum is a Double, so it keeps more precision than the Single samples it adds.
    ''' </summary>
    Dim Summe As Double
    Dim Anzahl As Integer
    Dim StartTime As DateTime
    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Dim Wert As Single
    Private MilliSeconds_offset As Integer
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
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
        control = 8
        handling_input_ass = 9
    End Enum

    Private Enum Conditions
        FB_No_condition         ' kein Zyklusaufruf
        FB_Zyklisch            ' Wird Automatisch Zyklisch bei jeden Karten Attach aufgerufen
        FB_VDF_BEDINGUNG          ' Wird NUR aufgerufen wenn in unter Bedingungen 'Zyklusmodus' eingetragen ist
        FB_Sekuendlich            ' FB wird jede Sekunde aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Sekuendlich_10         ' FB wird jede 10 Sekunde aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Minütlich            ' FB wird jede Minute aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Minütlich_5             ' FB wird jede 5 Minuten aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Minütlich_10          ' FB wird jede 10 Minuten aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Minütlich_15          ' FB wird jede 15 Minuten aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Stündlich            ' FB wird jede Stunde aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Tageswechsel            ' FB wird jeden Tag aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_TagesAbschluss          ' FB wird am Tagesabschluss aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Wochenwechsel           ' FB wird jede Woche aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Monatswechsel          ' FB wird jeden Monat aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Jahreswechsel          ' FB wird jedes Jahr aufgerufen (Mit Dem "CALROZO-Keeper des Anwenders")
        FB_Bildwechsel = 30         ' FB wird bei jedem Start aufgerufen (Mit Dem "Zyklusmodus" in den VDF_Bedingungen)
        FB_Startabgeschlossen       ' FB Bedingung bestimmen, Wird aufgerufen wenn Visam nach dem Programmstart vollständig aufgerufen ist
        FB_Beenden           ' FB wird bei jedem Beenden des Programms bzw. beim UnHook des FB's aufgerufen (zB F8)
        FB_FehlerCALROZO          ' reserviert
        FB_Feldeingabe                      ' Bedingung um manuelles eingeben in Feldern zu überwachen 
        FB_LayerÄnderung
        FB_LAST                       ' reserviert
    End Enum

    Public Sub New()

    End Sub

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
            Return Nothing
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        '************************************************************************************************************************************
        'Der FB wird jedes mal aufgerufen wenn der Bildschirm gewechselt wird oder der FB 'Hooked' wurde.
        'Hier sollen die Vorbedingungen für die spätere fehlerfreie Arbeit an der Graphikkarte gewährleistet werden.
        'Der FB hat 2 Conditionslisten. Es können mehrere Bedingungen(Zeiträume,Bildschirmwechsel etc.)  für den FB definiert werden. 
        '(Bedingungen für den FB, Bedingung Verknüpfen mit UND)
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'Darüber hinaus können auch einzelnen Karten(Variablen). Hierzu wird in einer VB_Procedure die Bedingung: 'Zyklusmodus' (2) bestimmt
        'Welche Karte der FB ändert. Wenn sich der Wert einer Variable ändert wird der FB danach automatisch aufgerufen.
        'Als Beispiel dient der 'Visam_Default'. Wenn der Bediener einen Schaltvorgang auslöst, wird der der FB aufgerufen.
        '***********************************************************************************************************************************************************************


        Dim i As Integer
        ' Host arrays are copied into fixed 256-entry arrays, and more than 256 entries would
        ' raise an IndexOutOfRangeException. The inputs described as index 0, 1 and 2 are read
        ' from entries 1, 2 and 3 here, and outputs likewise sit one entry higher.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next i
        For i = 0 To (Out_P.Length - 1)
            m_Out(i) = Out_P(i)
        Next i

        Dim neueSumme As Single
        Dim max As Single
        Dim min As Single
        If m_IN(1).Anzahl > 0 Then
            neueSumme = VDF.ReadReal(m_IN(1).GR, m_IN(1).PV)
        End If
        ' Stored extremes are restored only when both REAL outputs are bound. The local max holds
        ' output 1, the minimum, and the local min holds output 3, the maximum. The test therefore
        ' passes when the stored maximum exceeds the stored minimum. Example: output 1 = 2.5 and
        ' output 3 = 7.0 give m_min 2.5 and m_max 7.0.
        If m_Out(1).Anzahl > 31 And m_Out(3).Anzahl > 31 Then
            max = VDF.ReadReal(m_Out(1).GR, m_Out(1).PV)
            min = VDF.ReadReal(m_Out(3).GR, m_Out(3).PV)
        End If
        ' Summe and Anzahl restart at zero while the average keeps the seed; the first accepted
        ' sample replaces it with that sample alone.
        m_mittelwert = neueSumme
        Summe = 0
        Anzahl = 0
        ' altWert must differ from the seed so the first change-mode call accepts the current
        ' value even if it has not changed.
        If neueSumme = 0 Then altWert = 1 Else altWert = 0
        If min > max Then
            m_min = max
            m_max = min
        Else
            m_min = neueSumme
            m_max = neueSumme
            ' REAL outputs are written only when their Anzahl exceeds 31, and bit outputs only
            ' when it is above 0. The same guards apply throughout.
            If m_Out(1).Anzahl > 31 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, m_min, 0)
            If m_Out(3).Anzahl > 31 Then VDF.WriteReal(m_Out(3).GR, m_Out(3).PV, m_max, 0)
        End If
        ' Setting the deadline to now lets interval mode accept a sample on the first call after
        ' init.
        StartTime = GetNow()
    End Sub
    Private Sub ShowMSG_Info()
        MsgBox(strMessageboxtext, MsgBoxStyle.Information)
    End Sub
    Private Sub ShowMSG_Error()
        MsgBox(strMessageboxtext, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close
        '************************************************************************************************************************************
        'Hier können noch vorhandene Verbindungen, Kommunikationspartner geschlossen werden.
        'Der FB wird auch bei jedem Bildschirmwechsel aufgerufen. Hier sollten dann, ähnlich wie bei FB_Close, Verbindungen, Kommunikationspartner usw.
        'geschlossen werden. Der Hauptunterschied besteht darin, dass bei einem Bildschirmwechsel(geänderte Conditionliste), 
        'keine Eigenschaften <Property> des FB's verändert werden, da die weitere Verarbeitung des FB's erhalten bleibt.
        'Nach dem Austitt aus FB_Close (Bei Bildschirmwechsel) werden, sofern diese noch vorhanden sind, die direkt gebundenen Variablen ermittelt, 
        'und anschließend erst wieder FB_Execute aufgerufen, sei es, um auf das Ableben einzelner Angeschlossener Variable zu reagieren oder aber 
        'die Programmierten Bedingungen für den FB gerade erfüllt werden.
        '***********************************************************************************************************************************************************************
    End Sub
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
        '*************************************************************************
        'Hier wird lediglich die damals programmierte DLL wieder geladen
        'Es wird NICHT FB_Close aufgerufen!
        'Eventuell Programmierter Code hier, wird aber beim nächsten Start von Visam
        'bei der FB_Initialisierung ausgeführt.
        'Es Könnte aber auch das Rücksetzen der DLL sein,wie z.B. eine Änderung
        'beim Programmieren.
        '*************************************************************************
    End Function
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Try
            If FB_Paused = -1 Then

            Else
                'IN(0) wird an FB_Execute weitergeleitet.

                If m_IN(1).Anzahl > 0 Then
                    ' If the value input is unbound, Wert keeps its last value (0 before any
                    ' read), and min, max and average go on working with it.
                    Wert = VDF.ReadReal(m_IN(1).GR, m_IN(1).PV)
                End If
                Dim zeitDiff As Integer = 0
                ' A constant interval takes precedence over a bound variable. A constant that
                ' fails to convert to Integer leaves zeitDiff at 0, which selects change-driven
                ' averaging. Example: "250" gives 250 ms.
                If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                    Try
                        zeitDiff = m_IN(3).Konstante
                    Catch ex As Exception
                    End Try

                ElseIf m_IN(3).Anzahl > 0 Then

                    zeitDiff = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                End If
                '******************************************************************
                'Reset
                Dim Reset As Integer
                ' Reset runs before the min/max checks, so the value it seeds with raises no
                ' change flank on the same call.
                If m_IN(2).Anzahl > 0 Then
                    Reset = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)
                    If Reset = 1 Then
                        m_min = Wert
                        m_max = Wert
                        m_mittelwert = Wert
                        Summe = 0
                        Anzahl = 0
                        If Wert = 0 Then altWert = 1 Else altWert = 0
                        ' The reset bit is written back to 0, so each setting of the bit resets
                        ' only once.
                        VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                        ' The average output is not written here. It changes at the next accepted
                        ' sample, which in change mode is this same call because altWert now
                        ' differs from Wert.
                        If m_Out(1).Anzahl > 31 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                        ' Only this path clears the min and max flank bits; the checks below only
                        ' ever set them.
                        If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        If m_Out(3).Anzahl > 31 Then VDF.WriteReal(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                        If m_Out(4).Anzahl > 0 Then VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)

                    End If
                End If
                '******************************************************************
                If Wert < m_min Then
                    ' Comparisons are strict, so a value equal to the current extreme writes
                    ' nothing and raises no flank.
                    m_min = Wert
                    If m_Out(1).Anzahl > 31 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                    If m_Out(2).Anzahl > 0 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
                If Wert > m_max Then
                    m_max = Wert
                    If m_Out(3).Anzahl > 31 Then VDF.WriteReal(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                    If m_Out(4).Anzahl > 0 Then VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                End If

                '******************************************************************
                'Mittelwert
                If m_Out(5).Anzahl > 31 Then
                    Dim addValue As Boolean = False
                    ' Interval mode accepts a sample once the clock passes StartTime. The next
                    ' deadline counts from the time of acceptance, not from the previous deadline.
                    ' Example: zeitDiff 500 and a call at t = 1200 ms accept a sample and set the
                    ' deadline to 1700 ms. Calls before then add nothing, and a late call at 1900
                    ' ms moves the deadline to 2400 ms.
                    If zeitDiff > 0 Then
                        If GetNow() > StartTime Then
                            addValue = True
                            StartTime = GetNow()
                            StartTime = StartTime.AddMilliseconds(zeitDiff)
                        End If
                    Else
                        ' Change mode counts a sample only when it differs from the last accepted
                        ' one, so a constant input adds one sample and no further weight. Example:
                        ' inputs 2, 2, 4, 4, 9 give samples 2, 4, 9 and an average of 5.
                        If Wert <> altWert Then
                            addValue = True
                        End If
                    End If
                    If addValue = True Then

                        Summe = Summe + Wert
                        Anzahl = Anzahl + 1
                        altWert = Wert
                        addValue = False
                        ' Anzahl is at least 1 here, so this never divides by zero.
                        m_mittelwert = Summe / Anzahl
                        If m_Out(6).Anzahl > 0 Then
                            If zeitDiff > 0 Then
                                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                            Else
                                ' This comparison runs before the write below, so it sees the
                                ' average output left by the previous accepted sample. In interval
                                ' mode the flag is raised on every accepted sample instead.
                                If m_mittelwert <> VDF.ReadReal(m_Out(5).GR, m_Out(5).PV) Then
                                    VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                                End If
                            End If

                        End If
                        VDF.WriteReal(m_Out(5).GR, m_Out(5).PV, m_mittelwert, 0)
                    End If

                End If
            End If
        Catch ex As Exception
            ' Any exception ends this call. The text is kept for FB_ErrorText and the average
            ' restarts from Wert, while min and max are kept. altWert is set to differ from Wert
            ' so the next change-mode call accepts a sample.
            p_ErrorString = ex.ToString
            m_mittelwert = Wert
            If Wert = 0 Then altWert = -1 Else altWert = 0
            Summe = 0
            Anzahl = 0

        End Try
        '************************************************************************************************************************************
        'Der FB wird jedes mal aufgerufen wenn der Bildschirm gewechselt wird oder der FB 'Hooked' wurde. 
        'Der FB hat 2 Conditionslisten. Es können mehrere Bedingungen(Zeiträume, Bildschirmwechsel etc.) für den FB definiert werden. 
        '(Bedingungen für den FB, Bedingung Verknüpfen mit UND)
        '------------------------------------------------------------------------------------------------------------------------------------------------
        'Darüber hinaus können auch einzelnen Karten(Variablen). Hierzu wird in einer VB_Procedure die Bedingung: 'Zyklusmodus' (2) bestimmt
        'Welche Karte der FB ändert. Wenn sich der Wert einer Variable ändert wird der FB danach automatisch aufgerufen.
        'Als Beispiel dient der 'Visam_Default'. Wenn der Bediener einen Schaltvorgang auslöst, wird der der FB aufgerufen.
        '*************************************************************************************************************************************************************************

    End Function

    Private Sub InitMilliSeconds()
        Static MSecState As Boolean
        ' A Static local in an instance method is kept per instance, so each instance calibrates
        ' once. On CE that first call busy-waits up to one second for the seconds to roll over.
        If MSecState Then Return
        MSecState = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim secondsnow As Integer = 0
            Dim secondscheck As Integer = 0
            'System time has Second resolution only. We initialize the millisecond offset by waiting for a change in seconds
            'Get current seconds
            secondsnow = Now.Second

            'Wait for change in seconds
            secondscheck = secondsnow
            Do Until (secondscheck <> secondsnow)
                secondscheck = Now.Second
            Loop

            ' At this point in time, seconds are equal to zero (i.e. millseconds is equal to zero), 
            'and remainder from system ticks modulus 1000 is the millisecond offset relative to system time seconds
            'Compute the millsecond offset from system tick count modulo 1000
            MilliSeconds_offset = Environment.TickCount Mod 1000
            'Tick Count should never be negative, but ...... interesting computer that would be !
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub

    Private Function Milliseconds() As Integer
        Dim millisecondscalculation As Integer
        Dim millisecondsnow As Integer
        'Handle digression from expected behaviour of GetTickCount
        millisecondsnow = Environment.TickCount Mod 1000
        ' Environment.TickCount turns negative after about 24.9 days of uptime, and Mod keeps the
        ' sign, so 1000 is added to the remainder.
        If millisecondsnow < 0 Then millisecondsnow += 1000
        If millisecondsnow >= MilliSeconds_offset Then
            ' The remainder is shifted by the offset and wrapped into one second. Example: offset
            ' 300 with remainder 750 gives 450, and with remainder 100 gives 800.
            millisecondscalculation = millisecondsnow - MilliSeconds_offset
        Else
            millisecondscalculation = 1000 + millisecondsnow - MilliSeconds_offset
        End If
        'millisecondscalculation should not be negative, but ....... interesting computer that would be!
        If millisecondscalculation < 0 Then
            millisecondscalculation = 0
        End If
        'Just in case GetTickCount did not change, but system seconds did, avoid 1000 millseconds
        If millisecondscalculation > 999 Then
            millisecondscalculation = 999
        End If

        Return millisecondscalculation
    End Function


    Public Function GetNow() As DateTime
        ' On CE the tick-based milliseconds are added to the system time, which is taken to carry
        ' whole seconds only. Elsewhere DateTime.Now is used as is.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim DatumUhr As DateTime = System.DateTime.Now
            DatumUhr = DatumUhr.AddMilliseconds(Milliseconds)
            Return DatumUhr
        Else
            Return DateTime.Now
        End If
    End Function


    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
        '*****************************************************************************************************
        'Über Parameterer können Parameter übergeben werden, welche nur einmal am FB,bzw. einmal su autoDebug
        'Über FB_Reset kann festgestellt werden, dass der FB neu aufgerufen (Programmiert) wurde. 
        'Es Könnte aber auch das Rücksetzen der DLL sein,wie z.B. eine Änderung beim Programmieren.
        '*****************************************************************************************************

        'Anschließend werden nur die Parameterindex von IN_P und Out_P übergeben.
    End Function

    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "A. Muster u. B. Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Muster Automation GmbH, www.muster-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.07.20"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        ' The result is the sum of the character codes, square-rooted, then rounded on assignment
        ' to Integer. Example: "abc" gives 97 + 98 + 99 = 294, root 17.15, result "17".
        If t.Length = 0 Then Return ""
        Dim c As Integer
        Dim i As Integer
        For i = 0 To t.Length - 1
            c = c + Asc(t.Substring(i, 1))
        Next

        c = Math.Sqrt(c)
        Return c.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        'FB_RunningTime teilt der CPU mit, wie lange der FB gebraucht hat um abgearbeitet zu worden.
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            ' Index 0 is the value (REAL), 1 the reset (BIT) and 2 the interval (INT). These must
            ' stay in step with the entries read in FB_Execute and with m_IN_Parameter_Length.
            Select Case Index
                Case 0 : Return "REAL"
                Case 1 : Return "BIT"
                Case 2 : Return "INT"
                Case Else : Return "BIT"

            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 2
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 returns the block's category instead of a parameter text.
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0 : ''IN(0) 
                    Return "Value"
                Case 1 : ' IN(1)
                    Return "Reset"
                Case 2 : ' IN(2) 
                    Return "Av.trig.time (ms)"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        'Gibt die Anzahl der benötigten Eingangsparameter an.
        Get
            Return m_IN_Parameter_Length

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            ' Even indices are the REAL values and odd ones their flank bits. In FB_Execute they
            ' sit one entry higher, where the REAL outputs use the Anzahl > 31 guard.
            Select Case Index
                Case 1, 3, 5 : Return "BIT"
                Case 0, 2, 4 : Return "REAL"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "Min value"
                Case 1 : Return "Min change flank"
                Case 2 : Return "Max value"
                Case 3 : Return "Max change flank"
                Case 4 : Return "Average value"
                Case 5 : Return "Average change flank"
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case 2 : Return 1
                Case 3 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        'Anzahl der Ausgangsparameter.
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        'Alle Bedingungen werden mit Oder verknüpft. 
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value

        End Set
    End Property


    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        'Alle Bedingungen werden mit Und verknüpft. 
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        'Property, die in Visam helfen soll die richtige Sprache zu bestimmen.
        'Deutsch:= 0
        'English:= 1
        'Frech:= 2
        'Spanisch:= 3
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' Wird zum Lokalisieren der benötigten Sprache gebraucht
            Select Case m_LanguageID
                Case 0 : Return "Min-, Max-, Mittel- Werte"
                Case 1 : Return "Min-, Max-, Average- values"
                Case Else : Return "Min-, Max-, Average- values"

            End Select
        End Get
    End Property



    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            'Der Name der DLL. Um mögliche Kollisionen mit schon vorhandenen dll's zu vermeiden, 
            'sollte der Name eindeutig sein.
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            'Ist die von Visam erzeugte Nummer zur Eindeutigen Zuordnung der DLL.
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            'Dient als Schutz vor Endlosschleifen. Visam merkt sich die epc Zeit vor dem Aufruf des FB. 
            'Anschließend wird die Zeit sekündlich aufgezeichnet.
            'Sollte der FB schneller Timeouten als mit der Eigenschaft FB_Timeout vorgegeben, endet Visam muss aus Sicherheitsgründen
            'das Programm abrupt beenden.
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False

        End Get
    End Property

    Private m_MainForm As Object
    Public Overloads Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get

        Set(ByVal Value As Object)
            'Wird von Visam beim Setzen der 'FB_GUI' Property aufgerufen. (True dann Main_Form wird gesetzt)
            m_MainForm = Value
        End Set
    End Property
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements IFB.VDF
        Get
            'Visam bindet Direkt das Arbeitsobjekt Ein.
            'Damit können Datenpunkte gelesen und geschrieben werden.
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements IFB.CALROZO
        Get
            'Visam bindet Direkt das Arbeitsobjekt Ein.
            'Damit können Zeitschaltuhren programmiert werden.
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements IFB.DEBUG
        Get
            ' Über DEBUG.Print( Message as String  can die endgültige kompilierte Version ohne Probleme protokolliert werden.
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
