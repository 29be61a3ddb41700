' Implements the IFB contract for a function block that keeps eight 32-bit counter readings as
' pairs of 16-bit items inside an INT array output, and rewrites them on request. VDF must be
' assigned before FB_Init runs. FB_Init copies the parameter descriptors into m_IN and m_Out and
' reads configuration words that decide whether FB_Execute first waits for a status word. Each
' FB_Execute call does one pass that polls two trigger bits. One trigger shifts the counters
' mapped to inputs 1 to 8 by the difference between an old and a new count; the other copies eight
' input values into the array and sets done, inverse and error bits. The remaining members
' describe parameters, category and metadata, and GetNow with its helpers gives a
' millisecond-adjusted clock on Windows CE.
Imports System.Math
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    'Enumeration für die Kategorien
    Private Enum CategorieType
        ''' <summary>
        ''' Values run from 0 to 9 in the same order as the Categories array, so an enum value used
        ''' as an index yields its own name.
        ''' </summary>
        none = 0
        logic
        data_management
        math_functions
        converter
        impulse_signal_gen
        management_ratios
        timer
        controlling
        handling_input_ass
    End Enum
    'Enumeration für die Zeitbedingungen
    Private Enum Conditions
        ''' <summary>
        ''' Within the class, this numbering matters only through FB_ConditionMust, whose 2 equals
        ''' FB_VDF_BEDINGUNG.
        ''' </summary>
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

    'Property setzt den Fehlertext { fb_reviseCounter }
    Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            ' Returns the same field that FB_Execute's Catch fills with the full exception text,
            ' so it holds the last failure until the setter or a later failure replaces it.
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    'Implementierungen der erforderlichen Member
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    Private m_Timeout As Integer = 1000 'vorgabe Timeout in ms
    Private m_Modus As Integer = 0      'brauchen wir eigentlich nicht
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer



    'Eigene Deklarationen

    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' Both tables have 256 slots, indexed 0 to 255. FB_Init copies the caller's arrays into them
    ''' element by element, so a caller array longer than 256 throws IndexOutOfRangeException out of
    ''' FB_Init. FB_Execute uses m_IN 1 to 12 and m_Out 1 to 4.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    'Deklaration des Namens des FBs
    Private m_Name As String = "CALLARO FB CounterRevise"

    'Deklaration der Anzahl IN/Out-Parameter an dieser Stelle
    Private m_IN_Parameter_Length As Integer = 12
    ''' <summary>
    ''' These are the counts that IN_Parameter_Length and Out_Parameter_Length report: 12 inputs and
    ''' 4 outputs.
    ''' </summary>
    Private m_Out_Parameter_Length As Integer = 4
    Private aktAbrJahr As Int16                'aktueller Abrechnungs Jahr
    Private aktJahr As Int16                'aktueller Jahr
    Private aktMonat As Int16               'aktueller Monat
    Private aktWoche As Int16               'aktuelle Woche
    Private aktTag As Int16                 'aktueller Tag
    Private aktMTag As Int16                'aktueller Monats Tag
    Private aktStd As Int16                 'Wieviele Stunden haben wir ?
    Private aktMinu As Int16                'Wieviele Minuten haben wir ?
    Private aktKaWo As Int16                'aktuelle Kalender Woche
    Private aktQuartal As Int16             'aktuelles Quartal
    Private lebAbrJahr As Int16                'aktueller Abrechnungs Jahr
    Private lebJahr As Int16                'letztes Jahr
    Private lebQuartal As Int16             'letzter Quartal
    Private lebMonat As Int16               'letzter Monat
    Private lebKaWo As Int16                'letzte Kalender Woche
    Private lebTag As Int16                 'letzter Tag
    Private lebStd As Int16                 'Wieviele Stunden haben wir letzte h ?
    Private lebMinu As Int16                'letztes Minute
    Private aktZaeWert As Int32
    Private InitZaeWert As Int32
    Private ZwWert As Int32
    ''' <summary>
    ''' Scratch space for one counter's two 16-bit halves. Both branches of FB_Execute overwrite
    ''' them for each counter before using them.
    ''' </summary>
    Private hWort As Int16
    Private lWort As Int16
    Private ZStand_vor_AbrJahr As Integer
    Private ZStand_vor_Jahr As Integer      'gemocht wird ein Startzaehlerstand
    Private ZStand_vor_Monat As Integer     'am Jahresanfang berechnet.
    Private ZStand_vor_Woche As Integer
    Private ZStand_vor_Tag As Integer
    Private ZStand_vor_Quart As Integer
    Private ZStand_vor_Std As Integer
    Private ZStand_vor_Minu As Integer
    Private ZStand_bei_RT_Start As Integer  ' ist der Zaehlerstand in Int32 bei Runtimestart
    Private Neustart_Verz As Boolean
    Private StartTime As Date
    Private DisAutoReset As Boolean = False
    Private CALROZOHochlaufFertig As Boolean = False
    Private VOKVERS_OK As Boolean = False
    Private asTag As Int16
    Private asMonat As Int16
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    'eigene Deklarationen
    Private Arraygroesse As Integer
    ''' <summary>
    ''' Latches the revise trigger. It is set when input 9's bit reads 1 and is cleared at the end
    ''' of the same pass, so it carries into the next call only if an exception interrupts the pass.
    ''' </summary>
    Private Revise_Eing As Boolean = False
    Private EingangNR As Integer = 0
    Private AusgangNR As Integer = 0
    ''' <summary>
    ''' Has eleven slots, but only 1 to 8 are used, one per counter, so index k matches m_IN(k) and
    ''' counter k in the array.
    ''' </summary>
    Private LeseWert(10) As Integer
    Private AktZStand As Integer = 0
    ''' <summary>
    ''' Set to True whenever a counter source is found. Nothing in the class sets it back to False,
    ''' so it stays True for all later calls after the first find.
    ''' </summary>
    Private EingVorhanden As Boolean = False
    Private Ix As Integer
    Private Fehler As Boolean = False
    Private AlterZaehlerstand As Integer = 0
    Private NeuerZaehlerstand As Integer = 0
    Private ZaehlerDiff As Integer = 0
    Private Categories As String() = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}


