' Computes running averages of one input value at minute, hour, day, month, quarter and year level
' and keeps them as low/high word pairs in a statistics array reached through VDF. FB_Init copies
' the parameter descriptors, rejects an array that is too short and arms a start delay. The caller
' then calls FB_Execute repeatedly; it acts once per wall-clock second, averages the seconds
' gathered so far and, when a stamped period differs from the clock, rolls the finished period
' into history slots, shifts the last and previous values, pushes the value into optional history
' arrays and writes a one-bit output. Per-second, per-minute and per-hour working buffers exist
' only in memory, while counters, stamps and averages are read from and written back to the array
' on each acting pass, so those survive a restart. The other members report parameter layout and
' metadata.
Imports FB_Interfaces.Lannetec


Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Service objects assigned through the VDF, DEBUG, CALROZO and VISAMVB properties; FB_Init
    ''' already reads through VDF, so VDF must be assigned before it runs.
    ''' </summary>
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
    Private m_FB_RunningTime As Long    ' Number of ticks the FB needs to execute
    Private m_FB_NR As Integer

    ''' <summary>
    ''' Copies of the caller's descriptors, kept at the same index as passed. FB_Init copies element
    ''' by element, so a passed array may hold at most 256 entries. m_IN(1) is the value and m_IN(2)
    ''' the reset bit; m_Out(1) is the statistics array, m_Out(2) to m_Out(8) take single bits and
    ''' m_Out(9) to m_Out(12) history arrays.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB AverageStatsAy INTEGER"
    ''' <summary>
    ''' Reported through IN_Parameter_Length and Out_Parameter_Length; they match the two input and
    ''' twelve output descriptions below.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 12

    ''' <summary>
    ''' Clock parts refreshed at the start of each acting FB_Execute pass and compared with the leb*
    ''' stamps to detect period changes.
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
    ''' Stamps of the period last handled, read back from the statistics array on each pass; a
    ''' difference from the matching akt* value starts that level's roll-over.
    ''' </summary>
    Dim lebJahr As Integer
    Dim lebQuartal As Integer
    Dim lebMonat As Integer
    Dim lebWoche As Integer
    Dim lebTag As Integer
    Dim lebStd As Integer
    Dim lebMin As Integer

    ''' <summary>
    ''' Values of the running minute indexed by second 0 to 59. The Eintrag flags mark which seconds
    ''' were filled, and only flagged entries enter an average. Held in memory only, so they start
    ''' empty after a restart.
    ''' </summary>
    Dim ArraySekundenAktuellerWert(59) As Integer
    Dim ArraySekundenAktuellerWertEintrag(59) As Boolean

    ''' <summary>
    ''' Per-minute averages of the running hour, indexed by minute, from which AktSchnittStunden is
    ''' computed.
    ''' </summary>
    Dim ArrayMinutenAktuellerWert(59) As Integer
    Dim ArrayMinutenAktuellerWertEintrag(59) As Boolean

    ''' <summary>
    ''' Per-hour averages of the running day, indexed by hour, from which AktSchnittTag is computed.
    ''' </summary>
    Dim ArrayStundenAktuellerWert(23) As Integer
    Dim ArrayStundenAktuellerWertEintrag(23) As Boolean

    Dim ArrayTagAktuellerWertEintrag(30) As Boolean

    ''' <summary>
    ''' Number of history slots filled at each level. Each selects the next write position, for
    ''' example Minute_01 + 2 * AnzMinuten, and is stored in GeleseneMinuten to GeleseneMonate.
    ''' </summary>
    Dim AnzMinuten As Integer   '--> neue Stunde eingebucht
    Dim AnzStunden As Integer   '--> neuer Tag
    Dim AnzTage As Integer      '--> neuer Monat
    Dim AnzMonate As Integer    '--> neues Jahr

    Dim hWort As Short          'Word High
    Dim lWort As Short          'Word Low

    ''' <summary>
    ''' Start delay: FB_Init sets the flag and puts StartTime ten seconds ahead. Until GetNow passes
    ''' it, FB_Execute reads the input but stores nothing.
    ''' </summary>
    Dim Neustart_Verz As Boolean
    Dim Neustart_Verzögerung_Sekunden As Integer = 10
    Dim StartTime As DateTime


    Dim DisAutoReset As Boolean = False
    ''' <summary>
    ''' VOKVERS_OK is decided in FB_Init. While it is True and CALROZOHochlaufFertig is False,
    ''' FB_Execute does nothing but poll the status word.
    ''' </summary>
    Dim CALROZOHochlaufFertig As Boolean = False
    Dim VOKVERS_OK As Boolean = False


    ''' <summary>
    ''' ARY is replaced by a fresh read of the m_Out(1) array on each pass and written back at its
    ''' end. SollGrößeArray is the minimum length that both FB_Init and FB_Execute accept.
    ''' </summary>
    Dim ARY() As Integer
    Dim GrößeArray As Integer
    Dim SollGrößeArray As Integer = 370
    Dim strMessageboxtext As String = ""


    Dim p_ErrorString As String = ""

    Dim AktSeku As Short
    Dim AktStatus As Integer
    Dim DifSek As Short
    Dim ResetEing As Boolean = False
    Dim EingangNR As Integer = 0
    Dim AusgangNR As Integer = 0
    Dim SysStatuswort As Integer = 0

