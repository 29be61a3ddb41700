' Accumulates the rise of a counter input into running sums for the current minute, hour, day,
' week, month, quarter and year, and keeps each sum as a 32-bit value split into two INT elements
' of the statistics array wired at m_Out(1). The host sets VDF, CALROZO and DEBUG, then calls
' FB_Init with the wiring. FB_Init checks the array size and starts a 30 second restart delay.
' Each FB_Execute reads the whole array, adds the new increase, and rolls a period over when the
' current calendar field differs from the stamp stored in the array. A rollover pushes the closing
' total into the optional history arrays at m_Out(9) to m_Out(12) and sets a done bit, and one
' WriteArray then stores the result. Two input bits either re-sync the baseline or clear
' everything, and the read-only properties describe the parameter lists to the host.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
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
    ''' <summary>
    ''' Wiring copied in by FB_Init, with 256 slots each. FB_Execute reads the value at m_IN(1) and
    ''' the reset, no-negative, no-day-reset and complete-reset inputs at m_IN(2) to m_IN(5). Index
    ''' n of the IN descriptor lists therefore matches slot n+1.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    ''' <summary>
    ''' Slot 1 is the statistics array, slots 2 to 8 are the done bits from minute to year, and
    ''' slots 9 to 12 are the history arrays for minute, hour, day and month, as the Out descriptor
    ''' lists order them from index 0.
    ''' </summary>
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Sum Array INTEGER"
    Private m_Version As String = "1.0.0.7"
    ''' <summary>
    ''' The lengths 5 and 12 match the description lists, which run over indexes 0 to 4 and 0 to 11.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 12

    Dim aktJahr As Integer
    Dim aktQuartal As Integer
    Dim aktMonat As Integer
    Dim aktKaWo As Integer
    Dim aktWoche As Integer
    Dim aktTag As Integer
    Dim aktStd As Integer
    Dim aktMin As Integer

    ''' <summary>
    ''' Set from DateTime.DayOfWeek, so it runs from 0 for Sunday to 6 for Saturday, and it picks
    ''' the Tag_01 slot in the array.
    ''' </summary>
    Dim aktTagInWoche As Integer = -1
    ''' <summary>
    ''' The leb fields hold the period stamps read back from the array on each call, and each is
    ''' compared with its akt counterpart to detect a rollover.
    ''' </summary>
    Dim lebJahr As Integer
    Dim lebQuartal As Integer
    Dim lebMonat As Integer
    Dim lebWoche As Integer
    Dim lebTag As Integer
    Dim lebStd As Integer
    Dim lebMin As Integer
    Dim lebTagInWoche As Integer

    Dim hWort As Short
    Dim lWort As Short

    ''' <summary>
    ''' While Neustart_Verz is True, FB_Execute does no counting until GetNow passes StartTime,
    ''' which FB_Init sets to 30 seconds after its call.
    ''' </summary>
    Dim Neustart_Verz As Boolean
    Dim Neustart_Verzögerung_Sekunden As Integer = 30
    Dim StartTime As System.DateTime

    Dim DisAutoReset As Boolean = False

    Private CALROZOHochlaufFertig As Boolean = False
    Private VOKVERS_OK As Boolean = False

    Private ARY() As Integer
    Private GrößeArray As Integer
    ''' <summary>
    ''' 264 elements are needed because the highest index written is Tag_07 + 1 = 263.
    ''' </summary>
    Private SollGrößeArray As Integer = 264

    Private strMessageboxtext As String = ""

    ''' <summary>
    ''' Liefert den letzten Fehlertext welcher ein bzw. aufgetreten ist.
    ''' </summary>
    ''' <returns>String</returns>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            ' The same backing field is also written directly by the catch block in FB_Execute, so
            ' this property returns either the last exception text or the size error from FB_Init.
            FB_ErrorText = p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing store for FB_ErrorText, starting empty.
    ''' </summary>
    Private p_ErrorString As String = ""

    Private AktSeku As Short
    Private AktStatus As Integer

    Private DifSek As Short
    Private ResetEing As Boolean = False

    Private EingangNR As Integer = 0
    Private AusgangNR As Integer = 0
    Private SysStatuswort As Integer = 0

    ''' <summary>
    ''' Tick count modulo 1000 taken at a second boundary on WinCE, and subtracted by Milliseconds.
    ''' </summary>
    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Indexed by the CategorieType values, and IN_Parameter_Description(-1) returns one entry of
    ''' it.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}

    Private m_MainForm As Object

#Region "Public Properties "

#Region "System"

    ''' <summary>
    ''' The getter returns the Integer default 0 and the setter discards the value.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Bestimmt ob der FB Threaded ausgeführt wird (Muss bei jedem FB_Execute eine zeit erreicht sein)
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            FB_Threaded = eTHREADED.EnableIfExecute
        End Get

    End Property

    ''' <summary>
    ''' Construction does nothing; all setup happens through the VDF, CALROZO and DEBUG setters and
    ''' then FB_Init.
    ''' </summary>
    Sub New()


    End Sub

    ''' <summary>
    ''' Initialisiert den Funktionsblock nach dem START von VISAM
    ''' </summary>
    ''' <param name="IN_P">Input Parameter</param>
    ''' <param name="Out_P">Output Parameter</param>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim i As Integer
        Dim j As Integer

        ' The parameter structs are copied slot by slot, so FB_Execute works on these copies and
        ' not on the caller's arrays.
        For i = 0 To IN_P.Length - 1
            Me.m_IN(i) = IN_P(i)
        Next
        For j = 0 To Out_P.Length - 1
            Me.m_Out(j) = Out_P(j)
        Next

        ' VDF must already be set here. The statistics array must hold at least 264 elements, or
        ' the index layout in ArDef would run past its end.
        GrößeArray = VDF.Array_Length(Me.m_Out(1).GR, Me.m_Out(1).PV)
        If GrößeArray < SollGrößeArray Then
            FB_ErrorText = "FB SUM Statistic - Array < " & SollGrößeArray.ToString & " at PV= " & Me.m_Out(1).GR.ToString & "/" & Me.m_Out(1).PV.ToString
            ' Returning here skips the ReDim and the restart delay. FB_Execute repeats the same
            ' size check on every call and exits before touching the array.
            Return
        End If
        ' This buffer is only a placeholder; FB_Execute replaces ARY with the array read from VDF
        ' before any use.
        ReDim ARY(GrößeArray)

        Neustart_Verz = True
        StartTime = GetNow()
        ' Example: FB_Init at 08:00:00 sets StartTime to 08:00:30, and FB_Execute skips counting
        ' until Date.Compare reports a later time.
        StartTime = StartTime.AddSeconds(Neustart_Verzögerung_Sekunden)

        Dim MainV As Integer = 0
        Dim SubV As Integer = 0
        Dim SubV2 As Integer = 0
        Dim Control As Integer = 0
        Dim FB As Integer = 0
        Dim Date1 As Integer = 0

        ' Reads six version words from group 999, PVs 991 to 996.
        MainV = VDF.ReadInt(999, 991)
        SubV = VDF.ReadInt(999, 992)
        SubV2 = VDF.ReadInt(999, 993)
        Control = VDF.ReadInt(999, 994)
        FB = VDF.ReadInt(999, 995)
        Date1 = VDF.ReadInt(999, 996)

        ' VOKVERS_OK becomes True when MainV is at least 11 and at least one of Control > 4, SubV
        ' > 0 or SubV2 > 0 holds. Otherwise it keeps its initial False.
        If MainV >= 11 And Control > 4 Then
            VOKVERS_OK = True
        End If
        If MainV >= 11 And SubV > 0 Then
            VOKVERS_OK = True
        End If
        If MainV >= 11 And SubV2 > 0 Then
            VOKVERS_OK = True
        End If

    End Sub

    ''' <summary>
    ''' Beendet den Funktionsblock am Ende bzw. Stop von VISAM (Alle Variablen auf Ursprung setzen)
    ''' </summary>
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' wird nach erfolgreichem CLOSE ausgeführt (wenn VISAM in Reset geht)
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Berechnungscode kann hier ausgeführt werden. Wird vor der Visualisierung durchlaufen d.h. Sollwertänderungen im Runtime Modus über Interface mit den vom FB gelieferten Werten beschreiben.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        ' Any exception not caught by an inner Try ends the call here. Its text goes to
        ' p_ErrorString and DEBUG, and the array is not written back.
        Try
            Dim eingangz As Object
            Dim resetz As Object
            Dim binaerz As Object
            Dim DayResetz As Object
            Dim CmpResetz As Object
            Dim messwert As Integer
            Dim messwertIntern As Integer
            Dim Minute As Integer

            Dim sumtag As Integer
            Dim ARYLow As Integer
            Dim ARYHigh As Integer
            Dim Sumkor As Integer
            Dim ValueSum As Integer

            ' Everything depends on the value input being wired. With m_IN(1).Anzahl = 0 the call
            ' returns without reading or writing anything.
            If m_IN(1).Anzahl > 0 Then
                If GrößeArray < SollGrößeArray Then
                    FB_ErrorText = "FB SUM Statistic - Array < " & SollGrößeArray.ToString & " at PV= " & Me.m_Out(1).GR.ToString & "/" & Me.m_Out(1).PV.ToString
                    DEBUG.DPrint(FB_ErrorText)
                    Exit Function
                End If

                ' These calendar fields are compared later with the stamps stored in the array.
                ' The week number comes from CALROZO.KW() and is not computed locally.
                aktMin = DateAndTime.Minute(DateAndTime.Now)
                aktStd = DateAndTime.Hour(DateAndTime.Now)
                aktTag = DateAndTime.Day(DateAndTime.Now)
                aktQuartal = DateAndTime.DatePart(DateInterval.Quarter, DateTime.Now, Microsoft.VisualBasic.FirstDayOfWeek.Monday)
                aktMonat = DateAndTime.Month(DateAndTime.Now)
                aktJahr = DateAndTime.Year(DateAndTime.Now)
                aktWoche = CALROZO.KW()
                aktTagInWoche = DateTime.Now.DayOfWeek

                '****************************************
                '**********Totaler Reset*****************
                '****************************************

                If m_IN(2).Anzahl > 0 Then
                    ' Reset input: the bit is written back with value argument 0 after it is seen,
                    ' so one set of the bit triggers one reset.
                    If VDF.ReadBitB(Me.m_IN(2).GR, Me.m_IN(2).PV, Me.m_IN(2).Offset, 1) = 1 Then
                        ResetEing = True
                        VDF.WriteBitB(Me.m_IN(2).GR, Me.m_IN(2).PV, Me.m_IN(2).Offset, 1, 0, 0)
                        ' The stored sums and history are kept. Only the timestamps are set to now
                        ' and the baseline is taken from the current reading, so no rollover fires
                        ' on the next call.
                        ARY = VDF.ReadArray(Me.m_Out(1).GR, Me.m_Out(1).PV, 0, -1)

                        ARY(ArDef.Timestamp_Jahr) = aktJahr
                        ARY(ArDef.Timestamp_Monat) = aktMonat
                        ARY(ArDef.Timestamp_Quartal) = aktQuartal
                        ARY(ArDef.Timestamp_Tag) = aktTag
                        ARY(ArDef.Timestamp_woche) = aktWoche
                        ARY(ArDef.Timestamp_Stunde) = aktStd
                        ARY(ArDef.Timestamp_Minute) = aktMin

                        ' The same width rule as the main reading applies: 16 reads an INT, fewer
                        ' than 16 reads that many bits from Offset, and more than 31 reads a DINT.
                        If m_IN(1).Anzahl = 16 Then
                            ValueSum = VDF.ReadInt(Me.m_IN(1).GR, Me.m_IN(1).PV)
                        End If

                        If m_IN(1).Anzahl < 16 Then
                            ValueSum = VDF.ReadBitB(Me.m_IN(1).GR, Me.m_IN(1).PV, Me.m_IN(1).Offset, Me.m_IN(1).Anzahl)
                        End If

                        If m_IN(1).Anzahl > 31 Then
                            ValueSum = VDF.ReadDint(Me.m_IN(1).GR, Me.m_IN(1).PV)
                        End If

                        ' Example: the input reads 5000 at reset, so BCKWert stores 5000, and a
                        ' next reading of 5030 then adds only 30.
                        ARY(ArDef.BCKWert) = LowWord(ValueSum)
                        ARY(ArDef.BCKWert + 1) = HighWord(ValueSum)

                        VDF.WriteArray(Me.m_Out(1).GR, Me.m_Out(1).PV, ARY, 0)
                        ' Jumping to Exit_FB skips the normal counting for this call.
                        GoTo Exit_FB
                    End If
                End If

                '****************************************
                '**********Totaler Abschluss*****************
                '****************************************

                If m_IN(5).Anzahl > 0 Then
                    ' Complete reset: the trigger bit is handled like the reset bit, and then the
                    ' whole statistics array and every history array are zeroed.
                    If VDF.ReadBitB(Me.m_IN(5).GR, Me.m_IN(5).PV, Me.m_IN(5).Offset, 1) = 1 Then
                        ResetEing = True
                        VDF.WriteBitB(Me.m_IN(5).GR, Me.m_IN(5).PV, Me.m_IN(5).Offset, 1, 0, 0)
                        ARY = VDF.ReadArray(Me.m_Out(1).GR, Me.m_Out(1).PV, 0, -1)
                        ' After clearing, only the timestamps are set again and the baseline stays
                        ' 0. Because Timestamp_Tag is now nonzero, the next reading is counted in
                        ' full: a reading of 5000 adds 5000 to every sum.
                        Array.Clear(ARY, 0, ARY.Length)
                        ARY(ArDef.Timestamp_Jahr) = aktJahr
                        ARY(ArDef.Timestamp_Monat) = aktMonat
                        ARY(ArDef.Timestamp_Quartal) = aktQuartal
                        ARY(ArDef.Timestamp_Tag) = aktTag
                        ARY(ArDef.Timestamp_woche) = aktWoche
                        ARY(ArDef.Timestamp_Stunde) = aktStd
                        ARY(ArDef.Timestamp_Minute) = aktMin

                        VDF.WriteArray(Me.m_Out(1).GR, Me.m_Out(1).PV, ARY, 0)
                        ' The history arrays wired at m_Out(9) to m_Out(12) are overwritten
                        ' with zeros, each at its own length. Arrays with one element or fewer
                        ' are left as they are.
                        For i As Integer = 0 To 3

                            If Me.m_Out(9 + i).Anzahl > 0 Then
                                Dim Arraylength As Integer
                                Dim workarray() As Integer
                                Arraylength = VDF.Array_Length(Me.m_Out(9 + i).GR, Me.m_Out(9 + i).PV)
                                If Arraylength > 1 Then
                                    ReDim workarray(Arraylength - 1)
                                    VDF.WriteArray(Me.m_Out(9 + i).GR, Me.m_Out(9 + i).PV, workarray, 0)
                                    workarray = Nothing
                                End If
                            End If
                        Next

                        GoTo Exit_FB
                    End If
                End If

                'END Totaler Reset und Totaler Abschluss
                '****************************************

                If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then
                    If m_IN(EingangNR).Konstante = "0" Then
                        eingangz = 0
                    Else
                        eingangz = 1
                    End If
                ElseIf m_IN(EingangNR).Anzahl > 0 Then

                    eingangz = VDF.ReadBitB(Me.m_IN(EingangNR).GR, Me.m_IN(EingangNR).PV, Me.m_IN(EingangNR).Offset, 1)

                End If

                ' A constant other than "0", or a set bit on m_IN(3), turns on clamping of
                ' negative readings.
                Dim NegVerhind As Boolean = False
                If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                    If m_IN(3).Konstante = "0" Then
                        NegVerhind = False
                    Else
                        NegVerhind = True
                    End If
                ElseIf m_IN(3).Anzahl > 0 Then
                    If VDF.ReadBitB(Me.m_IN(3).GR, Me.m_IN(3).PV, Me.m_IN(3).Offset, 1) = 1 Then
                        NegVerhind = True
                    End If
                End If

                ' When set, the daily clearing of the baseline at the day change is suppressed, so
                ' the counter keeps being measured against its last reading across midnight.
                Dim NoDayResetz As Boolean = False
                If m_IN(4).Konstante IsNot Nothing AndAlso m_IN(4).Konstante.Length > 0 Then
                    If m_IN(4).Konstante = "0" Then
                        NoDayResetz = False
                    Else
                        NoDayResetz = True
                    End If
                ElseIf m_IN(4).Anzahl > 0 Then
                    If VDF.ReadBitB(Me.m_IN(4).GR, Me.m_IN(4).PV, Me.m_IN(4).Offset, 1) = 1 Then
                        NoDayResetz = True
                    End If
                End If

                ' The width in Anzahl picks the read. Widths from 17 to 31 match none of the three
                ' cases and leave messwert at 0, which ends the call at the zero check.
                If m_IN(1).Anzahl = 16 Then
                    messwert = VDF.ReadInt(Me.m_IN(1).GR, Me.m_IN(1).PV)
                End If
                If m_IN(1).Anzahl < 16 Then
                    messwert = VDF.ReadBitB(Me.m_IN(1).GR, Me.m_IN(1).PV, Me.m_IN(1).Offset, Me.m_IN(1).Anzahl)
                End If
                If m_IN(1).Anzahl > 31 Then
                    messwert = VDF.ReadDint(Me.m_IN(1).GR, Me.m_IN(1).PV)
                End If
                ' A clamped reading becomes 0 and so also ends the call at the zero check below.
                If NegVerhind = True Then
                    If messwert < 0 Then
                        messwert = 0
                    End If
                End If

                ' The restart delay is checked after the inputs are read, so the reset inputs
                ' above still work during the delay.
                If Neustart_Verz = True Then
                    If Date.Compare(GetNow(), StartTime) > 0 Then
                        Neustart_Verz = False
                    Else
                        GoTo Exit_FB
                    End If
                End If

                ' A zero reading ends the call with nothing written, so period rollovers wait
                ' until a nonzero reading arrives.
                If messwert = 0 Then

                    GoTo Exit_FB
                End If

                ' ARY is reloaded from VDF on every call. The array in VDF is the only persistent
                ' state for sums, stamps and baseline.
                ARY = VDF.ReadArray(Me.m_Out(1).GR, Me.m_Out(1).PV, 0, -1)
                ARYLow = ARY(ArDef.BCKWert)
                ARYHigh = ARY(ArDef.BCKWert + 1)
                ' The baseline is rebuilt from its two 16-bit halves. The ByRef first argument
                ' receives the same result.
                messwertIntern = Int16ToInt32(messwertIntern, ARYLow, ARYHigh)
                Sumkor = 0
                ' DiffBCKWert accumulates every counted increase and is never reset by a period
                ' rollover.
                sumtag = Int16ToInt32(sumtag, ARY(ArDef.DiffBCKWert), ARY(ArDef.DiffBCKWert + 1))

                lebTag = ARY(ArDef.Timestamp_Tag)

                ' A day stamp of 0 marks a fresh array. The current reading becomes the baseline,
                ' so it is not counted as an increase.
                If lebTag = 0 Then
                    lebTag = aktTag
                    ARY(ArDef.Timestamp_Tag) = lebTag
                    messwertIntern = messwert
                    ARY(ArDef.BCKWert) = LowWord(messwert)
                    ARY(ArDef.BCKWert + 1) = HighWord(messwert)
                End If

                ' Only a rise counts. With baseline 100, a reading of 130 gives Sumkor 30 and
                ' baseline 130. A later reading of 90 adds nothing and keeps baseline 130, so
                ' counting resumes only above 130.
                If messwert > messwertIntern Then

                    Sumkor = messwert - messwertIntern


                    If NegVerhind = True Then
                        If Sumkor < 0 Then
                            Sumkor = 0
                        End If
                    End If

                    sumtag = sumtag + Sumkor
                    messwertIntern = messwert
                    ARY(ArDef.BCKWert) = LowWord(messwert)
                    ARY(ArDef.BCKWert + 1) = HighWord(messwert)

                    ' The lifetime total and the size of the last increase are stored as word
                    ' pairs like every other 32-bit value.
                    ARY(ArDef.DiffBCKWert) = LowWord(sumtag)
                    ARY(ArDef.DiffBCKWert + 1) = HighWord(sumtag)

                    ARY(ArDef.AktuellDiff) = LowWord(Sumkor)
                    ARY(ArDef.AktuellDiff + 1) = HighWord(Sumkor)

                End If

                ' The variable Minute holds the current second. The call leaves without WriteArray
                ' when the stored second is unchanged. Because the new baseline is not saved
                ' either, the next call in a new second measures the whole rise again, so nothing
                ' is lost or counted twice.
                Minute = DateAndTime.Second(DateAndTime.Now)
                If ARY(ArDef.Timestamp_Sekunde) = Minute Then

                    GoTo Exit_FB
                End If
                ARY(ArDef.Timestamp_Sekunde) = Minute

                ' The increase goes into all seven running sums before any rollover is handled. An
                ' increase seen on the call where a period changes therefore lands in the closing
                ' period. Int32ToInt16 writes each sum back as two halves through its ByRef
                ' parameters.
                If Sumkor <> 0 Then
                    ValueSum = 0
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumMinuten), ARY(ArDef.AktSumMinuten + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumMinuten), ARY(ArDef.AktSumMinuten + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumStunden), ARY(ArDef.AktSumStunden + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumStunden), ARY(ArDef.AktSumStunden + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumTag), ARY(ArDef.AktSumTag + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumTag), ARY(ArDef.AktSumTag + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumWoche), ARY(ArDef.AktSumWoche + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumWoche), ARY(ArDef.AktSumWoche + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumMonat), ARY(ArDef.AktSumMonat + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumMonat), ARY(ArDef.AktSumMonat + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumQuartal), ARY(ArDef.AktSumQuartal + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumQuartal), ARY(ArDef.AktSumQuartal + 1))
                    ValueSum = Int16ToInt32(ValueSum, ARY(ArDef.AktSumJahr), ARY(ArDef.AktSumJahr + 1)) + Sumkor
                    Int32ToInt16(ValueSum, ARY(ArDef.AktSumJahr), ARY(ArDef.AktSumJahr + 1))
                End If

                lebTagInWoche = ARY(ArDef.Timestamp_TagInWoche)
                lebJahr = ARY(ArDef.Timestamp_Jahr)
                ' A year stamp of 0 is set to the previous year, which forces a year rollover on
                ' this same call.
                If lebJahr = 0 Then
                    lebJahr = aktJahr - 1
                    ARY(ArDef.Timestamp_Jahr) = lebJahr
                End If

                lebMonat = ARY(ArDef.Timestamp_Monat)
                ' A month stamp of 0 becomes the previous month, with January wrapping to 12,
                ' which forces a month rollover. Quarter and week stamps of 0 take the current
                ' values instead, so they do not roll over.
                If lebMonat = 0 Then
                    lebMonat = aktMonat - 1
                    If lebMonat = 0 Then
                        lebMonat = 12
                    End If
                    ARY(ArDef.Timestamp_Monat) = lebMonat
                End If

                lebQuartal = ARY(ArDef.Timestamp_Quartal)
                If lebQuartal = 0 Then
                    lebQuartal = aktQuartal
                    ARY(ArDef.Timestamp_Quartal) = aktQuartal
                End If

                lebWoche = ARY(ArDef.Timestamp_woche)
                If lebWoche = 0 Then
                    lebWoche = aktWoche
                    ARY(ArDef.Timestamp_woche) = aktWoche
                End If

                lebStd = ARY(ArDef.Timestamp_Stunde)
                lebMin = ARY(ArDef.Timestamp_Minute)
                resetz = ARY(ArDef.GeleseneMinuten)
                DayResetz = ARY(ArDef.GeleseneStunden)
                binaerz = ARY(ArDef.GeleseneTage)
                CmpResetz = ARY(ArDef.GeleseneMonate)
                ' The days of the current month and the current week number are refreshed on every
                ' counted call.
                ARY(ArDef.Anzahl_Tage_im_Monat) = Date.DaysInMonth(aktJahr, aktMonat)
                ARY(ArDef.Kalenderwoche) = aktWoche
                ' Year rollover: the twelve monthly slots 80 to 103 are cleared, the year sum
                ' moves to LetztesJahr, LetztesJahr moves to VorletztesJahr, and the running year
                ' sum restarts at 0.
                If aktJahr <> lebJahr Then
                    Try
                        For KK As Integer = 0 To 11
                            ARY(ArDef.Monat_01 + KK * 2) = 0
                            ARY(ArDef.Monat_01 + KK * 2 + 1) = 0
                        Next
                        ARY(ArDef.VorletztesJahr) = ARY(ArDef.LetztesJahr)
                        ARY(ArDef.VorletztesJahr + 1) = ARY(ArDef.LetztesJahr + 1)
                        ARY(ArDef.LetztesJahr) = ARY(ArDef.AktSumJahr)
                        ARY(ArDef.LetztesJahr + 1) = ARY(ArDef.AktSumJahr + 1)
                        ARY(ArDef.Timestamp_Jahr) = aktJahr
                        ARY(ArDef.AktSumJahr) = 0
                        ARY(ArDef.AktSumJahr + 1) = 0

                        ' Done bits are written only when the output is wired as exactly one bit,
                        ' with value argument 1. This code only ever sets them.
                        If Me.m_Out(8).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(8).GR, Me.m_Out(8).PV, Me.m_Out(8).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Jahr")
                    End Try
                End If

                ' Quarter rollover shifts the sums the same way as the year block, without any
                ' slot arrays.
                If aktQuartal <> lebQuartal Then
                    Try
                        ARY(ArDef.VorLetztesQuartal) = ARY(ArDef.LetztesQuartal)
                        ARY(ArDef.VorLetztesQuartal + 1) = ARY(ArDef.LetztesQuartal + 1)
                        ARY(ArDef.LetztesQuartal) = ARY(ArDef.AktSumQuartal)
                        ARY(ArDef.LetztesQuartal + 1) = ARY(ArDef.AktSumQuartal + 1)
                        ARY(ArDef.Timestamp_Quartal) = aktQuartal
                        ARY(ArDef.AktSumQuartal) = 0
                        ARY(ArDef.AktSumQuartal + 1) = 0

                        If Me.m_Out(7).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(7).GR, Me.m_Out(7).PV, Me.m_Out(7).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Quartal")
                    End Try
                End If

                ' Month rollover clears the 31 day-of-month pairs from 130 to 191 and stores the
                ' closing month sum at Monat_01 + (lebMonat - 1) * 2, for example month 3 at 84.
                ' On a year change the year block has already cleared the month slots, so the
                ' closing December lands in Monat_12 of the freshly cleared set.
                If aktMonat <> lebMonat Then
                    Try
                        For KK As Integer = 0 To 30
                            ARY(ArDef.Monat_Tag_01 + KK * 2) = 0
                            ARY(ArDef.Monat_Tag_01 + KK * 2 + 1) = 0
                        Next

                        ARY(ArDef.Monat_01 + (lebMonat - 1) * 2) = ARY(ArDef.AktSumMonat)
                        ARY(ArDef.Monat_01 + (lebMonat - 1) * 2 + 1) = ARY(ArDef.AktSumMonat + 1)

                        ARY(ArDef.VorLetzterMonat) = ARY(ArDef.LetzterMonat)
                        ARY(ArDef.VorLetzterMonat + 1) = ARY(ArDef.LetzterMonat + 1)
                        ARY(ArDef.LetzterMonat) = ARY(ArDef.AktSumMonat)
                        ARY(ArDef.LetzterMonat + 1) = ARY(ArDef.AktSumMonat + 1)

                        ' The optional month history array is shifted by one pair, with the newest
                        ' total placed first.
                        If Me.m_Out(12).Anzahl > 0 Then
                            Dim Arraylength As Integer
                            Dim workarray() As Integer

                            Arraylength = VDF.Array_Length(Me.m_Out(12).GR, Me.m_Out(12).PV)
                            If Arraylength > 1 Then
                                '*** HINZUFÜGEN VORNE *** 
                                ReDim workarray(Arraylength - 1)
                                ' Example: for a history array of length 10, old elements 0 to 7
                                ' are copied to 2 to 9, the oldest pair falls off, and elements 0
                                ' and 1 then take the closing sum.
                                Array.Copy(VDF.ReadArray(Me.m_Out(12).GR, Me.m_Out(12).PV, 0, -1), 0, workarray, 2, Arraylength - 2)
                                workarray(0) = ARY(ArDef.AktSumMonat)
                                workarray(1) = ARY(ArDef.AktSumMonat + 1)
                                VDF.WriteArray(Me.m_Out(12).GR, Me.m_Out(12).PV, workarray, 0)
                                workarray = Nothing
                            End If
                        End If

                        ' The stamp is updated only after the closing sum has been stored, because
                        ' the slot index above uses the old month.
                        ARY(ArDef.Timestamp_Monat) = aktMonat
                        ARY(ArDef.AktSumMonat) = 0
                        ARY(ArDef.AktSumMonat + 1) = 0

                        If Me.m_Out(6).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(6).GR, Me.m_Out(6).PV, Me.m_Out(6).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Monat")
                    End Try
                End If

                ' Any change of CALROZO.KW() counts as a new week. Woche_01 to Woche_04 form a
                ' shift register of the last four closed weeks, newest first.
                If aktWoche <> lebWoche Then
                    Try
                        ARY(ArDef.VorletzteWoche) = ARY(ArDef.LetzteWoche)
                        ARY(ArDef.VorletzteWoche + 1) = ARY(ArDef.LetzteWoche + 1)
                        ARY(ArDef.LetzteWoche) = ARY(ArDef.AktSumWoche)
                        ARY(ArDef.LetzteWoche + 1) = ARY(ArDef.AktSumWoche + 1)
                        ARY(ArDef.Timestamp_woche) = aktWoche

                        ARY(ArDef.Woche_04) = ARY(ArDef.Woche_03)
                        ARY(ArDef.Woche_04 + 1) = ARY(ArDef.Woche_03 + 1)
                        ARY(ArDef.Woche_03) = ARY(ArDef.Woche_02)
                        ARY(ArDef.Woche_03 + 1) = ARY(ArDef.Woche_02 + 1)
                        ARY(ArDef.Woche_02) = ARY(ArDef.Woche_01)
                        ARY(ArDef.Woche_02 + 1) = ARY(ArDef.Woche_01 + 1)
                        ARY(ArDef.Woche_01) = ARY(ArDef.AktSumWoche)
                        ARY(ArDef.Woche_01 + 1) = ARY(ArDef.AktSumWoche + 1)
                        ARY(ArDef.AktSumWoche) = 0
                        ARY(ArDef.AktSumWoche + 1) = 0

                        If Me.m_Out(5).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(5).GR, Me.m_Out(5).PV, Me.m_Out(5).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error woche")
                    End Try
                End If

                ' The weekday slot is refreshed on every counted call with the running day sum.
                ' Sunday (0) writes 250 and 251, and Saturday (6) writes 262 and 263.
                ARY(ArDef.Tag_01 + aktTagInWoche * 2) = ARY(ArDef.AktSumTag)
                ARY(ArDef.Tag_01 + aktTagInWoche * 2 + 1) = ARY(ArDef.AktSumTag + 1)

                ' Day rollover: the closing day sum goes to Monat_Tag_01 + (lebTag - 1) * 2, so
                ' day 15 lands at 158. When a month rollover ran first, this pair is written into
                ' the day slots it had just cleared.
                If aktTag <> lebTag Then
                    Try

                        ARY(ArDef.Monat_Tag_01 + (lebTag - 1) * 2) = ARY(ArDef.AktSumTag)
                        ARY(ArDef.Monat_Tag_01 + (lebTag - 1) * 2 + 1) = ARY(ArDef.AktSumTag + 1)

                        ARY(ArDef.VorletzterTag) = ARY(ArDef.LetzterTag)
                        ARY(ArDef.VorletzterTag + 1) = ARY(ArDef.LetzterTag + 1)
                        ARY(ArDef.LetzterTag) = ARY(ArDef.AktSumTag)
                        ARY(ArDef.LetzterTag + 1) = ARY(ArDef.AktSumTag + 1)

                        ARY(ArDef.Tag_01 + aktTagInWoche * 2) = ARY(ArDef.AktSumTag)
                        ARY(ArDef.Tag_01 + aktTagInWoche * 2 + 1) = ARY(ArDef.AktSumTag + 1)

                        ' The day history array is shifted by one pair, the same way as the month
                        ' history.
                        If Me.m_Out(11).Anzahl > 0 Then
                            Dim Arraylength As Integer
                            Dim workarray() As Integer

                            Arraylength = VDF.Array_Length(Me.m_Out(11).GR, Me.m_Out(11).PV)
                            If Arraylength > 1 Then
                                '*** HINZUFÜGEN VORNE *** 
                                ReDim workarray(Arraylength - 1)
                                Array.Copy(VDF.ReadArray(Me.m_Out(11).GR, Me.m_Out(11).PV, 0, -1), 0, workarray, 2, Arraylength - 2)
                                workarray(0) = ARY(ArDef.AktSumTag)
                                workarray(1) = ARY(ArDef.AktSumTag + 1)
                                VDF.WriteArray(Me.m_Out(11).GR, Me.m_Out(11).PV, workarray, 0)
                                workarray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Tag) = aktTag
                        ARY(ArDef.AktSumTag) = 0
                        ARY(ArDef.AktSumTag + 1) = 0

                        If Me.m_Out(4).Anzahl = 1 Then

                            VDF.WriteBitB(Me.m_Out(4).GR, Me.m_Out(4).PV, Me.m_Out(4).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Tage")
                    End Try
                End If

                ' Hour rollover: the slot is Stunde_01 + aktStd * 2, using the new hour. Hour 13
                ' writes 226 and 227, and hours 0 to 23 cover elements 200 to 247.
                If aktStd <> lebStd Then
                    Try
                        ARY(ArDef.VorletzteStunde) = ARY(ArDef.LetzteStunde)
                        ARY(ArDef.VorletzteStunde + 1) = ARY(ArDef.LetzteStunde + 1)
                        ARY(ArDef.LetzteStunde) = ARY(ArDef.AktSumStunden)
                        ARY(ArDef.LetzteStunde + 1) = ARY(ArDef.AktSumStunden + 1)
                        ARY(ArDef.Stunde_01 + aktStd * 2) = ARY(ArDef.AktSumStunden)
                        ARY(ArDef.Stunde_01 + aktStd * 2 + 1) = ARY(ArDef.AktSumStunden + 1)

                        ' The hour history array is shifted by one pair, the same way as the month
                        ' history.
                        If Me.m_Out(10).Anzahl > 0 Then
                            Dim Arraylength As Integer
                            Dim workarray() As Integer

                            Arraylength = VDF.Array_Length(Me.m_Out(10).GR, Me.m_Out(10).PV)
                            If Arraylength > 1 Then
                                '*** HINZUFÜGEN VORNE *** 
                                ReDim workarray(Arraylength - 1)
                                Array.Copy(VDF.ReadArray(Me.m_Out(10).GR, Me.m_Out(10).PV, 0, -1), 0, workarray, 2, Arraylength - 2)
                                workarray(0) = ARY(ArDef.AktSumStunden)
                                workarray(1) = ARY(ArDef.AktSumStunden + 1)
                                VDF.WriteArray(Me.m_Out(10).GR, Me.m_Out(10).PV, workarray, 0)
                                workarray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Stunde) = aktStd
                        ARY(ArDef.AktSumStunden) = 0
                        ARY(ArDef.AktSumStunden + 1) = 0


                        If Me.m_Out(3).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(3).GR, Me.m_Out(3).PV, Me.m_Out(3).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Stunden " & vbCrLf & ex.ToString)
                    End Try
                End If

                ' Minute rollover shifts the minute sums and the optional minute history array in
                ' the same pattern as the hour block.
                If aktMin <> lebMin Then
                    Try
                        ARY(ArDef.VorletzteMinute) = ARY(ArDef.LetzteMinute)
                        ARY(ArDef.VorletzteMinute + 1) = ARY(ArDef.LetzteMinute + 1)
                        ARY(ArDef.LetzteMinute) = ARY(ArDef.AktSumMinuten)
                        ARY(ArDef.LetzteMinute + 1) = ARY(ArDef.AktSumMinuten + 1)

                        If Me.m_Out(9).Anzahl > 0 Then
                            Dim Arraylength As Integer
                            Dim workarray() As Integer

                            Arraylength = VDF.Array_Length(Me.m_Out(9).GR, Me.m_Out(9).PV)
                            If Arraylength > 1 Then
                                '*** HINZUFÜGEN VORNE *** 
                                ReDim workarray(Arraylength - 1)
                                Array.Copy(VDF.ReadArray(Me.m_Out(9).GR, Me.m_Out(9).PV, 0, -1), 0, workarray, 2, Arraylength - 2)
                                workarray(0) = ARY(ArDef.AktSumMinuten)
                                workarray(1) = ARY(ArDef.AktSumMinuten + 1)
                                VDF.WriteArray(Me.m_Out(9).GR, Me.m_Out(9).PV, workarray, 0)
                                workarray = Nothing
                            End If
                        End If

                        ARY(ArDef.Timestamp_Minute) = aktMin
                        ARY(ArDef.AktSumMinuten) = 0
                        ARY(ArDef.AktSumMinuten + 1) = 0

                        If Me.m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(Me.m_Out(2).GR, Me.m_Out(2).PV, Me.m_Out(2).Offset, 1, 1, 0)
                        End If
                    Catch ex As Exception
                        DEBUG.DPrint("Error Minuten")
                    End Try
                End If

                ' This parses as ((aktTag = lebTag) = False) And (NoDayResetz = False), which is
                ' True on a day change without the no-day-reset input. lebTag still holds the old
                ' stamp here. With the baseline cleared, the next reading is measured against 0.
                If aktTag = lebTag = False And NoDayResetz = False Then
                    ARY(ArDef.BCKWert) = 0
                    ARY(ArDef.BCKWert + 1) = 0

                    If messwert <> 0 Then
                        ' The input variable itself is also written, through WriteInt for widths
                        ' up to 16 or WriteDint for exactly 32. Other widths get no write.
                        If Me.m_IN(1).Anzahl <= 16 Then
                            VDF.WriteInt(Me.m_IN(1).GR, Me.m_IN(1).PV, 0, 1)
                        End If

                        If m_IN(1).Anzahl = 32 Then
                            VDF.WriteDint(Me.m_IN(1).GR, Me.m_IN(1).PV, 0, 1)
                        End If
                    End If

                End If
                ' The weekday stamp is stored only when it changed. It is read back as
                ' lebTagInWoche on the next call.
                If aktTagInWoche <> lebTagInWoche Then
                    ARY(ArDef.Timestamp_TagInWoche) = aktTagInWoche
                End If
                ' This single write stores every change made during the call. The early exits
                ' through Exit_FB skip it, so their in-memory changes are dropped.
                VDF.WriteArray(Me.m_Out(1).GR, Me.m_Out(1).PV, ARY, 0)
            End If

        Catch ex As Exception
            ' The full exception text is kept for FB_ErrorText and also printed through DEBUG.
            p_ErrorString = ex.ToString
            DEBUG.DPrint(p_ErrorString)
        End Try
' Every early exit lands here. No return value is ever assigned, so FB_Execute returns 0 on all
' paths.
Exit_FB:
        '**** kommt hinter Exit Function ****
    End Function


    ' Zählt Millisekunden (optional)
    Private Sub InitMilliSeconds()
        ' A Static local in an instance method is kept per instance, so the calibration runs once
        ' per instance.
        Static Done As Boolean

        If Done = True Then Exit Sub
        Done = True

        ' Calibration runs only on WinCE. On other platforms the offset stays 0, and GetNow does
        ' not call Milliseconds there.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' .NET CF trickst so hart, dass wir uns Gedanken machen
            ' müssen, warum wird immer (!) die selbe Uhrzeit (f-f-fast) ausgegeben.
            Dim LastSecond As Integer = 0
            Dim ActualSecond As Integer = 0

            ' Wir warten bis zum Sekundenwechsel!
            LastSecond = Now.Second
            ActualSecond = LastSecond
            ' The loop busy-waits for the seconds value to change, so the offset taken next marks
            ' a second boundary in tick terms.
            Do Until ActualSecond <> LastSecond
                ActualSecond = Now.Second
            Loop
            ' Environment.TickCount turns negative after it wraps, and Mod keeps that sign. Adding
            ' 1000 maps, for example, -250 to 750.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If

        End If
    End Sub

    ' Gibt (bereinigte) Millisekunden zurück
    Private Function Milliseconds() As Integer
        Dim i As Integer
        Dim Ticks As Integer

        ' The same sign correction as in InitMilliSeconds keeps Ticks in 0 to 999 before the
        ' offset is subtracted.
        Ticks = Environment.TickCount Mod 1000
        If Ticks < 0 Then Ticks = Ticks + 1000

        ' The difference is wrapped into 0 to 999. Example: offset 300 and ticks 250 give 1000
        ' + 250 - 300 = 950. Equal values give 0.
        If Ticks >= MilliSeconds_offset Then
            i = Ticks - MilliSeconds_offset
        Else
            i = 1000 + Ticks - MilliSeconds_offset
        End If
        If i < 0 Then i = 0
        If i > 999 Then i = 999

        Milliseconds = i
    End Function


    Public Function GetNow() As Date

        ' In this class GetNow feeds only the restart delay. The calendar fields in FB_Execute
        ' read DateAndTime.Now directly.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim dt As Date
            ' NET CF hat kein Plan, deswegen müssen wir ihm helfen.
            ' Auch in der Hoffnung, dass später nicht noch die Zeitzone falsch-einstellig ist.
            InitMilliSeconds()
            dt = Date.Now
            dt = dt.AddMilliseconds(Milliseconds)
            Return dt
        Else
            Return Date.Now
        End If

    End Function

    ''' <summary>
    ''' Returns the low two bytes of the Integer as a signed Int16, with BitConverter in machine
    ''' byte order. On a little-endian machine 70000 gives 4464 and 40000 gives -25536.
    ''' </summary>
    Private Function LowWord(ByVal s As Integer) As Int16

        Try
            Dim bytes(3) As Byte
            bytes = BitConverter.GetBytes(s)

            LowWord = BitConverter.ToInt16(bytes, 0)
        Catch
        End Try

    End Function
    ''' <summary>
    ''' Returns bytes 2 and 3 as a signed Int16. On a little-endian machine 70000 gives 1, 40000
    ''' gives 0 and -1 gives -1.
    ''' </summary>
    Private Function HighWord(ByVal s As Integer) As Int16

        Try
            Dim bytes(3) As Byte
            bytes = BitConverter.GetBytes(s)

            HighWord = BitConverter.ToInt16(bytes, 2)
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Splits s into both halves in one call, with the same results as LowWord and HighWord, and
    ''' returns them through w1 and w2.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Int16, ByRef w2 As Int16)

        Try
            Dim bytes(3) As Byte
            bytes = BitConverter.GetBytes(s)

            w1 = BitConverter.ToInt16(bytes, 0)
            w2 = BitConverter.ToInt16(bytes, 2)

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Reverses the split: (-25536, 0) gives 40000 and (4464, 1) gives 70000. The arguments must
    ''' lie in the Int16 range, which the values stored by LowWord and HighWord do.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Int16, ByVal w2 As Int16) As Integer

        Dim bytesl1 As Byte()
        Dim bytesl2 As Byte()
        Dim bytes(3) As Byte

        bytesl1 = BitConverter.GetBytes(w1)
        bytesl2 = BitConverter.GetBytes(w2)
        bytesl1.CopyTo(bytes, 0)
        bytesl2.CopyTo(bytes, 2)

        s = BitConverter.ToInt32(bytes, 0)
        Return s

    End Function
    ''' <summary>
    ''' Puts the two halves into four bytes the same way, but reads them as a Single bit pattern
    ''' rather than an integer.
    ''' </summary>
    Private Function Int16ToReal(ByRef s As Single, ByVal w1 As Int16, ByVal w2 As Int16) As Single

        Dim bytesl1 As Byte()
        Dim bytesl2 As Byte()
        Dim bytes(3) As Byte

        bytesl1 = BitConverter.GetBytes(w1)
        bytesl2 = BitConverter.GetBytes(w2)

        bytesl1.CopyTo(bytes, 0)
        bytesl2.CopyTo(bytes, 2)

        s = BitConverter.ToSingle(bytes, 0)
        Return s

    End Function

    ''' <summary>
    ''' Gets the weekday, week of year and quarter from DatePart with Monday as the first day. The
    ''' weekday therefore runs from 1 for Monday to 7 for Sunday, which differs from the DayOfWeek
    ''' numbering used by aktTagInWoche.
    ''' </summary>
    Private Sub AktuelleKalWocheQuartal(ByRef WoTag As Integer, ByRef KalWo As Integer, ByRef Quartal As Integer)

        Dim Jetzt As Date
        Jetzt = DateAndTime.Now

        WoTag = CShort(DateAndTime.DatePart(DateInterval.Weekday, Jetzt, Microsoft.VisualBasic.FirstDayOfWeek.Monday))
        KalWo = CShort(DateAndTime.DatePart(DateInterval.WeekOfYear, Jetzt, Microsoft.VisualBasic.FirstDayOfWeek.Monday))
        Quartal = CShort(DateAndTime.DatePart(DateInterval.Quarter, Jetzt, Microsoft.VisualBasic.FirstDayOfWeek.Monday))

    End Sub

    ''' <summary>
    ''' The values index the Categories array, for example management_ratios = 6 gives
    ''' "management_ratios".
    ''' </summary>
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
    ''' FB_ConditionMust reports FB_Sekuendlich from this list.
    ''' </summary>
    Private Enum Conditions As Integer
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