#Region "Startup-Shutdown"

    ''' <summary>
    ''' Does nothing. All state comes from the field initialisers and from FB_Init.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' The getter has no Return, so it yields 0, and the setter discards its value.
    ''' </summary>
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
    ''' Calls VDF, so VDF must be set before this runs. The copy loops take every element of IN_P
    ''' and Out_P, so the slot numbers in m_IN and m_Out match the caller's arrays exactly.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct,
     ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        Dim _configGR As Integer
        Dim _configPV As Integer
        Dim _configGR1 As Integer
        Dim _configPV2 As Integer
        Dim _configGR3 As Integer
        Dim _configPV4 As Integer


        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' Berechnung des Starttimers für die Verzögerungszeit aktivieren
        Neustart_Verz = True  ' Verzögerung ist aktiv
        ' On Windows CE, this first GetNow call also runs the calibration in InitMilliSeconds,
        ' which blocks for up to about a second.
        StartTime = GetNow()
        StartTime = StartTime.AddMilliseconds(5000)



        'Prüfen ob die Zaehlerdll (CALROZO) benötigt wird
        _configGR = VDF.ReadInt(999, 991)
        ' Together with the read above, six words are fetched from group 999, items 991 to 996.
        ' Only the first four of them take part in the tests below.
        _configPV = VDF.ReadInt(999, 992)
        _configGR1 = VDF.ReadInt(999, 993)
        _configPV2 = VDF.ReadInt(999, 994)
        _configGR3 = VDF.ReadInt(999, 995)
        _configPV4 = VDF.ReadInt(999, 996)
        'Es ist die zweite CALROZOVersion für FB-Counter
        If _configGR >= 11 And _configPV2 > 4 Then
            VOKVERS_OK = True
        End If

        If _configGR >= 11 And _configPV > 0 Then
            VOKVERS_OK = True
        End If

        If _configGR >= 11 And _configGR1 > 0 Then
            VOKVERS_OK = True
        End If

    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ''' <summary>
    ''' Has no body, so it returns 0.
    ''' </summary>
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset


    End Function

    ''' <summary>
    ''' Does one pass per call and returns 0 on every path, because no return value is assigned. Any
    ''' exception is caught, its text is stored for FB_ErrorText, and the rest of that pass is
    ''' skipped.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try
            ' When FB_Init enabled the wait, every pass before the status word at group 999, item
            ' 988 turns nonzero only polls that word. That includes the pass on which it turns
            ' nonzero. Without that configuration, the wait is skipped entirely.
            If VOKVERS_OK Then
                If CALROZOHochlaufFertig = False Then

                    Dim CALROZO_Status As Object = VDF.ReadInt(999, 988)     'so soll es sein.
                    ' CALROZO_Status holds the Integer that was read, and And with True (-1 as a
                    ' number) keeps every bit. Any nonzero status therefore ends the startup wait.
                    If (CALROZO_Status And True) Then CALROZOHochlaufFertig = True

                    ' Jumps out of the Try block to the label after End Try, so neither trigger is
                    ' looked at on a waiting pass.
                    GoTo HOCHLAUFABSCHLUSZ
                End If
            End If

            'Check ob ein Revise ausgelöst wurde
            EingangNR = 12
            ' Input 12 is the recalculation trigger. Its descriptor must have Anzahl above 0, and
            ' the bit at its Offset must read 1.
            If m_IN(EingangNR).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1) = 1 Then
                    'Array einlesen und gegebenenfalls setzen
                    Arraygroesse = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV)
                    ' Counter k (1 to 8) is stored as two items, at 59+2(k-1) and 60+2(k-1). So
                    ' counter 1 uses 59 and 60, and counter 8 uses 73 and 74. If this length check
                    ' fails, the trigger bit stays set and is seen again on the next pass.
                    If Arraygroesse >= 74 Then
                        'Wert alt und neu einlesen
                        EingangNR = 10
                        ' The old count comes from a non-empty constant first, else from a DINT
                        ' read when Anzahl is above 31. With neither, the field keeps its value
                        ' from an earlier pass. A constant that is not numeric, or that exceeds
                        ' the Integer range, throws and ends the pass in the Catch.
                        If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then
                            AlterZaehlerstand = CLng(m_IN(EingangNR).Konstante)
                        ElseIf m_IN(EingangNR).Anzahl > 31 Then
                            AlterZaehlerstand = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                        End If
                        EingangNR = 11
                        If Not (m_IN(EingangNR).Konstante Is Nothing) AndAlso m_IN(EingangNR).Konstante.Length > 0 Then
                            NeuerZaehlerstand = CLng(m_IN(EingangNR).Konstante)
                        ElseIf m_IN(EingangNR).Anzahl > 31 Then
                            NeuerZaehlerstand = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                        End If
                        ' The difference is positive when the count went down. For example, old
                        ' 1500 and new 200 give 1300, and a stored counter of 5000 then becomes
                        ' 3700 below.
                        ZaehlerDiff = AlterZaehlerstand - NeuerZaehlerstand
                        ' DEBUG must be set here. If it is Nothing, the Catch records the
                        ' exception and the trigger bit is not cleared.
                        DEBUG.DPrint(" ALT-Stand: " & AlterZaehlerstand.ToString & "  Neu = " & NeuerZaehlerstand & " Diff:" & ZaehlerDiff.ToString())
                        For Ix = 1 To 8
                            hWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 59 + (Ix - 1) * 2)
                            lWort = VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 60 + (Ix - 1) * 2)
                            ' Rebuilds the 32-bit value from the stored pair, then shifts it by
                            ' the difference. The result goes only to input k's own DINT mapping,
                            ' and only when Anzahl is above 31. The array itself is not rewritten
                            ' in this branch.
                            AktZStand = Int16ToInt32(AktZStand, hWort, lWort)
                            DEBUG.DPrint("Aktuell =" & AktZStand.ToString())
                            AktZStand = AktZStand - ZaehlerDiff
                            If m_IN(Ix).Anzahl > 31 Then
                                VDF.WriteDint(m_IN(Ix).GR, m_IN(Ix).PV, AktZStand, 0)
                                EingVorhanden = True
                            End If
                        Next
                        EingangNR = 12
                        ' The trigger is cleared only after all eight counters are handled. An
                        ' interrupted pass therefore repeats the whole shift, and because every
                        ' value is computed from the unchanged array, the repeat writes the same
                        ' results.
                        VDF.WriteBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1, 0, 0) '  Revcount - Eingang rücksetzen
                    End If
                End If
            End If
            'watch ob Bool am Revise-Eingang gesetzt ist
            EingangNR = 9
            ' Input 9 is the revise trigger. A 1 bit is latched into Revise_Eing and cleared at
            ' once, so one request leads to one attempt even if that attempt fails.
            If m_IN(EingangNR).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1) = 1 Then
                    Revise_Eing = True
                    VDF.WriteBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1, 0, 0) '   Revise - Eingang rücksetzen
                End If

            End If

            'Aktuellen Zählerstand aus Array setzen
            If Revise_Eing Then
                Fehler = False
                ' Fehler is reset here and becomes True only in the Else branch below, when the
                ' array is shorter than 74 items.
                Arraygroesse = VDF.Array_Length(m_Out(1).GR, m_Out(1).PV)
                If Arraygroesse >= 74 Then
                    ' Each counter takes a non-empty constant first, else a DINT read when Anzahl
                    ' is above 31, else the pair already stored in the array.
                    For Ix = 1 To 8
                        If Not (m_IN(Ix).Konstante Is Nothing) AndAlso m_IN(Ix).Konstante.Length > 0 Then
                            ' An input with neither a constant nor a mapping takes the pair that the
                            ' array already holds, so its counter is written back unchanged.
                            LeseWert(Ix) = CLng(m_IN(Ix).Konstante)
                            EingVorhanden = True
                        ElseIf m_IN(Ix).Anzahl > 31 Then
                            LeseWert(Ix) = VDF.ReadDint(m_IN(Ix).GR, m_IN(Ix).PV)
                            EingVorhanden = True
                        Else
                            Int16ToInt32(LeseWert(Ix), VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 59 + (Ix - 1) * 2), VDF.ReadArrayItem(m_Out(1).GR, m_Out(1).PV, 60 + (Ix - 1) * 2))
                        End If
                        ' Exits at the first counter for which no source has been found in this or
                        ' any earlier call, and the write below is then skipped. Once
                        ' EingVorhanden is True, all eight iterations run.
                        If Not EingVorhanden Then Exit For
                    Next
                    'Aktuelle Zählerstand auf das Array-Feld schreiben
                    If EingVorhanden And Not Fehler Then
                        For Ix = 1 To 8
                            ' On a little-endian machine, 70000 splits into hWort 4464 and lWort
                            ' 1, because hWort takes the first two bytes that BitConverter
                            ' produces.
                            Int32ToInt16(LeseWert(Ix), hWort, lWort)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 59 + (Ix - 1) * 2, hWort)
                            VDF.WriteArrayItem(m_Out(1).GR, m_Out(1).PV, 60 + (Ix - 1) * 2, lWort)
                        Next
                        'Setzen der Ausgänge
                        If m_Out(2).Anzahl = 1 Then
                            ' OK-Ausgang setzen
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If
                        If m_Out(3).Anzahl = 1 Then
                            ' Invers-Ausgang setzen
                            VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                        End If
                    End If
                Else
                    Fehler = True
                End If
                'Fehlerausggang setzen
                Revise_Eing = False
                ' The error bit is written on every revise pass: 1 after a too-short array, and 0
                ' otherwise. That includes a pass that found no source and wrote nothing.
                If Fehler Then
                    'Prozess wurde mit behafteten Daten abgeschlossen, der Log wird nicht weitergeführt.
                    If m_Out(4).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0) ' Errorflag setzen,
                    End If
                Else
                    If m_Out(4).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0) ' Errorflag rücksetzen,
                    End If
                End If
            End If

        Catch ex As Exception
            'Fehlertext setzen
            p_ErrorString = ex.ToString
        End Try
