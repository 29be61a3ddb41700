' Fills a timer-switch integer array with German public holidays for the current year, marking
' each holiday slot with a special-day number chosen by the caller. The host passes parameter
' descriptors through FB_Init, assigns the VDF accessor, then calls FB_Execute. FB_Execute reads
' the three inputs (as constants or through VDF) and clears old marks. It then computes Easter
' with integer arithmetic to place the movable feasts, writes fixed and state-dependent dates, and
' sets the status and leap-year bits. The array reserves 33 slots per month starting at index 20,
' so a date maps to 20 + (month-1)*33 + day-1. The other members describe parameters and metadata
' to the host, and GetNow gives a millisecond-refined clock on Windows CE.
Option Strict Off

Imports FB_Interfaces.Lannetec
Imports System.Runtime.InteropServices

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB


#Region "DB-Parameter"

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

    ''' <summary>
    ''' Exposes p_ErrorString, which FB_Execute fills with the full exception text when a step
    ''' fails; a later successful run does not clear it, so the message stays until the host
    ''' overwrites it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer

#End Region
    ''' <summary>
    ''' Copies of the host's input and output descriptors, filled by FB_Init; FB_Execute reads slots
    ''' 1 to 3 of m_IN and 1 to 4 of m_Out, and does not touch slot 0.
    ''' </summary>
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB TAy G_Holidays"

    ''' <summary>
    ''' Parameter counts reported to the host; they match the three inputs and four outputs named by
    ''' the description properties.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 3
    Dim m_Out_Parameter_Length As Integer = 4

    Dim strMessageboxtext As String = ""

    Dim p_ErrorString As String = ""
    Dim HilfsBit As Boolean = False

    ''' <summary>
    ''' FB_Execute declares its own local Eingang, so this field does not change there; Ausgang is
    ''' the field and keeps the last output slot handled.
    ''' </summary>
    Dim Eingang As Short = 0
    Dim Ausgang As Short = 0

    ''' <summary>
    ''' Input values are kept in fields between calls. If an input's constant is an empty string, or
    ''' its process value has a width that is not accepted, the value from the previous execution
    ''' (or the initial 0) is used again.
    ''' </summary>
    Dim SondertagNummer As Integer
    Dim Bundesland As Integer = 0
    Dim RegioOpt As Short = 0
    Dim leapyear As Short = 0

    Dim inx As Short = 0
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' Category names in the same order as CategorieType, so an enum value can serve as the index
    ''' into this array.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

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

    ''' <summary>
    ''' Named trigger codes with explicit values; the values 15 to 29 are left unassigned.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3
        FB_Sekuendlich_10 = 4
        FB_Minütlich = 5
        FB_Minütlich_5 = 6
        FB_Minütlich_10 = 7
        FB_Minütlich_15 = 8
        FB_Stündlich = 9
        FB_Tageswechsel = 10
        FB_TagesAbschluss = 11
        FB_Wochenwechsel = 12
        FB_Monatswechsel = 13
        FB_Jahreswechsel = 14
        FB_Bildwechsel = 30
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum


#Region "Paused"

    Public Property FB_Paused() As Integer Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Copies the descriptor arrays element by element into the 256-slot fields; a longer array
    ''' raises an index exception, and a shorter one leaves the remaining slots as they were.
    ''' Bedingung is not read.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        Dim i As Integer

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' No return value is ever assigned, so callers always get 0, and failures show only through
    ''' FB_ErrorText. Any early Exit Try leaves the array and status bits exactly as they were.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute

        Dim Eingang As Object

        Try

            If FB_Paused = True Then
                Exit Try
            End If

            REM ## Eingangparameter 1: SondertagNummer
            Eingang = 1
            ' Under Option Strict Off, a non-empty constant string is converted to the integer
            ' implicitly; a Nothing constant falls back to reading the process value, and for this
            ' input only when its width is exactly 16.
            If Not (m_IN(Eingang).Konstante Is Nothing) Then
                If m_IN(Eingang).Konstante.Length > 0 Then
                    SondertagNummer = m_IN(Eingang).Konstante
                End If
            ElseIf m_IN(Eingang).Anzahl = 16 Then
                SondertagNummer = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
            End If
            ' A tag below 2 or above 9 aborts before anything is cleared or written, so a tag of 0
            ' or 1 leaves the array untouched.
            If SondertagNummer < 2 Or SondertagNummer > 9 Then _
                Exit Try

            REM ## Eingangparameter 2: Bundesland (1-16; Baden-Württemberg(1), Bayern(2), Berlin(3), Brandenburg(4),
            REM ## Bremen(5), Hamburg(6), Hessen(7), Mecklenburg-Vorpommern(8), Niedersachsen(9), Nordrhein-Westfalen(10),
            REM ## Rheinland-Pfalz(11), Saarland(12), Sachsen(13), Sachsen-Anhalt(14), Schleswig-Holstein(15), Thüringen(16))
            Eingang = 2
            If Not (m_IN(Eingang).Konstante Is Nothing) Then
                If m_IN(Eingang).Konstante.Length > 0 Then
                    Bundesland = m_IN(Eingang).Konstante
                End If
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                Bundesland = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
            End If

            REM ## Eingangsparameter 3: RegioOpt = gibt unterschiedliche regionale Feiertage z.B. in Bayern an
            Eingang = 3
            If Not (m_IN(Eingang).Konstante Is Nothing) Then
                If m_IN(Eingang).Konstante.Length > 0 Then
                    ' RegioOpt is a Short, so the result of CInt is narrowed implicitly.
                    RegioOpt = CInt(m_IN(Eingang).Konstante)
                End If
            ElseIf m_IN(Eingang).Anzahl > 15 Then
                RegioOpt = VDF.ReadInt(m_IN(Eingang).GR, m_IN(Eingang).PV)
            End If

            REM ## Ausgangsparameter 1: TS-Array
            Ausgang = 1
            ' The target array must report at least 1938 elements; a smaller array ends execution
            ' without clearing, writing or setting any status bit.
            If VDF.Array_Length(m_Out(Ausgang).GR, m_Out(Ausgang).PV) < 1938 Then _
                Exit Try

            REM ## zuerst einmal SondertagNummer raus löschen (falls es Sondertag adaptiert werden soll - er wird neu dann eingesetzt)
            inx = 20
            ' Removes this tag from indices 20 through 414, so a rerun with a changed state or
            ' option leaves no stale holiday marks; slots that hold other tags are kept.
            While inx < 415
                If VDF.ReadArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, inx) = SondertagNummer Then
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, inx, 0)
                End If
                inx = inx + 1
            End While

            ' Projektbeginn holds the array index of the date being written.
            Dim Projektbeginn As Integer = 0
            Dim SondertagString As String
            Dim i As Integer
            Dim a As Integer
            Dim m As Integer
            Dim b As Double
            Dim e As Integer
            Dim f As Integer
            Dim h As Double
            Dim i1 As Integer
            Dim j As Integer
            Dim K As Integer
            Dim l As Integer
            Dim m1 As Integer
            Dim n As Double
            Dim o As Double
            Dim q As Integer
            Dim r As Double
            Dim s As Integer
            Dim t As Integer
            Dim u As Integer
            Dim v As Integer
            Dim w As Integer
            Dim x As Double
            Dim ab As Integer
            Dim ac As Integer
            Dim ad As Date
            Dim ae As Integer

            Ausgang = 1
            ' Only the current system year is used. The lines below compute Easter Sunday as r,
            ' counted as a day of March, so r above 31 falls in April.
            i = Year(Now)
            s = 3 ' Monat März
            a = i \ 100                                 ' Divison ganzzahlig
            ' Worked for 2024: a = 20, m = 15 + 15 - 6 = 24, w = 2 - 15 = -13, b = 10, h = 214 Mod
            ' 30 = 4, v = 0, n = 25, x = 7 - 2517 Mod 7 = 3, o = 7 - 22 Mod 7 = 6, so r = 31 and
            ' Easter Sunday falls on 31 March.
            m = 15 + (3 * a + 3) \ 4 - (8 * a + 13) \ 25
            w = 2 - (3 * a + 3) \ 4
            REM Prognosejahr €  {1583,2299}
            b = i Mod 19
            h = (19.0 * b + m) Mod 30
            ' Because b and h are Doubles, \ converts them to integers before dividing; h + b\11
            ' is at most 30, so v is 1 only when the sum reaches 29, which moves n back one day.
            v = (h + b \ 11) \ 29   ' Division ganzzahlig
            n = 21.0 + h - v
            x = 7 - (i + i \ 4 + w) Mod 7
            o = 7.0 - (n - x) Mod 7.0 ' bezeichnet einen Sonntag
            r = n + o  ' Berechnung des Osterdatums
            ' Good Friday is two days before Easter; with r = 31 this gives K = 29 in March, index
            ' 20 + 2*33 + 28 = 114.
            K = r - 2.0
            l = 3 ' Monat trägt Karfreitag
            If K > 31 Then
                K -= 31
                l = 4
            End If
            ' Every month gets 33 slots whatever its length, so the index depends only on the
            ' month number and the day.
            Projektbeginn = 20 + (l - 1) * 33 + K - 1
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Karfreitag

            ' Easter Monday is r + 1; for 2024, j = 32 rolls over to 1 April, index 20 + 3*33 + 0
            ' = 119.
            j = r + 1.0
            q = 3 ' Monat trägt Ostermontag
            If j > 31 Then
                j -= 31
                q = 4
            End If
            Projektbeginn = 20 + (q - 1) * 33 + j - 1
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            ' Ascension is Easter + 39 days; the cascade subtracts March (31), April (30) and May
            ' (31) in turn. For 2024: 70 -> 39 (April) -> 9, giving 9 May.
            e = r + 39.0
            f = 3 ' Monat trägt Christi Himmelsfahrt
            If e > 31 Then
                e -= 31
                f = 4
                If e > 30 Then
                    e -= 30
                    f = 5
                    If e > 31 Then
                        e -= 31
                        f = 6
                    End If
                End If
            End If
            Projektbeginn = 20 + (f - 1) * 33 + e - 1
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            ' Whit Monday is Easter + 50 days; for 2024: 81 -> 50 -> 20, giving 20 May.
            t = r + 50.0
            u = 3 ' Monat trägt Pfingstmontag
            If t > 31 Then
                t -= 31
                u = 4
                If t > 30 Then
                    t -= 30
                    u = 5
                    If t > 31 Then
                        t -= 31
                        u = 6
                    End If
                End If
            End If
            Projektbeginn = 20 + (u - 1) * 33 + t - 1
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)


            REM ## Neujahr
            Projektbeginn = 20
            ' Fixed dates use precomputed indices: 1 Jan = 20, 1 May = 20 + 4*33 = 152, 3 Oct = 20
            ' + 9*33 + 2 = 319, 25 and 26 Dec = 20 + 11*33 + 24 = 407 and 408.
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            REM ## 1.Mai
            Projektbeginn = 152
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            REM ## Tag der DE Einheit
            Projektbeginn = 319
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            REM ## 1. Weihnachtsfeiertag
            Projektbeginn = 407
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer)

            REM ## 2. Weihnachtsfeiertag
            Projektbeginn = 408
            VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Weihnachtsfeiertage

            ' A state value of 0 or below gets only the nationwide days written above; a number
            ' above 16 matches none of the state lists below.
            If Bundesland > 0 Then

                REM ## Heilige drei Könige
                If Bundesland = 1 Or Bundesland = 2 Or Bundesland = 14 Then
                    Projektbeginn = 25   '( 6.1)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Heiligen drei Könige
                End If

                REM ## FROLEICHNAM / Herrgottsfest (der Donnerstag nach der Dreieinigkeit, dem Sonntag nach Pfingsten)
                If Bundesland = 1 Or Bundesland = 2 Or Bundesland = 7 Or Bundesland = 10 Or Bundesland = 11 Or Bundesland = 12 Or Bundesland = 13 Or Bundesland = 16 Then
                    ' Corpus Christi is Easter + 60 days; for 2024: 91 -> 60 -> 30, giving 30 May.
                    ' It is computed for all eight listed states, but for 13 and 16 it is written
                    ' only when RegioOpt is 1.
                    i1 = r + 60.0
                    m1 = 3 ' Monat trägt Fronleichnam
                    If i1 > 31 Then
                        i1 -= 31
                        m1 = 4
                        If i1 > 30 Then
                            i1 -= 30
                            m1 = 5
                            If i1 > 31 Then
                                i1 -= 31
                                m1 = 6
                            End If
                        End If
                    End If
                    If Not (Bundesland = 13) And Not (Bundesland = 16) Then ' für Bundesländer, wo das auch ein Feiertag ist
                        Projektbeginn = 20 + (m1 - 1) * 33 + i1 - 1
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Fronleichnam / Herrgottsfest
                    ElseIf RegioOpt = 1 Then ' für Sachsen und Thüringen als Regionaloption
                        Projektbeginn = 20 + (m1 - 1) * 33 + i1 - 1
                        VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Fronleichnam / Herrgottsfest
                    End If
                End If

                REM ## MARIÄ Himmelfahrt
                If Bundesland = 12 Then
                    Projektbeginn = 265 '(15.8)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Mariä Himmelfahrt
                End If
                ' In state 2, RegioOpt 2 or 4 adds 15 August; option 4 also adds 8 August further
                ' below, so it combines both regional days.
                If Bundesland = 2 And RegioOpt = 2 Then
                    Projektbeginn = 265 '(15.8)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Mariä Himmelfahrt
                End If
                If Bundesland = 2 And RegioOpt = 4 Then
                    Projektbeginn = 265 '(15.8)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Mariä Himmelfahrt
                End If

                REM ## Reformationstag
                If Bundesland = 4 Or Bundesland = 8 Or Bundesland = 13 Or Bundesland = 14 Or Bundesland = 16 Then
                    Projektbeginn = 347 '(31.10)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Reformationstag
                End If

                REM ## Allerheiligen
                If Bundesland = 1 Or Bundesland = 2 Or Bundesland = 10 Or Bundesland = 11 Or Bundesland = 12 Then
                    Projektbeginn = 350 '(01.11)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Allerheiligen
                End If

                REM ## Buß- und Bettag (der Mittwoch vor dem 23. November)
                If Bundesland = 13 Then
                    ' ac is November. The weekday of 23 November (Monday = 1) gives the Wednesday
                    ' strictly before it. On Saturday (6): 23 - 3 = 20. On Wednesday (3): 23 - 7 =
                    ' 16, a full week earlier. On Monday (1): 18.
                    ac = 11
                    ' Builds a year-month-day string for 23 November of the current year, for
                    ' Date.Parse.
                    SondertagString = Year(Now).ToString + "-11-23"
                    ad = Date.Parse(SondertagString)
                    ae = CShort(DatePart(DateInterval.Weekday, ad, FirstDayOfWeek.Monday))
                    ' 1 Mo  2 Di  3 Mi  4 Do  5 Fr  6 Sa  7 So
                    If ae < 4 Then
                        ab = 23 - (4 + ae)
                    Else
                        ab = 23 - (ae - 3)
                    End If
                    ' For 20 November this gives 20 + 10*33 + 19 = 369.
                    Projektbeginn = 20 + (ac - 1) * 33 + ab - 1
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Buß- und Bettag
                End If

                REM ## Friedensfest, nur in Augsburg
                If Bundesland = 2 And RegioOpt = 3 Then
                    Projektbeginn = 258 '(08.08)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Friedensfest Augsburg
                End If

                REM ## Friedensfest, auch bei Regionaloption 4
                If Bundesland = 2 And RegioOpt = 4 Then
                    Projektbeginn = 258 '(08.08)
                    VDF.WriteArrayItem(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Projektbeginn, SondertagNummer) ' Friedensfest Augsburg
                End If

            End If

            REM ## Check Schaltjahr   1-leap year, 0-kein schaltjahr
            Ausgang = 4
            ' Output slot 4 is the one described as the leap-year bit (description index 3); here
            ' output slots are one higher than their description indices. The bit is written only
            ' when the descriptor's width is 1.
            If m_Out(Ausgang).Anzahl = 1 Then
                ' A century year is a leap year only if it divides by 400 (2000 -> 1, 1900 -> 0);
                ' any other year only needs to divide by 4 (2024 -> 1, 2023 -> 0).
                If i Mod 4 = 0 And i Mod 100 = 0 Then
                    If i Mod 400 = 0 Then
                        leapyear = 1
                    Else
                        leapyear = 0
                    End If
                Else
                    If i Mod 4 = 0 Then
                        leapyear = 1
                    Else
                        leapyear = 0
                    End If
                End If
                ' Writes leapyear into the bit at this output's offset, using the same call form
                ' as the status bits below.
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, leapyear, 0)
            End If

            REM ## Ausgangsparameter 2: Ergebnis TS Array berechnet
            Ausgang = 2
            ' The done bit is set to 1 and its negation (slot 3) to 0 only after every array write
            ' has succeeded; an exception or an early exit leaves both unchanged.
            If m_Out(Ausgang).Anzahl = 1 Then
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1, 0)
            End If

            REM ## Ausgangsparameter 3: Ergebnis TS Array berechnet (negiert)
            Ausgang = 3
            If m_Out(Ausgang).Anzahl = 1 Then
                VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 0, 0)
            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
    End Function


    Private Sub InitMilliSeconds()

        ' This Static local, not the class field of the same name, makes the calibration run once
        ' per instance; on platforms other than Windows CE it is set but nothing else happens, so
        ' the offset stays 0.
        Static Helper As Boolean

        If Helper = False Then
            Helper = True
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                Dim old As Integer = 0
                Dim neu As Integer = 0
                old = Now.Second
                neu = old
                ' Busy-waits until the wall-clock second changes, so the tick count read right
                ' after lies on a second boundary; this can block for up to one second.
                While neu = old
                    neu = Now.Second
                End While

                ' Stores the point in the 0..999 tick cycle where a new second starts;
                ' Milliseconds measures the elapsed ticks against it.
                MilliSeconds_offset = System.Environment.TickCount Mod 1000

                ' TickCount turns negative after it wraps, and Mod keeps the sign, hence 1000
                ' is added.
                If MilliSeconds_offset < 0 Then
                    MilliSeconds_offset = MilliSeconds_offset + 1000
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Estimates the milliseconds within the current second from the ticks elapsed since the
    ''' boundary found in InitMilliSeconds. Example: offset 300 and ms 450 -&gt; 150; ms 100
    ''' -&gt; 1000 + 100 - 300 = 800. The result is clamped to 0..999; ms equal to the offset
    ''' gives 0.
    ''' </summary>
    Private Function Milliseconds() As Integer

        Dim ms As Integer = 0
        ms = System.Environment.TickCount Mod 1000

        If ms < 0 Then
            ms = ms + 1000
        End If

        If ms >= MilliSeconds_offset Then
            Milliseconds = ms - MilliSeconds_offset
        Else
            Milliseconds = 1000 + ms - MilliSeconds_offset
        End If

        If Milliseconds < 0 Then
            Milliseconds = 0
        End If
        If Milliseconds > 999 Then
            Milliseconds = 999
        End If

    End Function

    ''' <summary>
    ''' On Windows CE, it calibrates once and adds the tick-based sub-second estimate to Date.Now;
    ''' on every other platform it returns Date.Now unchanged.
    ''' </summary>
    Public Function GetNow() As Date

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

            InitMilliSeconds()

            REM *** Wird nur für Compact Framework benötigt ***
            Dim DT As Date
            DT = Date.Now
            DT = DT.AddMilliseconds(Milliseconds) ' gets ms for current ms

            GetNow = DT

        Else

            REM *** Wird nur für das Normale .NET Framework benötigt ***
            GetNow = Date.Now

        End If

    End Function
    ''' <summary>
    ''' This overload does nothing and returns 0; the work is done by the parameterless FB_Execute,
    ''' using the descriptors stored by FB_Init.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann, Erika Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.3"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of t, takes the square root and converts it to Integer by rounding
    ''' to nearest with ties to even. Example: "AB" gives 65 + 66 = 131, whose root is about 11.45,
    ''' so the result is "11". The same characters in any order give the same value, and an empty
    ''' string returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If t.Length = 0 Then
            Return ""
        End If

        Dim crc As Integer

        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next

        crc = Math.Sqrt(crc)

        Return crc.ToString

    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Inputs 0 to 2 are INT; any other index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0   ' wenn optional dann anderen Wert ausser 0 !
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
            End Select
            Return 0
        End Get
    End Property


    ''' <summary>
    ''' Index -1 returns the category, Categories(7), matching CategorieType.timer. Descriptions are
    ''' 0-based, so "SD No." here is the input that FB_Execute reads from m_IN(1).
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(7)
                Case 0
                    Return "SD No."
                Case 1
                    Return "BuLand"
                Case 2
                    Return "Regio.Opt."
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Output 0 is the holiday array and outputs 1 to 3 are the done, negated-done and leap-year
    ''' bits; FB_Execute writes them through m_Out(1) to m_Out(4).
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "ARRAY INT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "BIT"
            End Select
            Return "BIT"
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "TS-Array"
                Case 1
                    Return "done"
                Case 2
                    Return "done neg."
                Case 3
                    Return "leap year"
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    ''' <summary>
    ''' By the same convention as IN_Parameter_Optional, only the array output returns a non-zero
    ''' value.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
            End Select
            Return 0
        End Get
    End Property


    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 returns German text; 1 and every other ID return English.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Deutsche Feiertage Zeitschalt-Array"
                Case 1
                    Return "german holidays timer-switch array"
                Case Else
                    Return "german holidays timer-switch array"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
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

    Dim m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As System.Object) As System.Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As System.Object)
            m_MainForm = Value
        End Set
    End Property

#Region "NEW in Version 2"

    ''' <summary>
    ''' Every read and write in FB_Execute goes through this accessor, so it must be assigned before
    ''' the first execution; if it is Nothing, the resulting exception text ends up in FB_ErrorText.
    ''' </summary>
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
#End Region

End Class