#Region "Funktionen für die CE-Plattform"

    ''' <summary>
    ''' TickCount modulo 1000 at a seconds boundary, taken once by InitMilliSeconds. Categories is
    ''' indexed by CategorieType; IN_Parameter_Description(-1) returns entry 6.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    Private Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

#End Region

#Region "Interface-Implementation"

    Private m_MainForm As Object


    ''' <summary>
    ''' Slot offsets inside the statistics array. Each average is a 32-bit value split into two
    ''' neighbouring slots, low word first, which is why those offsets step by 2. Stamps, day count,
    ''' week and the four counters take one slot each. The history blocks start at Monat_01 (80),
    ''' Monat_Tag_01 (130), Stunde_01 (200) and Minute_01 (250) and are filled in the order periods
    ''' close, at positions set by the counters.
    ''' </summary>
    Private Enum ArDef

        AktSchnittMinuten = 0
        LetzteMinute = 2            'Gemittelt aller einzelnen Sek
        VorletzteMinute = 4         'Gemittelt aller einzelnen Sek

        AktSchnittStunden = 6
        LetzteStunde = 8            'Gemittelt aller aufgelaufenen Minuten
        VorletzteStunde = 10        'Gemittelt aller aufgelaufenen Minuten

        AktSchnittTag = 12
        LetzterTag = 14             'Gemittelt aller aufgelaufenen Stunden
        VorletzterTag = 16         'Gemittelt aller aufgelaufenen Stunden

        AktSchnittWoche = 18
        LetzteWoche = 20
        VorletzteWoche = 22

        AktSchnittMonat = 24
        LetzterMonat = 26            'Gemittelt aller Tage
        VorLetzterMonat = 28         'Gemittelt aller Tage

        AktSchnittQuartal = 30
        LetztesQuartal = 32            'Gemittelt aller Monate
        VorLetztesQuartal = 34         'Gemittelt aller Monate

        AktSchnittJahr = 36
        LetztesJahr = 38
        VorletztesJahr = 40

        Timestamp_Jahr = 50         'Zeitstamps zur Hochrechnung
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
        Monat_04 = 86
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

        Stunde_01 = 200
        Stunde_25 = 248

        Minute_01 = 250
        Minute_02 = 252
        Minute_60 = 370
        Minute_62 = 372
    End Enum


    ''' <summary>
    ''' Set by FB_Init and FB_Execute when the array is too short or an exception escapes; the
    ''' caller reads it here.
    ''' </summary>
    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property


    ''' <summary>
    ''' Values for FB_Condition and FB_ConditionMust; only FB_Sekuendlich is referenced in this
    ''' class.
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
    ''' Always reads 0; a written value is discarded.
    ''' </summary>
    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Takes over the descriptors, checks the array length, arms the start delay and evaluates the
    ''' version words. When the array is too short it sets only FB_ErrorText and returns.
    ''' Neustart_Verz and VOKVERS_OK then stay False, and FB_Execute returns at its own length check
    ''' on every pass.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        Dim VersionWert1, VersionWert2, VersionWert3, VersionWert4, VersionWert5, VersionWert6 As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' Length of the array wired to m_Out(1), checked before any other state is set up.
        GrößeArray = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV)
        If GrößeArray < SollGrößeArray Then
            FB_ErrorText = "FB AverageStatistic - Array < " & SollGrößeArray.ToString & " at PV= " & m_Out(1).GR.ToString & "/" & m_Out(1).PV.ToString
            Return
        End If

        ReDim ARY(GrößeArray)
        Neustart_Verz = True
        StartTime = GetNow()
        ' Example: an init at second 05 gives a StartTime at second 15 of the same minute.
        StartTime = StartTime.AddSeconds(Neustart_Verzögerung_Sekunden)

        ' Six values are read from 999/991 to 999/996; the test below uses the first four.
        VersionWert1 = VDF.ReadInt(999, 991)
        VersionWert2 = VDF.ReadInt(999, 992)
        VersionWert3 = VDF.ReadInt(999, 993)
        VersionWert4 = VDF.ReadInt(999, 994)
        VersionWert5 = VDF.ReadInt(999, 995)
        VersionWert6 = VDF.ReadInt(999, 996)

        ' VOKVERS_OK becomes True when the first value is at least 11 and the fourth exceeds 4,
        ' the second exceeds 0 or the third exceeds 0. Example: 11, 0, 0, 5 gives True; 11, 0, 0,
        ' 4 keeps False; any first value of 10 keeps False. When it is False, FB_Execute skips the
        ' start-up wait.
        If VersionWert1 >= 11 And VersionWert4 > 4 Then
            VOKVERS_OK = True
        End If
        If VersionWert1 >= 11 And VersionWert2 > 0 Then
            VOKVERS_OK = True
        End If
        If VersionWert1 >= 11 And VersionWert3 > 0 Then
            VOKVERS_OK = True
        End If
    End Sub

    ''' <summary>
    ''' Does nothing.
    ''' </summary>
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function


    ''' <summary>
    ''' Does all the work on the repeated call. Every path returns 0; errors go to FB_ErrorText and
    ''' DEBUG. Order per pass: once-per-second gate, clock sampling, start-up wait, reset, input
    ''' read, start delay, second average, roll-overs from minute up to year, then write-back. Each
    ''' roll-over reads counters and slots that the level below may have just changed on the same
    ''' pass.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' Sek is a Static local, so it keeps the last handled second of this instance across
        ' calls. It starts at 0, so a first call during second 0 is skipped.
        Static Sek As Integer
        Dim AktSeku As Integer
        Dim intges As Integer
        Dim n1 As Integer
        Try
            ' A value width below 1 makes the whole pass do nothing.
            If m_IN(1).Anzahl >= 1 Then

                ' Repeats the FB_Init check so nothing runs on a rejected array.
                If GrößeArray < SollGrößeArray Then
                    FB_ErrorText = "FB AverageStatistic - Array < " & SollGrößeArray.ToString & " at PV= " & m_Out(1).GR.ToString & "/" & m_Out(1).PV.ToString
                    Return 0
                End If

                ' Whole seconds only: any further call within the same second returns at once,
                ' which matches the once-per-second condition this block asks for.
                AktSeku = Second(Now)

                If Sek <> AktSeku Then
                    Sek = AktSeku
                Else
                    Return 0
                End If

                aktMin = Minute(Now)
                aktStd = Hour(Now)
                aktTag = Day(Now)
                aktQuartal = DatePart(DateInterval.Quarter, Date.Now, FirstDayOfWeek.Monday)
                aktMonat = Month(Now)
                aktJahr = Year(Now)
                ' aktWoche is taken from CALROZO.KW() on every acting pass.
                aktWoche = CALROZO.KW()

                ' Start-up wait: each pass reads the status word at 999/988 and returns. Once bit
                ' 0 is set the flag stays True, so the read is skipped from then on. The pass that
                ' sees the bit still returns without storing.
                If VOKVERS_OK = True AndAlso CALROZOHochlaufFertig = False Then
                    Dim Hochlauf As Integer
                    SysStatuswort = VDF.ReadInt(999, 988)
                    Hochlauf = SysStatuswort And 1
                    If Hochlauf = 1 Then
                        CALROZOHochlaufFertig = True
                    End If
                    Return 0
                End If

                ' A set reset bit is cleared at once. Then the stored array and all in-memory
                ' buffers are zeroed and every period from year to minute is stamped with the
                ' current clock, so no level above minute sees a change until its period really
                ' ends. The pass returns before the input is read, and this branch runs even
                ' during the start delay.
                If m_IN(2).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                        ResetEing = True
                        VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                        ' Reading the array first makes the cleared copy exactly as long as the
                        ' stored one.
                        ARY = VDF.ReadArray(m_Out(1).GR, m_Out(1).PV, 0, -1)
                        Array.Clear(ARY, 0, ARY.Length)
                        Array.Clear(ArraySekundenAktuellerWert, 0, ArraySekundenAktuellerWert.Length)
                        Array.Clear(ArraySekundenAktuellerWertEintrag, 0, ArraySekundenAktuellerWertEintrag.Length)
                        Array.Clear(ArrayMinutenAktuellerWert, 0, ArrayMinutenAktuellerWert.Length)
                        Array.Clear(ArrayMinutenAktuellerWertEintrag, 0, ArrayMinutenAktuellerWertEintrag.Length)
                        Array.Clear(ArrayStundenAktuellerWert, 0, ArrayStundenAktuellerWert.Length)
                        Array.Clear(ArrayStundenAktuellerWertEintrag, 0, ArrayStundenAktuellerWertEintrag.Length)
                        ARY(ArDef.Timestamp_Jahr) = aktJahr
                        ARY(ArDef.Timestamp_Monat) = aktMonat
                        ARY(ArDef.Timestamp_Quartal) = aktQuartal
                        ARY(ArDef.Timestamp_Tag) = aktTag
                        ARY(ArDef.Timestamp_woche) = aktWoche
                        ARY(ArDef.Timestamp_Stunde) = aktStd
                        ARY(ArDef.Timestamp_Minute) = aktMin

                        VDF.WriteArray(m_Out(1).GR, m_Out(1).PV, ARY, 0)
                        ' Also zeroes the whole arrays of m_Out(9) to m_Out(12) where they
                        ' are wired and hold more than one word.
                        For i As Integer = 0 To 3
                            If m_Out(9 + i).Anzahl > 0 Then
                                Dim Anz As Integer = VDF.Array_Length(m_Out(9 + i).GR, m_Out(9 + i).PV)
                                If Anz > 1 Then
                                    Dim TempArray(0 To Anz - 1) As Integer
                                    VDF.WriteArray(m_Out(9 + i).GR, m_Out(9 + i).PV, TempArray, 0)
                                    TempArray = Nothing
                                End If
                            End If
                        Next
                        Return 0
                    End If
                End If

                ' A width of 16 reads a word, 1 to 15 read that many bits at Offset, and 32 or
                ' more read a double word. Widths 17 to 31 leave intges at 0.
                If m_IN(1).Anzahl = 16 Then intges = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
                If m_IN(1).Anzahl < 16 Then intges = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl)
                If m_IN(1).Anzahl > 31 Then intges = VDF.ReadDint(m_IN(1).GR, m_IN(1).PV)

                ' After the delay has passed once the flag stays False, so the time is not
                ' compared again.
                If Neustart_Verz = True Then
                    If GetNow() > StartTime Then
                        Neustart_Verz = False
                    Else
                        Return 0
                    End If
                End If

                ' AktSeku is 0 to 59, so it indexes the 60-entry buffers directly.
                ArraySekundenAktuellerWert(AktSeku) = intges

                ArraySekundenAktuellerWertEintrag(AktSeku) = True

                ARY = VDF.ReadArray(m_Out(1).GR, m_Out(1).PV, 0, -1)
                Dim tempsum As Int64
                Dim xcount As Integer

                ' Mean of the seconds seen in this minute, using integer division that truncates
                ' toward zero. The current second was just flagged, so xcount is at least 1.
                ' Example: 10, 20 and 31 give 61 \ 3 = 20.
                tempsum = 0
                xcount = 0
                For i As Integer = 0 To 59
                    If ArraySekundenAktuellerWertEintrag(i) = True Then
                        tempsum = tempsum + ArraySekundenAktuellerWert(i)
                        xcount = xcount + 1
                    End If
                Next

                If xcount <> 0 Then
                    n1 = tempsum \ xcount
                End If

                ' Slots 0 and 1 always hold the running minute average. Example: 70000 gives a low
                ' word of 4464 and a high word of 1 on a little-endian machine; Int16ToInt32 joins
                ' them back.
                ARY(0) = LowWord(n1)
                ARY(1) = HighWord(n1)

                ARY(ArDef.Timestamp_Sekunde) = AktSeku
                lebQuartal = ARY(ArDef.Timestamp_Quartal)
                lebWoche = ARY(ArDef.Timestamp_woche)
                lebTag = ARY(ArDef.Timestamp_Tag)
                lebMonat = ARY(ArDef.Timestamp_Monat)
                lebJahr = ARY(ArDef.Timestamp_Jahr)

                ' A zero timestamp means the array was never stamped. Year and month default
                ' to the previous period, with the month wrapping from January to 12, which
                ' keeps DaysInMonth below within 1 to 12. Quarter, week and day default to the
                ' current value, so those blocks do not fire on the first pass. Quarter and day
                ' are stamped with it, so they close at their next change.
                If lebJahr = 0 Then lebJahr = aktJahr - 1
                If lebMonat = 0 Then
                    lebMonat = aktMonat - 1
                    If lebMonat = 0 Then lebMonat = 12
                End If
                If lebQuartal = 0 Then
                    lebQuartal = aktQuartal
                    ARY(ArDef.Timestamp_Quartal) = aktQuartal
                End If
                If lebWoche = 0 Then lebWoche = aktWoche
                If lebTag = 0 Then
                    lebTag = aktTag
                    ARY(ArDef.Timestamp_Tag) = aktTag
                End If

                ' Hour and minute have no zero default because 0 is a real hour and minute.
                lebStd = ARY(ArDef.Timestamp_Stunde)
                lebMin = ARY(ArDef.Timestamp_Minute)

                ' The counters go back into the array only at the end of the pass, so the
                ' roll-over blocks below work on these copies.
                AnzMinuten = ARY(ArDef.GeleseneMinuten)
                AnzStunden = ARY(ArDef.GeleseneStunden)
                AnzTage = ARY(ArDef.GeleseneTage)
                AnzMonate = ARY(ArDef.GeleseneMonate)

                ' DaysInMonth needs a month from 1 to 12, which Month(Now) guarantees.
                ARY(ArDef.Anzahl_Tage_im_Monat) = Date.DaysInMonth(aktJahr, aktMonat)
                ARY(ArDef.Kalenderwoche) = aktWoche

                ' Closes a minute when the clock minute differs from the stamped one. The second
                ' buffer is emptied, and n1, the average of the seconds gathered up to this pass,
                ' goes into the minute buffer at the new minute's index and into history slot
                ' AnzMinuten. Example: AnzMinuten 3 writes slots 256 and 257.
                If aktMin <> lebMin Then
                    Try 'Letzte neue Minute --> Sek culumieren 

                        For i As Integer = 0 To 59
                            ArraySekundenAktuellerWertEintrag(i) = False
                            ArraySekundenAktuellerWert(i) = 0
                        Next
                        ArrayMinutenAktuellerWert(aktMin) = n1
                        ArrayMinutenAktuellerWertEintrag(aktMin) = True

                        Dim tempsumm As Int64
                        Dim xcountm As Integer

                        tempsumm = 0
                        xcountm = 0
                        ' Running hour average over the minute entries made since the last hour
                        ' change.
                        For i As Integer = 0 To 59
                            If ArrayMinutenAktuellerWertEintrag(i) = True Then
                                tempsumm = tempsumm + ArrayMinutenAktuellerWert(i)
                                xcountm = xcountm + 1
                            End If
                        Next

                        Dim n11 As Integer
                        If xcountm > 0 Then
                            n11 = tempsumm \ xcountm

                            ARY(ArDef.AktSchnittStunden) = LowWord(n11)
                            ARY(ArDef.AktSchnittStunden + 1) = HighWord(n11)
                        End If

                        ARY(ArDef.Minute_01 + AnzMinuten * 2) = LowWord(n1)
                        ARY(ArDef.Minute_01 + AnzMinuten * 2 + 1) = HighWord(n1)

                        ' The last value moves to the previous-value pair before being
                        ' overwritten, so the two pairs always hold the newest two results.
                        ARY(ArDef.VorletzteMinute) = ARY(ArDef.LetzteMinute)
                        ARY(ArDef.VorletzteMinute + 1) = ARY(ArDef.LetzteMinute + 1)
                        ARY(ArDef.LetzteMinute) = LowWord(n1)
                        ARY(ArDef.LetzteMinute + 1) = HighWord(n1)

                        ' Pushes the value to the front of the optional history array and shifts
                        ' the rest back by one pair, dropping the oldest. Example: with 6 slots,
                        ' a0 to a5 become low, high, a0, a1, a2, a3.
                        If m_Out(9).Anzahl > 0 Then
                            Dim Anz2 As Integer = VDF.Array_Length(m_Out(9).GR, m_Out(9).PV)
                            If Anz2 > 1 Then
                                Dim TempArray(0 To Anz2 - 1) As Integer
                                Array.Copy(VDF.ReadArray(m_Out(9).GR, m_Out(9).PV, 0, -1), 0, TempArray, 2, Anz2 - 2)
                                TempArray(0) = LowWord(n1)
                                TempArray(1) = HighWord(n1)
                                VDF.WriteArray(m_Out(9).GR, m_Out(9).PV, TempArray, 0)
                                TempArray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Minute) = aktMin

                        AnzMinuten = AnzMinuten + 1

                        If AnzMinuten > 60 Then
                            AnzMinuten = 60
                        End If

                        ' Writes 1 to the m_Out(2) bit, and only when that output is exactly one
                        ' bit wide.
                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If

                    Catch ex As Exception
                        ' Errors here are only printed; the pass goes on and the array is still
                        ' written back.
                        DEBUG.DPrint("Error Minuten")
                    End Try
                End If

                ' step01 records how far the hour block got, so its debug message shows the
                ' failing step.
                Dim step01 As Integer

                ' An hour change is also a minute change, so the minute block has already stored
                ' the last minute and raised AnzMinuten on this pass. When AnzMinuten is 0, the
                ' hour stamp stays old and the block fires on a later pass.
                If aktStd <> lebStd And AnzMinuten > 0 Then 'Stundenwechsel

                    step01 = 1
                    Try

                        Dim tempsumm As Int64
                        Dim xcountm As Integer
                        Dim n2 As Integer
                        ' Kept between 1 and 60 so the division below never divides by zero.
                        Dim AnzMin As Integer = AnzMinuten
                        If AnzMin > 60 Then
                            AnzMin = 60
                        End If
                        If AnzMin < 1 Then
                            AnzMin = 1
                        End If

                        n2 = 0
                        tempsumm = 0
                        xcountm = 0

                        step01 = 2
                        For i As Integer = 0 To 59
                            ArrayMinutenAktuellerWertEintrag(i) = False
                            ArrayMinutenAktuellerWert(i) = 0
                        Next

                        step01 = 3
                        n2 = 0
                        tempsumm = 0

                        ' Example: AnzMin 3 with minute slots 5, 7 and 9 gives 21 \ 3 = 7.
                        For i As Integer = 0 To AnzMin - 1
                            tempsumm = tempsumm + Int16ToInt32(0, ARY(ArDef.Minute_01 + i * 2), ARY(ArDef.Minute_01 + i * 2 + 1))
                        Next

                        step01 = 4
                        n2 = tempsumm \ AnzMin

                        step01 = 5
                        ' Like the minutes, n2 is entered at the new hour's index.
                        ArrayStundenAktuellerWert(aktStd) = n2
                        ArrayStundenAktuellerWertEintrag(aktStd) = True

                        step01 = 6
                        Dim tempsumms As Int64
                        Dim xcounts As Integer

                        tempsumms = 0
                        xcounts = 0
                        For i As Integer = 0 To 23
                            If ArrayStundenAktuellerWertEintrag(i) = True Then
                                tempsumms = tempsumms + ArrayStundenAktuellerWert(i)
                                xcounts = xcounts + 1
                            End If
                        Next

                        step01 = 7
                        ' Running day average over the hours entered since the last day change.
                        If xcounts > 0 Then
                            Dim n3 As Integer
                            n3 = tempsumms \ xcounts
                            ARY(ArDef.AktSchnittTag) = LowWord(n3)
                            ARY(ArDef.AktSchnittTag + 1) = HighWord(n3)

                        End If
                        step01 = 8
                        ' The next hour writes minute slots from slot 0 again; older slots past
                        ' the new count are not summed.
                        AnzMinuten = 0

                        step01 = 9
                        ' Example: AnzStunden 2 writes slots 204 and 205.
                        ARY(ArDef.Stunde_01 + AnzStunden * 2) = LowWord(n2)
                        ARY(ArDef.Stunde_01 + AnzStunden * 2 + 1) = HighWord(n2)

                        ARY(ArDef.VorletzteStunde) = ARY(ArDef.LetzteStunde)
                        ARY(ArDef.VorletzteStunde + 1) = ARY(ArDef.LetzteStunde + 1)
                        ARY(ArDef.LetzteStunde) = LowWord(n2)
                        ARY(ArDef.LetzteStunde + 1) = HighWord(n2)
                        step01 = 10
                        ' Same front push as the minute history, for the hour array.
                        If m_Out(10).Anzahl > 0 Then
                            Dim Anz3 As Integer = VDF.Array_Length(m_Out(10).GR, m_Out(10).PV)
                            If Anz3 > 1 Then
                                Dim TempArray(0 To Anz3 - 1) As Integer
                                Array.Copy(VDF.ReadArray(m_Out(10).GR, m_Out(10).PV, 0, -1), 0, TempArray, 2, Anz3 - 2)
                                TempArray(0) = LowWord(n2)
                                TempArray(1) = HighWord(n2)
                                VDF.WriteArray(m_Out(10).GR, m_Out(10).PV, TempArray, 0)
                                TempArray = Nothing
                            End If
                        End If

                        step01 = 11
                        ARY(ArDef.Timestamp_Stunde) = aktStd
                        AnzStunden = AnzStunden + 1

                        If AnzStunden > 24 Then
                            AnzStunden = 24
                        End If

                        ' Writes 1 to the m_Out(3) bit when it is one bit wide.
                        If m_Out(3).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Stunden " & step01.ToString & vbCrLf & ex.ToString)
                    End Try
                End If


                ' Closes a day. At midnight the hour block runs first on the same pass, so the
                ' last hour is already stored. The counter guard keeps the block waiting, as with
                ' hours, and keeps the divisor below above 0.
                If aktTag <> lebTag And AnzStunden > 0 Then ' Tageswechsel

                    Try
                        Dim tempsumm As Int64
                        Dim xcountm As Integer
                        Dim n5 As Integer

                        tempsumm = 0
                        xcountm = AnzStunden
                        If xcountm > 24 Then xcountm = 24

                        ' Sums the first AnzStunden hour slots, at most 24.
                        For i As Integer = 0 To xcountm - 1
                            tempsumm = tempsumm + Int16ToInt32(0, ARY(ArDef.Stunde_01 + i * 2), ARY(ArDef.Stunde_01 + i * 2 + 1))
                        Next

                        n5 = tempsumm \ xcountm

                        For i As Integer = 0 To 23 'Flage neuer tag löschen
                            ArrayStundenAktuellerWert(i) = 0
                            ArrayStundenAktuellerWertEintrag(i) = False
                        Next

                        ' Example: AnzTage 0 writes slots 130 and 131.
                        ARY(ArDef.Monat_Tag_01 + AnzTage * 2) = LowWord(n5)
                        ARY(ArDef.Monat_Tag_01 + AnzTage * 2 + 1) = HighWord(n5)
                        AnzStunden = 0

                        ARY(ArDef.VorletzterTag) = ARY(ArDef.LetzterTag)
                        ARY(ArDef.VorletzterTag + 1) = ARY(ArDef.LetzterTag + 1)
                        ARY(ArDef.LetzterTag) = LowWord(n5)
                        ARY(ArDef.LetzterTag + 1) = HighWord(n5)

                        ' Same front push, for the day array.
                        If m_Out(11).Anzahl > 0 Then
                            Dim Anz4 As Integer = VDF.Array_Length(m_Out(11).GR, m_Out(11).PV)
                            If Anz4 > 1 Then
                                Dim TempArray(0 To Anz4 - 1) As Integer
                                Array.Copy(VDF.ReadArray(m_Out(11).GR, m_Out(11).PV, 0, -1), 0, TempArray, 2, Anz4 - 2)
                                TempArray(0) = LowWord(n5)
                                TempArray(1) = HighWord(n5)
                                VDF.WriteArray(m_Out(11).GR, m_Out(11).PV, TempArray, 0)
                                TempArray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Tag) = aktTag

                        AnzTage = AnzTage + 1
                        If AnzTage > 31 Then
                            AnzTage = 31
                        End If

                        ' Writes 1 to the m_Out(4) bit when it is one bit wide.
                        If m_Out(4).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                        End If

                    Catch ex As Exception
                        DEBUG.DPrint("Error Tage")
                    End Try
                End If

                ' Closes a month. The day count is capped at the length of the month being closed.
                ' December is looked up in lebJahr because at a new year aktJahr already belongs
                ' to January, and the year stamp changes only in the year block below. Example:
                ' leaving a 28-day February with AnzTage 30 sums slots 0 to 27 and divides by 28.
                If aktMonat <> lebMonat And AnzTage > 0 Then ' Monatswechsel
                    Try
                        Dim tempsumm As Int64
                        Dim xcountm As Integer
                        Dim n5 As Integer

                        tempsumm = 0
                        xcountm = AnzTage


                        If lebMonat = 12 Then
                            If xcountm > Date.DaysInMonth(lebJahr, lebMonat) Then
                                xcountm = Date.DaysInMonth(lebJahr, lebMonat)
                            End If
                        Else
                            If xcountm > Date.DaysInMonth(aktJahr, lebMonat) Then
                                xcountm = Date.DaysInMonth(aktJahr, lebMonat)
                            End If
                        End If

                        If xcountm > 31 Then xcountm = 31

                        For i As Integer = 0 To xcountm - 1
                            tempsumm = tempsumm + Int16ToInt32(0, ARY(ArDef.Monat_Tag_01 + i * 2), ARY(ArDef.Monat_Tag_01 + i * 2 + 1))
                        Next

                        n5 = tempsumm \ xcountm

                        ' Example: AnzMonate 2 writes slots 84 and 85.
                        ARY(ArDef.Monat_01 + AnzMonate * 2) = LowWord(n5)
                        ARY(ArDef.Monat_01 + AnzMonate * 2 + 1) = HighWord(n5)
                        AnzTage = 0

                        ARY(ArDef.VorLetzterMonat) = ARY(ArDef.LetzterMonat)
                        ARY(ArDef.VorLetzterMonat + 1) = ARY(ArDef.LetzterMonat + 1)
                        ARY(ArDef.LetzterMonat) = LowWord(n5)
                        ARY(ArDef.LetzterMonat + 1) = HighWord(n5)

                        ' Same front push, for the month array.
                        If m_Out(12).Anzahl > 0 Then
                            Dim Anz5 As Integer = VDF.Array_Length(m_Out(12).GR, m_Out(12).PV)
                            If Anz5 > 1 Then
                                Dim TempArray(0 To Anz5 - 1) As Integer
                                Array.Copy(VDF.ReadArray(m_Out(12).GR, m_Out(12).PV, 0, -1), 0, TempArray, 2, Anz5 - 2)
                                TempArray(0) = LowWord(n5)
                                TempArray(1) = HighWord(n5)
                                VDF.WriteArray(m_Out(12).GR, m_Out(12).PV, TempArray, 0)
                                TempArray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Monat) = aktMonat
                        AnzMonate = AnzMonate + 1
                        If AnzMonate > 24 Then
                            AnzMonate = 24
                        End If

                        ' Writes 1 to the m_Out(6) bit when it is one bit wide.
                        If m_Out(6).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Monat")
                    End Try
                End If

                ' Quartals Wechsel
                If aktQuartal <> lebQuartal Then

                    ' On a never-stamped array the default above makes the two quarters equal, so
                    ' this block cannot fire on the first pass.
                    Try
                        Dim ArrTemp As Integer
                        Dim tempsumm As Int64

                        ' Unlike the other levels there is no counter guard here. The quarter
                        ' averages the three month slots of the quarter that just ended and
                        ' divides by 3. Example: 30, 60, 90 gives 60.
                        Dim q As Integer = ArDef.Monat_01 + (lebQuartal - 1) * 6
                        tempsumm = 0
                        tempsumm += Int16ToInt32(0, ARY(q), ARY(q + 1))
                        tempsumm += Int16ToInt32(0, ARY(q + 2), ARY(q + 3))
                        tempsumm += Int16ToInt32(0, ARY(q + 4), ARY(q + 5))

                        ArrTemp = tempsumm \ 3

                        ARY(ArDef.VorLetztesQuartal) = ARY(ArDef.LetztesQuartal)
                        ARY(ArDef.VorLetztesQuartal + 1) = ARY(ArDef.LetztesQuartal + 1)
                        ARY(ArDef.LetztesQuartal) = LowWord(ArrTemp)
                        ARY(ArDef.LetztesQuartal + 1) = HighWord(ArrTemp)

                        ARY(ArDef.Timestamp_Quartal) = aktQuartal

                        ' Writes 1 to the m_Out(7) bit when it is one bit wide.
                        If m_Out(7).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, m_Out(7).Offset, 1, 1, 0)
                        End If

                    Catch ex As Exception
                        DEBUG.DPrint("Error Quartal")
                    End Try
                End If

                ' Runs after the month block, so at a year end December is already stored. On a
                ' never-stamped array lebJahr is last year, but AnzMonate is still 0 and the block
                ' waits. The loop covers AnzMonate slots as read, and the divisor is that count
                ' capped at 12. Example: 12 months summing to 1200 give 100.
                If aktJahr <> lebJahr And AnzMonate > 0 Then ' neues Jahr

                    Try
                        Dim tempsumm As Int64
                        Dim xcountm As Integer
                        Dim JW As Integer       'Jahres Schnitt

                        tempsumm = 0

                        xcountm = AnzMonate
                        If AnzMonate > 12 Then AnzMonate = 12
                        For i As Integer = 0 To xcountm - 1
                            tempsumm = tempsumm + Int16ToInt32(0, ARY(ArDef.Monat_01 + i * 2), ARY(ArDef.Monat_01 + i * 2 + 1))
                        Next

                        JW = tempsumm \ AnzMonate

                        ' Month slots are written from slot 0 again after the year closes.
                        AnzMonate = 0

                        ARY(ArDef.VorletztesJahr) = ARY(ArDef.LetztesJahr)
                        ARY(ArDef.VorletztesJahr + 1) = ARY(ArDef.LetztesJahr + 1)
                        ARY(ArDef.LetztesJahr) = LowWord(JW)
                        ARY(ArDef.LetztesJahr + 1) = HighWord(JW)

                        ARY(ArDef.Timestamp_Jahr) = aktJahr

                        ' Writes 1 to the m_Out(8) bit when it is one bit wide.
                        If m_Out(8).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(8).GR, m_Out(8).PV, m_Out(8).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Jahr")
                    End Try

                End If

                ' The counters are saved first, then the whole array in one write. A pass that
                ' returns early saves nothing.
                ARY(ArDef.GeleseneMinuten) = AnzMinuten
                ARY(ArDef.GeleseneStunden) = AnzStunden
                ARY(ArDef.GeleseneTage) = AnzTage
                ARY(ArDef.GeleseneMonate) = AnzMonate

                VDF.WriteArray(m_Out(1).GR, m_Out(1).PV, ARY, 0)

            End If
        Catch ex As Exception
            ' An error outside the inner blocks skips the write-back for this pass and is kept as
            ' text for FB_ErrorText.
            p_ErrorString = ex.ToString
            DEBUG.DPrint(p_ErrorString)
        End Try
    End Function

#Region "Funktionen für die CE-Plattform"

    ''' <summary>
    ''' Runs once per instance through a Static flag, and only on Windows CE. It busy-waits up to
    ''' one second for the next seconds change, then records the tick phase at that moment, so
    ''' Milliseconds can count from a seconds boundary.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static Initialisiert As Boolean
        If Initialisiert = True Then Return
        Initialisiert = True

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim startsecond As Integer = 0
            Dim aktsecond As Integer = 0
            startsecond = Now.Second
            aktsecond = startsecond
            While aktsecond = startsecond
                aktsecond = Now.Second
            End While
            MilliSeconds_offset = Environment.TickCount Mod 1000
            ' TickCount turns negative after about 24.9 days of uptime, so Mod can be
            ' negative; 1000 is added.
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Milliseconds elapsed since the seconds boundary recorded by InitMilliSeconds, computed from
    ''' the tick phase with a wrap past 1000 and clamped to 0 to 999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim Ticks As Integer
        Ticks = Environment.TickCount Mod 1000
        If Ticks < 0 Then
            Ticks = Ticks + 1000
        End If
        ' Example: offset 300 and ticks 250 give 1000 + 250 - 300 = 950. Ticks equal to the
        ' offset give 0.
        If Ticks >= MilliSeconds_offset Then
            MilliSeconds = Ticks - MilliSeconds_offset
        Else
            MilliSeconds = 1000 + Ticks - MilliSeconds_offset
        End If
        If MilliSeconds < 0 Then
            MilliSeconds = 0
        End If
        If MilliSeconds > 999 Then
            MilliSeconds = 999
        End If
        Return MilliSeconds
    End Function

    ''' <summary>
    ''' On Windows CE it adds the tick-based millisecond part to Date.Now; on other platforms it
    ''' returns Date.Now. FB_Init and FB_Execute use it for the start delay.
    ''' </summary>
    Public Function GetNow() As Date
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim s As Date = Date.Now
            s = s.AddMilliseconds(Milliseconds())
            Return s
        End If
        Return Date.Now
    End Function