' Target of the startup-wait jump. Every normal pass and every caught pass also ends here.
HOCHLAUFABSCHLUSZ:
        'fparameter Programmablaufsteuerung

    End Function
    ''' <summary>
    ''' Holds the tick remainder (0 to 999) seen just as the wall-clock second changed. It stays 0
    ''' on other platforms.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    'Muß einmal beim programmstart aufgerufen werden !
    Private Sub InitMilliSeconds()
        ' A Static local in an instance method is kept per instance, so each instance calibrates
        ' once. The loop below spins until Now.Second changes, which takes up to about a second.
        Static initDone As Boolean
        If initDone Then Exit Sub

        initDone = True

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim sec As Integer = 0
            Dim actual As Integer = 0

            sec = Now.Second
            actual = sec

            While actual = sec
                actual = Now.Second
            End While

            MilliSeconds_offset = Environment.TickCount Mod 1000
            ' TickCount turns negative after about 24.9 days of uptime, and Mod then yields a
            ' negative remainder, hence 1000 is added.
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
        End If
    End Sub
    Private Function Milliseconds() As Integer

        ' Mod keeps the sign of TickCount, so a negative count gives a remainder from -999 to 0,
        ' which the next line moves into 0 to 999.
        Dim millis As Integer = Environment.TickCount Mod 1000

        If millis < 0 Then millis += 1000

        ' For example, offset 300 with tick remainder 750 gives 450, and remainder 100 gives 800.
        ' Equal remainders give 0.
        If millis >= MilliSeconds_offset Then
            Milliseconds = millis - MilliSeconds_offset
        Else
            Milliseconds = 1000 + millis - MilliSeconds_offset
        End If

        If Milliseconds < 0 Then
            Milliseconds = 0
        End If

        If Milliseconds > 999 Then
            Milliseconds = 999
        End If
    End Function

    'Achtung, GetNow zum Problem taugl. gemacht.
    Public Function GetNow() As Date
        ' On Windows CE, adds the milliseconds elapsed since the calibrated second boundary to
        ' DateTime.Now. Elsewhere it returns Now unchanged.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim dt As Date = System.DateTime.Now
            dt = dt.AddMilliseconds(Milliseconds())
            Return dt
        Else
            Return Now
        End If
    End Function
    ''' <summary>
    ''' Splits s into the first two and the last two bytes of BitConverter.GetBytes, in machine byte
    ''' order. Int16ToInt32 reverses this exactly, so a value round-trips through an array pair. The
    ''' empty Catch leaves w1 and w2 unchanged on error.
    ''' </summary>
    Private Sub Int32ToInt16(s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim b As Byte() = New Byte(3) {}

            b = BitConverter.GetBytes(s)

            w1 = BitConverter.ToInt16(b, 0)
            w2 = BitConverter.ToInt16(b, 2)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Puts w1's bytes in the first half and w2's bytes in the second, and assigns the result to
    ''' both s and the return value, so callers can use either. On a little-endian machine, w1 4464
    ''' and w2 1 give 70000, and w1 -1 and w2 -1 give -1.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, w1 As Short, w2 As Short) As Integer
        Dim b1 As Byte() = BitConverter.GetBytes(w1)
        Dim b2 As Byte() = BitConverter.GetBytes(w2)
        Dim b As Byte() = New Byte(3) {}

        b1.CopyTo(b, 0)
        b2.CopyTo(b, 2)

        s = BitConverter.ToInt32(b, 0)

        Return s
    End Function

    ''' <summary>
    ''' Has an empty body and returns 0. All the work happens in the parameterless FB_Execute.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct,
       ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function

    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Example Automation GmbH, www.automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.08.17"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the Asc codes of all characters and returns the square root, rounded to an Integer, as
    ''' text. For "AB", 65+66=131 and √131≈11.45, stored as 11; "abc" sums to 294 and gives 17. An
    ''' empty string returns an empty string, and Nothing throws at t.Length.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If t.Length = 0 Then Return ""

        Dim crc As Integer
        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next

        crc = System.Math.Sqrt(crc)

        Return crc.ToString()
    End Function