#End Region

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        ' This overload ignores its arguments and reports Result.eNothing. All the work is done in
        ' the parameterless FB_Execute.
        Return Result.eNothing

    End Function

#Region "Eigenschaften des FB werden mit Zugriff über CALROZO ausgewertet"

    ''' <summary>
    ''' Gibt den Hersteller des FBs an
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            FB_Vendor = "M.Muster"

        End Get

    End Property

    ''' <summary>
    ''' Gibt den Copyright des FBs an
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2019 Beispiel GmbH, www.vendor.example"

        End Get

    End Property

    ''' <summary>
    ''' Gibt die Versionsbezeichung des FBs an
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            FB_Version = m_Version
        End Get

    End Property

    ''' <summary>
    ''' Gibt das Erstellungsdatum des FBs an
    ''' </summary>
    ''' <returns>String</returns>
    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2019.11.15"
        End Get

    End Property

    ''' <summary>
    ''' Gibt einen Fehlerstatus zurück, wenn die Lizenz des FBs nicht mehr gültig ist .
    ''' </summary>
    ''' <returns>Integer</returns>
    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            FB_IsLicensed = Result.LicOK

        End Get

    End Property

    ''' <summary>
    ''' Gibt den CRC-Wert falls eintegriert an.
    ''' </summary>
    ''' <param name="t">String</param>
    ''' <returns>String</returns>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        ' The value is the rounded square root of the sum of character codes. "AB" gives 65 + 66 =
        ' 131, its root is about 11.45, and the result is "11".
        If t.Length = 0 Then Return ""
        Dim _asc As Integer = 0
        For kk As Integer = 0 To t.Length - 1
            _asc = _asc + Asc(t.Substring(kk, 1))
        Next
        _asc = CInt(Math.Sqrt(_asc))
        Return _asc.ToString
    End Function

    ''' <summary>
    ''' Gibt die Rechenzeit des FBs an .
    ''' </summary>
    ''' <returns>Long</returns>
    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            'Benötigte Rechenzeit
            FB_RunningTime = m_FB_RunningTime
        End Get

    End Property

#End Region

#Region "Eigenschaften der Parameterliste"

    ''' <summary>
    ''' Gibt den Signaltyp des Eingangsparameters über dem Index an
    ''' </summary>
    ''' <param name="Index">Integer</param>
    ''' <returns>String</returns>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Only the value input (index 0) is typed DINT; every other index, including unknown
            ' ones, reports BIT.
            Select Case Index
                Case 0
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Gibt zurück ob der Parameter optional beschaltet werden muss
    ''' </summary>
    ''' <param name="Index">Integer</param>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Only the value input is mandatory. The four control inputs are optional, and
            ' FB_Execute checks Anzahl or Konstante before using each of them.
            Select Case Index
                Case 0
                    Return eOPTIONAL.eFalse
                Case Else
                    Return eOPTIONAL.eTrue
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Gibt die Variablenbeschreibung des Eingangsparameters über dem Index an
    ''' </summary>
    ''' <param name="Index">Integer</param>
    ''' <returns>String</returns>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get

            Select Case Index
                ' Index -1 is not a parameter; it returns the category name, here
                ' management_ratios.
                Case -1
                    Return Categories(CategorieType.management_ratios)
                Case 0
                    Return "Value"
                Case 1
                    Return "Reset"
                Case 2
                    Return "No Negative Values"
                Case 3
                    Return "No Day Reset"
                Case 4
                    Return "Complete Reset"
                Case Else
                    Return ""
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Gibt die Größe der Eingangsparameterliste zurück
    ''' </summary>
    ''' <returns>Integer</returns>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get

            IN_Parameter_Length = m_IN_Parameter_Length

        End Get

    End Property

    ''' <summary>
    ''' Gibt den Signaltyp des Ausgangsparameters über dem Index an
    ''' </summary>
    ''' <param name="Index">Integer</param>
    ''' <returns>String</returns>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get

            ' Indexes 0 and 8 to 11 are arrays; all other indexes, including unknown ones, report
            ' BIT.
            Select Case Index
                Case 0, 8, 9, 10, 11
                    Return "Array of INT"
                Case 1, 2, 3, 4, 5, 6, 7
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Gibt die Variablenbeschreibung des Ausgangsparameters über dem Index an
    ''' </summary>
    ''' <param name="Index">Integer</param>
    ''' <returns>String</returns>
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
                Case Else : Return " "
            End Select
        End Get

    End Property

    ''' <summary>
    ''' Gibt zurück ob der Parameter optional beschaltet werden muss
    ''' </summary>
    ''' <param name="Index">Integer</param>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Only the statistics array is mandatory. Each done bit and history array is used only
            ' when FB_Execute finds it wired.
            Select Case Index
                Case 0
                    Return eOPTIONAL.eFalse
                Case Else
                    Return eOPTIONAL.eTrue
            End Select

        End Get

    End Property

    ''' <summary>
    ''' Gibt die Größe der Ausgangsparameterliste zurück
    ''' </summary>
    ''' <returns>Integer</returns>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get

            Out_Parameter_Length = m_Out_Parameter_Length

        End Get

    End Property


#End Region


#End Region

#Region "Zugriff auf den FB über CALROZO"

    ''' <summary>
    ''' Gibt die ausgewählte Bedingungsnummer( Zyklisch/ CALLARO / Sekündlich ….)   zurück und kann auch gesetzt werden
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' FB wird nur für bestimmte Bedingung ausgeführt
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' Requests the per-second condition, which fits the seconds gate in FB_Execute that
            ' allows at most one array write per second.
            FB_ConditionMust = Conditions.FB_Sekuendlich
        End Get
    End Property

    ''' <summary>
    ''' Gibt oder setzt die ID der gewählten Sprache für den FB
    ''' </summary>
    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Gibt die Beschreibung des FB bezogen auf die ausgewählte Sprache aus.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language 0 gives the German text and every other ID the English one.
            Select Case m_LanguageID
                Case 0
                    Return "Tages Summen - Array"
                Case 1
                    Return "day sum array"
                Case Else
                    Return "day sum array"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Gibt oder Setzt den Namen des FBs
    ''' </summary>
    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Gibt oder Setzt die Blocknummer des FBs.Bblock ist wichtig für Mehrfach-Instanz 
    ''' </summary>
    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Gibt oder setzt die definierte Timeout Zeit in MS für den Funktionsblock 
    ''' </summary>
    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            FB_Timeout = m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' FB ist für Bedienpanel ausführbar?
    ''' </summary>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            FB_Available_in_CE = True
        End Get

    End Property

    ''' <summary>
    ''' FB ist für WIN32 (ESC / SCADA) ausführbar?
    ''' </summary>
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            FB_Available_in_Win32 = True
        End Get

    End Property

    ''' <summary>
    ''' Gibt es einen 64 Bit Zugriff? 
    ''' </summary>
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            FB_64BitNeeded = False
        End Get

    End Property

    ''' <summary>
    ''' Gibt einen GUI vom FB zurück
    ''' </summary>
    Public ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            FB_GUI = False
        End Get

    End Property

    ''' <summary>
    ''' Adresse des Vorgeladenen Formularen zugriff auf FB Formular 
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
#End Region

#Region "Zugriff Systemeigenschaften von VA"

    Public Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            ' Every array, bit and word access in FB_Init and FB_Execute goes through this object,
            ' so it must be set before FB_Init.
            VDF = m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            ' FB_Execute calls KW() on this object on every call to get the current week number.
            CALROZO = m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            ' FB_Execute prints error texts through this object.
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            VISAMVB = m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

    ''' <summary>
    ''' Element offsets inside the statistics array. Each 32-bit sum takes two elements, low half
    ''' first and high half second, while the timestamps and derived values take one element each.
    ''' </summary>
    Private Enum ArDef

        ''' <summary>
        ''' Each period has a group of three pairs: the running sum, the last closed sum and the one
        ''' before it. Rollovers shift values from the running sum to the last and from the last to
        ''' the one before.
        ''' </summary>
        AktSumMinuten = 0
        LetzteMinute = 2
        VorletzteMinute = 4

        AktSumStunden = 6
        LetzteStunde = 8
        VorletzteStunde = 10

        AktSumTag = 12
        LetzterTag = 14
        VorletzterTag = 16

        AktSumWoche = 18
        LetzteWoche = 20
        VorletzteWoche = 22

        AktSumMonat = 24
        LetzterMonat = 26
        VorLetzterMonat = 28

        AktSumQuartal = 30
        LetztesQuartal = 32
        VorLetztesQuartal = 34

        AktSumJahr = 36
        LetztesJahr = 38
        VorletztesJahr = 40

        ''' <summary>
        ''' BCKWert holds the baseline reading, DiffBCKWert the lifetime total of increases, and
        ''' AktuellDiff the last increase.
        ''' </summary>
        BCKWert = 42
        DiffBCKWert = 44
        AktuellDiff = 46

        ''' <summary>
        ''' The period stamps are single elements from 49 to 57, compared with the current calendar
        ''' fields to trigger the rollovers.
        ''' </summary>
        Timestamp_TagInWoche = 49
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

        ''' <summary>
        ''' Twelve pairs from 80 to 103, addressed as Monat_01 + (month - 1) * 2 and cleared on a
        ''' year rollover.
        ''' </summary>
        Monat_01 = 80
        Monat_02 = 82
        Monat_03 = 84
        Monat_04 = 86
        Monat_05 = 88
        Monat_06 = 90
        Monat_07 = 92
        Monat_08 = 94
        Monat_09 = 96
        Monat_10 = 98
        Monat_11 = 100
        Monat_12 = 102

        ''' <summary>
        ''' Woche_01 to Woche_04 hold the last four closed week sums, newest first.
        ''' </summary>
        Woche_01 = 120
        Woche_02 = 122
        Woche_03 = 124
        Woche_04 = 126
        Woche_05 = 128

        ''' <summary>
        ''' Day-of-month pairs are addressed as Monat_Tag_01 + (day - 1) * 2. The month rollover
        ''' clears 31 pairs covering elements 130 to 191.
        ''' </summary>
        Monat_Tag_01 = 130
        Monat_Tag_31 = 192

        ''' <summary>
        ''' Hour pairs are addressed as Stunde_01 + hour * 2, so hours 0 to 23 use elements 200 to
        ''' 247.
        ''' </summary>
        Stunde_01 = 200
        Stunde_25 = 248

        ''' <summary>
        ''' Weekday pairs are addressed as Tag_01 + DayOfWeek * 2, with Sunday at 250 and Saturday
        ''' at 262 and 263, the last elements the size check requires.
        ''' </summary>
        Tag_01 = 250
        Tag_02 = 252
        Tag_03 = 254
        Tag_04 = 256
        Tag_05 = 258
        Tag_06 = 260
        Tag_07 = 262

    End Enum

#End Region

End Class