#End Region

#Region "Extra Funktionen"

    ''' <summary>
    ''' Returns bytes 0 and 1 of the value as a Short, the low word on a little-endian machine. If
    ''' the conversion throws, the result stays 0.
    ''' </summary>
    Private Function LowWord(ByVal s As Integer) As Short

        Try
            Dim buffer(3) As Byte
            buffer = BitConverter.GetBytes(s)
            LowWord = BitConverter.ToInt16(buffer, 0)
        Catch
        End Try
    End Function


    ''' <summary>
    ''' Returns bytes 2 and 3 of the value, the high word on a little-endian machine; 0 if the
    ''' conversion throws.
    ''' </summary>
    Private Function HighWord(ByVal s As Integer) As Short
        Try
            Dim buffer(3) As Byte
            buffer = BitConverter.GetBytes(s)
            HighWord = BitConverter.ToInt16(buffer, 2)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Both halves at once, with the same byte split as LowWord and HighWord.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim buffer(3) As Byte
            buffer = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(buffer, 0)
            w2 = BitConverter.ToInt16(buffer, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of LowWord and HighWord; the result is also written to s. Callers pass 0 and use the
    ''' return value. Array slots arrive as Integer and are narrowed to Short on the call, so they
    ''' must lie between -32768 and 32767. Example: 4464 and 1 give 70000; -1 and -1 give -1.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        Dim b1 As Byte() = BitConverter.GetBytes(w1)
        Dim b2 As Byte() = BitConverter.GetBytes(w2)
        Dim b3(3) As Byte
        b1.CopyTo(b3, 0)
        b2.CopyTo(b3, 2)
        s = BitConverter.ToInt32(b3, 0)
        Return s
    End Function

    ''' <summary>
    ''' Same byte join as Int16ToInt32, but the four bytes are read as a Single.
    ''' </summary>
    Private Function Int16ToReal(ByRef s As Single, ByVal w1 As Short, ByVal w2 As Short) As Single
        Dim b1 As Byte() = BitConverter.GetBytes(w1)
        Dim b2 As Byte() = BitConverter.GetBytes(w2)
        Dim b3(3) As Byte
        b1.CopyTo(b3, 0)
        b2.CopyTo(b3, 2)
        s = BitConverter.ToSingle(b3, 0)
        Return s
    End Function



    ''' <summary>
    ''' With Monday as first day, Monday gives weekday 1. Week of year uses the default first-week
    ''' rule of DatePart, the week that contains January 1.
    ''' </summary>
    Private Sub AktuelleKalWocheQuartal(ByRef WoTag As Integer, ByRef KalWo As Integer, ByRef Quartal As Integer)
        Dim d As Date
        d = Now()


        WoTag = DatePart(DateInterval.Weekday, d, FirstDayOfWeek.Monday)
        KalWo = DatePart(DateInterval.WeekOfYear, d, FirstDayOfWeek.Monday)
        Quartal = DatePart(DateInterval.Quarter, d, FirstDayOfWeek.Monday)
    End Sub


#End Region


    ''' <summary>
    ''' Overload with parameters; its body is empty, so it returns 0.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "A.Sample"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Example Automation GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.09.21"
        End Get
    End Property

    ''' <summary>
    ''' Always reports 1.
    ''' </summary>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds the character codes, takes the square root and converts the result to Integer, which
    ''' rounds. Example: "AB" gives 65 + 66 = 131, whose root is about 11.45, so "11". An empty
    ''' string gives "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then
            Return ""
        End If
        Dim i As Integer
        Dim xx As Integer
        xx = 0

        For i = 0 To t.Length - 1
            xx += Asc(t.Substring(i, 1))
        Next
        xx = Math.Sqrt(xx)
        Return xx.ToString

    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0, the value, is DINT; every other index, including the reset at 1, is BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index

                Case 0
                    Return "DINT"

                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2, all others 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name; indexes 0 and 1 describe m_IN(1) and m_IN(2).
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.management_ratios)
                Case 0
                    Return "Value"
                Case 1
                    Return "Reset"

                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 8 to 11 are arrays, matching m_Out(1) and m_Out(9) to m_Out(12) in FB_Execute;
    ''' all other indexes are BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "Array of INT"
                Case 8
                    Return "Array of INT"
                Case 9
                    Return "Array of INT"
                Case 10
                    Return "Array of INT"
                Case 11
                    Return "Array of INT"
                Case 1 To 7
                    Return "BIT"

                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index n describes m_Out(n + 1) as FB_Execute uses it; for example, index 8 is the minute
    ''' history written to m_Out(9).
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
    ''' Only index 0 reports 2; every other index reports 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index

                Case 0
                    Return 2
                Case 1 To 12
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Sekuendlich, which matches the once-per-second gate in FB_Execute.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Sekuendlich
        End Get
    End Property

    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 gives the German text; any other id gives the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Durchschnitt Statistik - Array"
                Case 1
                    Return "average stats to array"
                Case Else
                    Return "average stats to array"
            End Select
        End Get
    End Property

    Public Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is ignored; the getter returns and the setter stores one object.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Init, which reads the array length and version words through it.
    ''' </summary>
    Public Property VDF As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute calls KW on this object on each acting pass.
    ''' </summary>
    Public Property CALROZO As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    ''' <summary>
    ''' Target of the DPrint calls in the error handlers of FB_Execute.
    ''' </summary>
    Public Property DEBUG As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region
End Class