#End Region

    Public ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

#Region "INPUT OUTPUT PARAMETER"

    ''' <summary>
    ''' Indices 0 to 7, 9 and 10 are DINT; 8 and 11 are BIT; any other index falls to BIT.
    ''' FB_Execute reads bits from m_IN(9) and m_IN(12) and DINTs from the other slots, which
    ''' matches these types at one index lower.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1
                    Return "DINT"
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
                    Return "DINT"
                Case 10
                    Return "DINT"
                Case 11
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 2 for indices 0 to 8, and 0 for 9 and above, including indices beyond the twelve
    ''' declared inputs.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 2
                Case 4
                    Return 2
                Case 5
                    Return 2
                Case 6
                    Return 2
                Case 7
                    Return 2
                Case 8
                    Return 2
                Case 9
                    Return 0
                Case 10
                    Return 0
                Case 11
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 gives the category rather than an input. CategorieType.management_ratios is 6, and
    ''' Categories(6) is "management_ratios".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.management_ratios)
                    'Beschreibung für die die einzelnen Eingänge
                Case 0
                    Return "last mi count"
                Case 1
                    Return "last h count"
                Case 2
                    Return "last d count"
                Case 3
                    Return "last w count"
                Case 4
                    Return "last mo count"
                Case 5
                    Return "last q count"
                Case 6
                    Return "last j count"
                Case 7
                    Return "last as count"
                Case 8
                    Return "revise"
                Case 9
                    Return "old count"
                Case 10
                    Return "new count"
                Case 11
                    Return "culculate"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Only index 0 is the INT array. Every other index, declared or not, reports BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "Array of INT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "BIT"
                Case 4
                    Return "BIT"
                Case 5
                    Return "BIT"
                Case 6
                    Return "BIT"
                Case 7
                    Return "BIT"
                Case 8
                    Return "BIT"
                Case 9
                    Return "BIT"
                Case 10
                    Return "BIT"
                Case 11
                    Return "BIT"
                Case 12
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            'Ausgiebige Beschreibung der Ausgänge
            Select Case Index
                Case 0
                    Return "Stats"
                Case 1
                    Return "done"
                Case 2
                    Return "neg. done"
                Case 3
                    Return "error"
                Case Else
                    Return " "
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 2 for the array at index 0, and 0 for every other index.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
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
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case 6
                    Return 0
                Case 7
                    Return 0
                Case 8
                    Return 0
                Case 9
                    Return 0
                Case 10
                    Return 0
                Case 11
                    Return 0
                Case 12
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

#End Region

    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' The value 2 equals Conditions.FB_VDF_BEDINGUNG.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return 2
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' LanguageID 0 selects the German text; 1 and every other value select English.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Zählerstände ersetzen"
                Case 1
                    Return "Revise counter"
                Case Else
                    Return "Revise Counter"
            End Select
        End Get
    End Property

    Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Private m_MainForm As Object
    ''' <summary>
    ''' Both accessors ignore the Form argument and share a single stored field.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Neither FB_Init nor FB_Execute checks this for Nothing. A missing VDF throws out of FB_Init
    ''' to its caller, while in FB_Execute the Catch records the exception.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned. The startup wait reads its status word through VDF, not through
    ''' this object.
    ''' </summary>
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    'Property for the debug object for printout.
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
