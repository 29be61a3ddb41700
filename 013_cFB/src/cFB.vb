' Steps a count from a start value toward an end value by a fixed step, one step each time a step
' time in milliseconds passes, and reads and writes its process values through the VDF interface.
' The host passes input and output descriptors once through FB_Init and then calls the
' parameterless FB_Execute over and over. Each call rereads all parameters, handles reset, checks
' the run input and advances the count when the deadline held in StartTime has passed. State that
' must last between calls is kept in the fields HilfsBit and StartTime and in the static locals
' WertAlt and Timer_Gestartet. The other members report metadata the host uses to set up the
' block, such as parameter types, descriptions, counts and category, and GetNow supplies
' timestamps finer than one second on Windows CE.
Imports System.ComponentModel

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    Dim m_VDF As FB_Interfaces.Lannetec.IVDF
    Dim m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Dim m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Dim m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB

    ''' <summary>
    ''' Exposed through FB_Timeout only; nothing in the step logic reads it.
    ''' </summary>
    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0  ' 0: FB ohne VDf-Bedingung | 1: FB mit VDF-Bedingung  | 2: FB mit VDF-Bedingung un IN_LOCK
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    Dim m_LanguageID As Integer
    Dim m_Condition As Integer
    Dim m_FB_RunningTime As Long
    Dim m_FB_NR As Integer
    ''' <summary>
    ''' Each array has 256 slots (indices 0 to 255) and is filled by FB_Init. FB_Execute uses input
    ''' slots 1 to 7 and output slots 1 to 3. A non-empty Konstante means a fixed value. Otherwise
    ''' Anzahl selects the access: 1 or more for a bit, 16 or 32 for an integer of that width.
    ''' </summary>
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB Step Timer"
    ''' <summary>
    ''' Reported to the host as parameter counts. They match the indices the type and description
    ''' properties answer: inputs 0 to 6 and outputs 0 to 2.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 7
    Dim m_Out_Parameter_Length As Integer = 3
    Dim m_Counter As Integer
    Dim m_Flank_high As Integer
    Dim m_Flank_low As Integer
    Dim strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""
    ''' <summary>
    ''' True while a step deadline is armed in StartTime. It is cleared at the start of a run and
    ''' when a repeat restarts from the start value, so that the next call arms a fresh deadline
    ''' instead of stepping.
    ''' </summary>
    Dim HilfsBit As Boolean = False ' Hilfsmerker
    ''' <summary>
    ''' Despite the name, this holds the deadline for the next step: GetNow plus the step time.
    ''' </summary>
    Private StartTime As DateTime
    ''' <summary>
    ''' TickCount Mod 1000 taken when the wall-clock second rolled over. InitMilliSeconds sets it
    ''' once, and only on Windows CE; on other platforms it stays 0 and is not used.
    ''' </summary>
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' The order matches the CategorieType values, so indexing with CategorieType.timer (7) yields
    ''' "timer".
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter",
                                  "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Dim m_MainForm As Object

    ''' <summary>
    ''' Only the Catch in FB_Execute and this setter write p_ErrorString. The last exception text
    ''' therefore stays here until the host overwrites it.
    ''' </summary>
    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get

        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' The values index the Categories array, so both must keep the same order.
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
        control = 8
        handling_input_ass = 9

    End Enum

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

        FB_VDF_BEDINGUNG_HIGH = 36
        FB_VDF_BEDINGUNG_LOW = 37

        FB_LAST = 37
    End Enum

    ' Konstruktor -------------------------------------------------------------------------
    Sub New()
    End Sub

    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ' === Funktionsaufruf um in Init INIT Daten zu übertragen =====================================================
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        ' FB_Init copies the host's descriptors into m_IN and m_Out slot by slot from index 0. An
        ' array with more than 256 entries throws IndexOutOfRangeException. Slots beyond the
        ' passed length keep their earlier contents.
        Dim i As Integer
        ' Übergabewerte an die globalen Variablen weitergeben, diese sind nur lokal zur Funktionn 
        ' und müssen demnach mit Init übertragen werden  
        ' die Zeitstempel werden hier nur gesetzt liefern aber bei 1 bis 8 Aufrufen innerhalb 1 sek. immer den selben Wert

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    ' === Funktionsaufruf um in Close Daten zu übertragen =====================================================
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    ' === Funktionsaufruf um RESET Daten zu übertragen ========================================================
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ' === Funktionsaufruf um in EXECUTE Daten zu übertragen =====================================================
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        ' Any exception lands in the outer Catch and is stored as text. Examples are a Konstante
        ' that CInt cannot convert, or a VDF access before the host has set VDF. No path assigns a
        ' return value, so every call returns 0.
        Try

            If Me.FB_Paused = -1 Then Exit Function

            Dim Bedingung As Boolean
            Dim Wert As Integer
            Dim iIndex As Integer

            ' These defaults remain when a slot has no constant and its Anzahl is neither 16 nor
            ' 32. For example, an unwired end value stays 1 and an unwired step time stays 1000
            ' ms.
            Dim IstWert As Integer = 0
            Dim EndWert As Integer = 1
            Dim SchrittWert As Integer = 1
            Dim SchrittZeit As Integer = 1000
            ' Static locals in an instance method persist per instance across calls. WertAlt is
            ' the running count, and Timer_Gestartet marks a run in progress so that the start
            ' value is loaded only once per run.
            Static WertAlt As Integer = -1
            Static Timer_Gestartet As Boolean = False

            ' Datenbank-Werte holen, 1. dym. Parameter (Anfangswert)
            iIndex = 4
            ' Slots 4 to 7 share this pattern. A non-empty Konstante wins and goes through CInt,
            ' so "12" gives 12. Otherwise Anzahl 16 reads a 16-bit value and Anzahl 32 reads a
            ' 32-bit value from group GR, variable PV.
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                ' Konstante ist kein String, sondern der reine Wert!!!!! 14.04.2016
                IstWert = CInt(m_IN(iIndex).Konstante)
            Else
                If m_IN(iIndex).Anzahl = 16 Then IstWert = VDF.ReadInt(m_IN(iIndex).GR, m_IN(iIndex).PV)
                If m_IN(iIndex).Anzahl = 32 Then IstWert = VDF.ReadDint(m_IN(iIndex).GR, m_IN(iIndex).PV)
            End If

            ' Datenbank-Werte holen, 2. dym. Parameter (Endwert)
            iIndex = 5
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                ' Konstante ist kein String, sondern der reine Wert!!!!! 14.04.2016
                EndWert = CInt(m_IN(iIndex).Konstante)
            Else
                If m_IN(iIndex).Anzahl = 16 Then EndWert = VDF.ReadInt(m_IN(iIndex).GR, m_IN(iIndex).PV)
                If m_IN(iIndex).Anzahl = 32 Then EndWert = VDF.ReadDint(m_IN(iIndex).GR, m_IN(iIndex).PV)
            End If

            ' Datenbank-Werte holen, 3. dym. Parameter (Schrittwert)
            iIndex = 6
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                ' Konstante ist kein String, sondern der reine Wert!!!!! 14.04.2016
                SchrittWert = CInt(m_IN(iIndex).Konstante)
            Else
                If m_IN(iIndex).Anzahl = 16 Then SchrittWert = VDF.ReadInt(m_IN(iIndex).GR, m_IN(iIndex).PV)
                If m_IN(iIndex).Anzahl = 32 Then SchrittWert = VDF.ReadDint(m_IN(iIndex).GR, m_IN(iIndex).PV)
            End If

            ' Datenbank-Werte holen, 4. dym. Parameter (Schrittzeit)
            iIndex = 7
            ' The step time is in milliseconds, as it is later added with AddMilliseconds. Values
            ' below 1 are replaced by 1000 just after this block.
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                ' Konstante ist kein String, sondern der reine Wert!!!!! 14.04.2016
                SchrittZeit = CInt(m_IN(iIndex).Konstante)
            Else
                If m_IN(iIndex).Anzahl = 16 Then SchrittZeit = VDF.ReadInt(m_IN(iIndex).GR, m_IN(iIndex).PV)
                If m_IN(iIndex).Anzahl = 32 Then SchrittZeit = VDF.ReadDint(m_IN(iIndex).GR, m_IN(iIndex).PV)
            End If

            ' Zeitangabe korrigieren
            If SchrittZeit < 1 Then SchrittZeit = 1000

            'SM_Reset_bit IN_WD_IN = 3, IN_START_STOP = 1 löschen
            iIndex = 3
            ' Reset is checked before the run input and before the start-equals-end test, so it
            ' acts even while the block is idle. It clears itself and the run bit, so the block
            ' stays idle until run is set again. It writes the start value to output 1, clears the
            ' active and end outputs, and drops Timer_Gestartet so that the next run reloads the
            ' start value.
            If m_IN(iIndex).Anzahl > 0 Then
                Wert = VDF.ReadBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, CInt(m_IN(iIndex).Offset), 1)
                If Wert = 1 Then

                    ' The fifth WriteBitB argument is the bit value written: 0 clears, as here,
                    ' and the calls marked as setting pass 1.
                    VDF.WriteBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, m_IN(iIndex).Offset, 1, 0, 0)
                    iIndex = 1
                    VDF.WriteBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, m_IN(iIndex).Offset, 1, 0, 0)

                    ' Neuer Istwert
                    If m_Out(1).Anzahl > 0 Then
                        If m_Out(1).Anzahl = 16 Then VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, IstWert, Nothing)
                        If m_Out(1).Anzahl = 32 Then VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, IstWert, Nothing)
                    End If

                    ' Reset Ausgänge
                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
                    End If
                    If m_Out(3).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 0, 0)
                    End If

                    'Selbsthaltung entfernen
                    Timer_Gestartet = False
                    Exit Function
                End If
            End If

            ' Anfangswert gleich Endwert, Berechnungen nicht ausführen
            If IstWert = EndWert Then Exit Function


            ' ===============================================================================

            Bedingung = False
            ' This point is reached only when the start and end values differ; if they are equal,
            ' the block leaves all outputs untouched. The run input in slot 1 counts as on for a
            ' non-zero constant or a set bit. With neither a constant nor Anzahl > 0, Bedingung
            ' stays False and the block never runs.
            iIndex = 1
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                If CInt(m_IN(iIndex).Konstante) = 0 Then
                    Bedingung = False
                Else
                    Bedingung = True
                End If
            Else
                If m_IN(iIndex).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, CInt(m_IN(iIndex).Offset), 1) = 1 Then
                        Bedingung = True
                    Else
                        Bedingung = False
                    End If
                End If
            End If

            ' Übergabe YES
            If Bedingung = False Then Exit Function

            ' Vorsorge: Abfrage der Takteingangs, Vermeiden von Doppelausführung
            iIndex = 2
            ' Slot 2 is decoded the same way and chooses what happens at the end. True restarts
            ' from the start value; False stops the run and clears the run bit.
            Bedingung = False
            If m_IN(iIndex).Konstante IsNot Nothing AndAlso m_IN(iIndex).Konstante.Length > 0 Then
                If CInt(m_IN(iIndex).Konstante) = 0 Then
                    Bedingung = False
                Else
                    Bedingung = True
                End If
            Else
                If m_IN(iIndex).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, CInt(m_IN(iIndex).Offset), 1) = 1 Then
                        Bedingung = True
                    Else
                        Bedingung = False
                    End If
                End If
            End If


            ' This is the first call of a run. It loads the start value, disarms the deadline and
            ' clears an end output left over from the previous run. Output 1 is not written here,
            ' so unless the start already meets the end test, the first value written is start
            ' plus step, one step time later.
            If Timer_Gestartet = False Then
                Timer_Gestartet = True
                WertAlt = IstWert
                HilfsBit = False
                If m_Out(3).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 0, 0)
                End If
            End If


            ' The end test compares the current count with the end value in the direction of the
            ' step. Example with start 0, end 5, step 2: the count goes 2, 4, 6, and 6 >= 5 ends
            ' the run, so the count can overshoot the end. With step -1 and start 0, 0 <= 5 holds
            ' at once. With step 0 neither test applies, so the run never ends and the count never
            ' changes.
            Dim Bedingungerfuellt As Boolean = False
            If SchrittWert < 0 Then
                If WertAlt <= EndWert Then Bedingungerfuellt = True
            End If
            If SchrittWert > 0 Then
                If WertAlt >= EndWert Then Bedingungerfuellt = True
            End If


            ' No repeat: at the end, clear the run bit so that later calls stop at the run check.
            ' Clear the active output, set the end output, and free Timer_Gestartet for the next
            ' run.
            If Bedingung = False Then    ' im Momen keine Bedingung abgefragt
                If Bedingungerfuellt Then
                    iIndex = 1
                    If VDF.ReadBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, CInt(m_IN(iIndex).Offset), 1) = 1 Then
                        VDF.WriteBitB(m_IN(iIndex).GR, m_IN(iIndex).PV, m_IN(iIndex).Offset, 1, 0, 0)
                    End If

                    iIndex = 2
                    If m_Out(iIndex).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 0, 0)
                    End If

                    ' END-Meldung setzen
                    iIndex = 3
                    If m_Out(iIndex).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 1, 0)
                    End If


                    Timer_Gestartet = False     ' Zurücksetzen für erneuten Durchlauf

                    Exit Function
                Else
                    ' Aktiv-Meldung setzen
                    iIndex = 2
                    If m_Out(iIndex).Anzahl = 1 Then
                        ' The bit is read before it is written, so the active output is written
                        ' only when it changes, not on every cycle.
                        If VDF.ReadBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1) = 0 Then
                            VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 1, 0)
                        End If
                    End If

                End If
            Else
                ' Aktiv-Meldung setzen
                iIndex = 2
                If m_Out(iIndex).Anzahl = 1 Then
                    If VDF.ReadBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1) = 0 Then
                        VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 1, 0)
                    End If
                End If
                ' Wiederholung starten
                If Bedingungerfuellt Then
                    WertAlt = IstWert
                    ' Aktiv-Ausgang setzen
                    iIndex = 2
                    If m_Out(iIndex).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 1, 0)
                    End If
                    ' Istwert rausschreiben
                    iIndex = 1
                    If m_Out(iIndex).Anzahl > 0 Then
                        If m_Out(iIndex).Anzahl = 16 Then VDF.WriteInt(m_Out(iIndex).GR, m_Out(iIndex).PV, WertAlt, Nothing)
                        If m_Out(iIndex).Anzahl = 32 Then VDF.WriteDint(m_Out(iIndex).GR, m_Out(iIndex).PV, WertAlt, Nothing)
                    End If

                    ' END-Meldung setzen
                    iIndex = 3
                    If m_Out(iIndex).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(iIndex).GR, m_Out(iIndex).PV, CInt(m_Out(iIndex).Offset), 1, 1, 0)
                    End If
                    HilfsBit = False
                End If
            End If

            ' Hilfsbit setzen 
            If HilfsBit = False Then
                HilfsBit = True
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(SchrittZeit)
                Exit Function
            End If


            ' im Hilfsbit ist zwischengespeicherrt, ob bereits ein Entprellettimer läuft
            If GetNow() > StartTime Then
                ' If the addition overflows and the project checks integer overflow, the exception
                ' is caught here and WertAlt keeps its previous value.
                Try
                    WertAlt += SchrittWert
                Catch ex As Exception

                End Try
                ' The end output is cleared on every step. After a repeat restart, it therefore
                ' stays set only until the next step.
                If m_Out(3).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, CInt(m_Out(3).Offset), 1, 0, 0)
                End If
                'Ausgangswert setzen

                iIndex = 1
                If m_Out(iIndex).Anzahl > 0 Then
                    If m_Out(iIndex).Anzahl = 16 Then VDF.WriteInt(m_Out(iIndex).GR, m_Out(iIndex).PV, WertAlt, Nothing)
                    If m_Out(iIndex).Anzahl = 32 Then VDF.WriteDint(m_Out(iIndex).GR, m_Out(iIndex).PV, WertAlt, Nothing)
                End If

                ' Flanke nochmal setzen
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(SchrittZeit)
            End If


        Catch ex As Exception
            p_ErrorString = ex.ToString

        End Try

    End Function

    ''' <summary>
    ''' Runs only once per instance, because of the static Initialized flag. On Windows CE it
    ''' busy-waits until Now.Second changes, which can block the caller for up to one second. It
    ''' then records the tick phase at that second boundary.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static Initialized As Boolean
        If Initialized Then Return
        Initialized = True
        If (Environment.OSVersion.Platform = PlatformID.WinCE) Then

            Dim ThisSecond As Integer = 0
            Dim LastSecond As Integer = 0
            ThisSecond = Now.Second
            LastSecond = ThisSecond
            While LastSecond = ThisSecond
                LastSecond = Now.Second
            End While
            ' TickCount goes negative after it wraps, and Mod keeps the sign. Adding 1000 brings
            ' the offset into the range 0 to 999.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset += 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds since the last wall-clock second, taken from the tick phase.
    ''' Example with offset 300: a tick remainder of 450 gives 150, and a remainder of 250 gives
    ''' 1000 + 250 - 300 = 950.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim result As Integer
        Dim CurrentNumber As Integer = Environment.TickCount Mod 1000

        ' TickCount turns negative after it wraps, and Mod keeps the sign, so 1000 is added to
        ' bring the remainder into the range 0 to 999.
        If CurrentNumber < 0 Then CurrentNumber += 1000

        If CurrentNumber >= MilliSeconds_offset Then

            result = CurrentNumber - MilliSeconds_offset
        Else
            result = 1000 + CurrentNumber - MilliSeconds_offset
        End If
        ' Just to be safe
        If result < 0 Then result = 0
        If result > 999 Then result = 999
        Return result
    End Function

    ''' <summary>
    ''' On Windows CE, adds the milliseconds since the last second boundary to DateTime.Now.
    ''' Elsewhere it returns DateTime.Now unchanged. FB_Execute uses it both to arm and to compare
    ''' the step deadline, so both sides see the same clock.
    ''' </summary>
    Function GetNow() As DateTime
        If (Environment.OSVersion.Platform = PlatformID.WinCE) Then
            InitMilliSeconds()
            Dim resultDateTime As DateTime = DateTime.Now()
            resultDateTime = resultDateTime.AddMilliseconds(Milliseconds)
            Return resultDateTime
        Else
            Return DateTime.Now
        End If
    End Function


    ' === Funktionsaufruf um in EXECUTE Daten zu übertragen =====================================================
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Hersteller des FB angeben, Vorname + Firma 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "M.Mustermann"
        End Get
    End Property
    ''' <summary>
    ''' Copyright des Hersteller
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Beispiel GmbH, www.beispiel.example"
        End Get
    End Property
    ''' <summary>
    ''' Versionsnummer des Funktionsbaussteins
    ''' In jeder Neuen Version muss die Versionsnummer erneut eingetragen werden 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property
    ''' <summary>
    ''' Datum der Berstellung des FB 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property


    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Sums the Asc codes of all characters, takes the square root and rounds with CInt, which
    ''' rounds .5 to the nearest even number. Example: "AB" gives 65 + 66 = 131, and the square root
    ''' 11.45 becomes "11". Strings with the same character sum, such as "AB" and "BA", give the
    ''' same result. An empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If t.Length = 0 Then Return ""

        Dim i As Integer
        Dim ii As Integer = 0
        For i = 0 To t.Length - 1

            ii += Asc(t.Substring(i, 1))
        Next
        ii = CInt(Math.Sqrt(ii))
        Return ii.ToString
    End Function

    ' =============================================================================================
    '  Property: Definition der INPUTS, Anzahl, Namen, BITS/WORDs sowie Timeout
    ' =============================================================================================


    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property


    ''' <summary>
    ''' Datentyp: Retourniert Art der PV ["BIT"/"BYT"/"WRT"/"DWR"] im Format "DWR"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            ' Inputs 0 to 2 are bits and inputs 3 to 6 are DINT values. Any other index falls back
            ' to "BIT".
            Select Case Index
                Case 0, 1, 2
                    Return "BIT"
                Case 3, 4, 5, 6
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            ' Only indices 0 and 4 report 2. Every other index, including indices out of range,
            ' reports 0.
            Select Case Index
                Case 0, 4
                    Return 2
                Case 1, 3
                    Return 0
                Case 2, 5

                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Erklärungstext für den Anwender für die Verwendung des Input-Parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the category name rather than a parameter text. Indices 0 to 6 name
            ' the inputs, and anything else returns an empty string.
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer) 'Kategorieangabe immer mit Index -1 Kommentartexte mit Postfix _Kommentar, Überschrift nur _Überschrift, keine Übersetzung in Meldungstabelle (21), Anwenderliste wird 'gereinigt' 
                Case 0                    'Case=Index des Input_Parameters
                    Return "Run / stop" 'Warnung oder Fehlermeldungstext (Deutsch/Englisch), wird bei Parameterausfall angezeigt
                Case 1
                    Return "Repeat" 'Hilfetext für Meldungstabellen (Deutsch/Englisch)
                Case 2
                    Return "Reset"
                Case 3
                    Return "Initial value"
                Case 4
                    Return "End value"
                Case 5
                    Return "Step value"
                Case 6
                    Return "Step time (ms)"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Anzahl der Input-Parameters. Der Index startet bei 0, daher dieser Wert +1 am Ende
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Datentyp: Retourniert Art der PV ["BIT"/"BYT"/"WRT"/"DWR"] im Format "DWR"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            ' Output 0 is the DINT count. Every other index reports "BIT".
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Erklärungstext für den Output-Parameters der also vom FB zurückgegeben wird
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            ' Indices 0 to 2 name the outputs, and any other index returns an empty string.
            Select Case Index
                Case 0
                    Return "actual value" 'Hilfetext für Meldungstabellen (Deutsch/Englisch)
                Case 1
                    Return "active"
                Case 2
                    Return "end"
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Only output 0 reports 2. Outputs 1, 2 and any other index report 0.
            Select Case Index
                Case 0
                    Return 2
                Case 1, 2
                    Return 0
                Case Else
                    Return 0

            End Select
        End Get
    End Property


    ''' <summary>
    ''' Anzahl der Output-Parameters. Der Index startet bei 0, daher dieser Wert +1 am Ende
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Konstant auf 
    ''' globaler Merker für den Status
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Condition As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            ' The value is stored and returned as the host sets it; FB_Execute does not read it.
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ''' <summary>
    ''' muss auf 1 stehen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Eine vom Hostsystem an den FB übergebene Sprachenvariable 
    ''' entweder 'Deutsch' oder 'Englisch'
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_LanguageID As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    ''' <summary>
    ''' Beschreibung des FB wird aus dT_List ausgelesen, muss enthalten sein 
    ''' kann in SW_Update ausgefüllt werden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description

        Get
            ' Language 0 selects the German text. Every other value, including ones not listed,
            ' selects the English text.
            Select Case m_LanguageID
                Case 0
                    Return "Inkrementierer"
                Case 1
                    Return "Incrementer"

                Case Else
                    Return "Incrementer"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Der vollständige Name des FB ist veranlagt im dT_List
    ''' wird ausgelesen und kann im SW_Update ersetzt werden
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Dumm, aber noch aktuell verwendet, wird für Barbeitungsmanager nicht gebraucht 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FB_NR As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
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
    ''' The Form argument is ignored, so every index reads and writes the same single m_MainForm
    ''' field.
    ''' </summary>
    Public Property FB_MainForm(Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(value As Object)
            m_MainForm = value
        End Set
    End Property


    ''' <summary>
    ''' FB_Execute makes every process-value read and write through this interface. If it is not
    ''' set, such an access throws, and FB_Execute's Catch stores the error text.
    ''' </summary>
    Public Property VDF As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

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
End Class
