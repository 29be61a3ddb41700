' Counts ON and OFF time from a status bit in units of 36 accumulated seconds, counts OFF-to-ON
' cycles, and publishes these counters together with service, warning and overrun flags through
' the VDF process-variable interface, as a block for the host's IFB plugin interface. FB_Init
' copies the host's parameter descriptors into m_IN and m_Out and records the current second. Each
' FB_Execute call then handles reset requests and reloads the counters from their output
' variables. It adds the seconds since the previous call to the ON or OFF accumulator and writes
' results back only when something changed. The counters therefore live in the output variables
' between calls, and VDF must be assigned before FB_Execute runs. The remaining members report
' metadata and the parameter layout (types, descriptions, counts) used to wire the block.
Imports FB_Interfaces.Lannetec

Imports System.Runtime.InteropServices

''' <summary>
''' Keeps all counter state in fields between calls, so one instance serves one block; the m_IN and
''' m_Out slots are only filled after FB_Init.
''' </summary>
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "Variablendeklaration"


    ''' <summary>
    ''' Process-variable interface behind every read and write in FB_Execute; assigned through the
    ''' VDF property.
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
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    ''' <summary>
    ''' 256 descriptor slots each; FB_Init copies the host arrays index for index, so a longer host
    ''' array raises an IndexOutOfRangeException there. FB_Execute reads slots 1 to 7 of m_IN and 1
    ''' to 12 of m_Out.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    Private m_Name As String = "CALLARO FB OpMain_Timer"
    ''' <summary>
    ''' Reported to the host as the parameter counts; they match the seven input descriptions (0 to
    ''' 6) and twelve output descriptions (0 to 11) below.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 7
    Dim m_Out_Parameter_Length As Integer = 12

#Region "ENUMS"

    ''' <summary>
    ''' Values index the Categories array, so this order must stay in step with that array.
    ''' </summary>
    Private Enum CategorieType
        none = 0
        logic = 1   '<-rot
        data_management = 2 '<-rot
        math_functions = 3  '<-grün
        converter = 4   '<-grün
        impulse_signal_gen = 5  '<-hellgrün
        management_ratios = 6   '<-türkis
        timer = 7   '<-gold/braun
        control = 8 '<- blau
        handling_input_ass = 9  '<-grau
    End Enum


    ''' <summary>
    ''' Members number 0 to 14 in order, then FB_Bildwechsel restarts at 30 and the rest follow as
    ''' 31 to 36; FB_Sekuendlich, returned by FB_ConditionMust, is 3.
    ''' </summary>
    Private Enum Conditions
        FB_No_condition
        FB_Zyklisch
        FB_VDF_BEDINGUNG
        FB_Sekuendlich
        FB_Sekuendlich_10
        FB_Minütlich
        FB_Minütlich_5
        FB_Minütlich_10
        FB_Minütlich_15
        FB_Stündlich
        FB_Tageswechsel
        FB_TagesAbschluss
        FB_Wochenwechsel
        FB_Monatswechsel
        FB_Jahreswechsel
        FB_Bildwechsel = 30
        FB_Startabgeschlossen
        FB_Beenden
        FB_FehlerCALROZO
        FB_Feldeingabe
        FB_LayerÄnderung
        FB_LAST

    End Enum

#End Region

    ''' <summary>
    ''' Set once in FB_Init from the current culture and read by DezFormat.
    ''' </summary>
    Private DezTrenZ As Short = 0 '1= Punkt 0 = Komma
    ''' <summary>
    ''' Second-of-minute (0 to 59) seen at the previous FB_Execute; the difference to the current
    ''' second is the time to add.
    ''' </summary>
    Private Seku_Speicher As Integer

    ''' <summary>
    ''' Seconds gathered toward the next count; each 36 seconds moves one unit into the matching
    ''' counters and the remainder stays here.
    ''' </summary>
    Private Sek_ON_Zaehler As Integer
    Private Sek_OFF_Zaehler As Integer

    ''' <summary>
    ''' Resettable counters, cleared by either reset input.
    ''' </summary>
    Private Stunden_ON_Zaehler As Integer
    Private Stunden_OFF_Zaehler As Integer

    Private StatusWechselZae As Integer
    ''' <summary>
    ''' Total counters; only the second reset input, m_IN(6), clears them.
    ''' </summary>
    Private Ges_Std_ON_Zaehler As Integer
    Private Ges_Std_OFF_Zaehler As Integer
    Private Ges_StdWechselZae As Integer

    ''' <summary>
    ''' Latched once any counter passes its limit and wraps to 0; cleared only in the reset
    ''' branches.
    ''' </summary>
    Private Ueberlauf As Boolean = False
    Private Neustart As Boolean = False
    ''' <summary>
    ''' Status bit level from the previous cycle, used to detect the OFF-to-ON edge.
    ''' </summary>
    Private AnsFlanke As Boolean

    Private strMessageboxtext As String = ""
    Dim p_ErrorString As String = ""

    Dim StartTime As Date
    Dim AktSeku As Short
    Dim DifSek As Short
    Dim StdBisService As Integer

    ''' <summary>
    ''' Set when a new second or an edge is seen; the write-back block runs only while it is True
    ''' and clears it at the end.
    ''' </summary>
    Dim update As Boolean = False
#End Region

#Region "InitCode"

    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; a later successful run does not
    ''' clear it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get

            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

#End Region

#Region "Function"


    ''' <summary>
    ''' Ordered like CategorieType, so Categories(CategorieType.timer) yields "timer".
    ''' </summary>
    Dim Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

            Return Nothing
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Must run before FB_Execute: it fills m_IN and m_Out from the host arrays, determines the
    ''' decimal separator and seeds Seku_Speicher. Bedingung is not used here.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init

        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        Dim TestPkt As Double = 3.14

        ' CDbl follows the current culture. Where "." is the decimal separator, the string parses
        ' back to 3.14 and DezTrenZ becomes 1. Otherwise the dot is not read as a decimal point,
        ' the values differ and DezTrenZ stays 0.
        If CDbl("3.14") = TestPkt Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If

        ' Seeding with the current second means the first execution measures from now; e.g. 42
        ' here and a first call at second 45 adds 3 seconds.
        Seku_Speicher = Second(Now)
        Neustart = False
    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' One cycle: handle reset requests, reload counters from their DINT outputs, add elapsed
    ''' seconds for the status bit's current state, then, if update is set, write the counters and
    ''' compare them with the service, warning and OFF limits. Any exception is stored in
    ''' p_ErrorString; no Return is set, so the result is 0.
    ''' </summary>
    Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try

            If FB_Paused = -1 Then Exit Try

            ' Reset request on m_IN(4) zeroes the resettable counters and their outputs and clears
            ' the max-cycles and overrun bits. It then writes 0 back to the request bit, so the
            ' request acts once; total counters are kept. Throughout, DINT outputs are touched
            ' only when Anzahl exceeds 31 and bits only when Anzahl is 1.
            If m_IN(4).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(4).GR, m_IN(4).PV, m_IN(4).Offset, 1) = 1 Then
                    Stunden_ON_Zaehler = 0
                    Stunden_OFF_Zaehler = 0
                    StatusWechselZae = 0
                    If m_Out(1).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, Stunden_ON_Zaehler, 0)
                    End If
                    If m_Out(2).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(2).GR, m_Out(2).PV, Stunden_OFF_Zaehler, 0)
                    End If
                    If m_Out(6).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(6).GR, m_Out(6).PV, StatusWechselZae, 0)
                    End If
                    If m_Out(7).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, m_Out(7).Offset, 1, 0, 0)
                    End If
                    Ueberlauf = False
                    If m_Out(11).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(11).GR, m_Out(11).PV, m_Out(11).Offset, 1, 0, 0)
                    End If

                    VDF.WriteBitB(m_IN(4).GR, m_IN(4).PV, m_IN(4).Offset, 1, 0, 0)
                End If
            End If
            ' Reset request on m_IN(6) does everything the first reset does and also zeroes the
            ' total counters; afterwards it clears both request bits.
            If m_IN(6).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) = 1 Then
                    Stunden_ON_Zaehler = 0
                    Stunden_OFF_Zaehler = 0
                    StatusWechselZae = 0
                    If m_Out(1).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, Stunden_ON_Zaehler, 0)
                    End If
                    If m_Out(2).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(2).GR, m_Out(2).PV, Stunden_OFF_Zaehler, 0)
                    End If
                    If m_Out(6).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(6).GR, m_Out(6).PV, StatusWechselZae, 0)
                    End If
                    If m_Out(7).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, m_Out(7).Offset, 1, 0, 0)
                    End If
                    Ueberlauf = False
                    If m_Out(11).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(11).GR, m_Out(11).PV, m_Out(11).Offset, 1, 0, 0)
                    End If

                    Ges_Std_ON_Zaehler = 0
                    Ges_Std_OFF_Zaehler = 0
                    Ges_StdWechselZae = 0
                    If m_Out(8).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(8).GR, m_Out(8).PV, Ges_Std_ON_Zaehler, 0)
                    End If
                    If m_Out(9).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(9).GR, m_Out(9).PV, Ges_Std_OFF_Zaehler, 0)
                    End If
                    If m_Out(10).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(10).GR, m_Out(10).PV, Ges_StdWechselZae, 0)
                    End If

                    VDF.WriteBitB(m_IN(4).GR, m_IN(4).PV, m_IN(4).Offset, 1, 0, 0)
                    VDF.WriteBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1, 0, 0)
                End If
            End If

            ' Counters are reloaded from their output variables on every call, so those variables
            ' are the persistent store: a value written there from elsewhere is continued from,
            ' and an unconnected output leaves the field value in use.
            If m_Out(1).Anzahl > 31 Then
                Stunden_ON_Zaehler = VDF.ReadDint(m_Out(1).GR, m_Out(1).PV)
            End If
            If m_Out(2).Anzahl > 31 Then
                Stunden_OFF_Zaehler = VDF.ReadDint(m_Out(2).GR, m_Out(2).PV)
            End If
            If m_Out(6).Anzahl > 31 Then
                StatusWechselZae = VDF.ReadDint(m_Out(6).GR, m_Out(6).PV)
            End If

            If m_Out(8).Anzahl > 31 Then
                Ges_Std_ON_Zaehler = VDF.ReadDint(m_Out(8).GR, m_Out(8).PV)
            End If
            If m_Out(9).Anzahl > 31 Then
                Ges_Std_OFF_Zaehler = VDF.ReadDint(m_Out(9).GR, m_Out(9).PV)
            End If
            If m_Out(10).Anzahl > 31 Then
                Ges_StdWechselZae = VDF.ReadDint(m_Out(10).GR, m_Out(10).PV)
            End If
            Neustart = True

            ' Time and cycles are counted only while the status input is connected as a single bit
            ' (Anzahl = 1).
            If m_IN(1).Anzahl = 1 Then
                AktSeku = Second(Now)

                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then

                    ' Rising edge: both cycle counters go up once per OFF-to-ON transition, not on
                    ' every call while the bit stays 1.
                    If Not AnsFlanke Then
                        'Anschaltflanke erkannt
                        'jetzt die Wechselzähler eins hochzählen
                        StatusWechselZae = StatusWechselZae + 1
                        ' Keeps the counter nonnegative if a negative value was loaded from the
                        ' output; above 2147483000 it wraps to 0 and latches Ueberlauf before
                        ' Integer.MaxValue is reached.
                        If StatusWechselZae < 0 Then
                            StatusWechselZae = 0
                        End If
                        If StatusWechselZae > 2147483000 Then
                            StatusWechselZae = 0
                            Ueberlauf = True
                        End If

                        Ges_StdWechselZae = Ges_StdWechselZae + 1
                        If Ges_StdWechselZae < 0 Then
                            Ges_StdWechselZae = 0
                        End If
                        If Ges_StdWechselZae > 2147483000 Then
                            Ges_StdWechselZae = 0
                            Ueberlauf = True
                        End If

                        AnsFlanke = True
                        update = True

                        ' The max-cycles limit comes from the constant text first, else from the
                        ' DINT variable; with neither it stays 0 and no comparison is made. The
                        ' max-cycles bit is set only here and cleared only by a reset.
                        Dim imp2 As Object = 0
                        If m_IN(5).Konstante IsNot Nothing AndAlso m_IN(5).Konstante.Length > 0 Then
                            imp2 = CInt(m_IN(5).Konstante)
                        ElseIf m_IN(5).Anzahl > 31 Then
                            imp2 = VDF.ReadDint(m_IN(5).GR, m_IN(5).PV)
                        End If
                        If imp2 > 0 Then
                            If StatusWechselZae >= imp2 Then
                                If m_Out(7).Anzahl = 1 Then
                                    VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, m_Out(7).Offset, 1, 1, 0)
                                End If
                            End If

                        End If

                    End If
                    ' Elapsed seconds from second-of-minute values: previous 58 and current 3
                    ' gives 60 - 58 + 3 = 5; previous 10 and current 25 gives 15.
                    If AktSeku <> Seku_Speicher Then
                        update = True
                        If Seku_Speicher > AktSeku Then
                            DifSek = 60 - Seku_Speicher + AktSeku
                        Else
                            DifSek = AktSeku - Seku_Speicher
                        End If

                        ' Example: 30 carried plus 10 gives 40, which reaches 36, so both ON
                        ' counters rise by 1 and 4 is carried. At most one unit is added per call;
                        ' any larger remainder carries to the next call.
                        Sek_ON_Zaehler = Sek_ON_Zaehler + DifSek
                        If Sek_ON_Zaehler >= 36 Then
                            Stunden_ON_Zaehler = Stunden_ON_Zaehler + 1
                            Ges_Std_ON_Zaehler = Ges_Std_ON_Zaehler + 1
                            Sek_ON_Zaehler = Sek_ON_Zaehler - 36
                        End If
                        If Stunden_ON_Zaehler < 0 Then
                            Stunden_ON_Zaehler = 0

                        End If
                        ' Wrapping the resettable ON counter clears the OFF counter too, keeping
                        ' the pair together; the total counter below wraps alone.
                        If Stunden_ON_Zaehler > 2147483000 Then
                            Stunden_ON_Zaehler = 0
                            Stunden_OFF_Zaehler = 0
                            Ueberlauf = True

                        End If

                        If Ges_Std_ON_Zaehler < 0 Then
                            Ges_Std_ON_Zaehler = 0
                        End If
                        If Ges_Std_ON_Zaehler > 2147483000 Then
                            Ges_Std_ON_Zaehler = 0
                            Ueberlauf = True

                        End If
                    End If

                Else
                    ' Status bit is 0: re-arm edge detection and count the elapsed time as OFF
                    ' time, mirroring the ON branch.
                    If AnsFlanke Then
                        AnsFlanke = False
                    End If
                    If AktSeku <> Seku_Speicher Then
                        update = True
                        If Seku_Speicher > AktSeku Then
                            DifSek = 60 - Seku_Speicher + AktSeku
                        Else
                            DifSek = AktSeku - Seku_Speicher
                        End If

                        Sek_OFF_Zaehler = Sek_OFF_Zaehler + DifSek
                        If Sek_OFF_Zaehler >= 36 Then
                            Stunden_OFF_Zaehler = Stunden_OFF_Zaehler + 1
                            Ges_Std_OFF_Zaehler = Ges_Std_OFF_Zaehler + 1
                            Sek_OFF_Zaehler = Sek_OFF_Zaehler - 36
                        End If
                        If Stunden_OFF_Zaehler < 0 Then
                            Stunden_OFF_Zaehler = 0

                        End If
                        ' Same pairing as in the ON branch: an OFF overflow clears both resettable
                        ' counters.
                        If Stunden_OFF_Zaehler > 2147483000 Then
                            Stunden_ON_Zaehler = 0
                            Stunden_OFF_Zaehler = 0
                            Ueberlauf = True

                        End If
                        If Ges_Std_OFF_Zaehler < 0 Then
                            Ges_Std_OFF_Zaehler = 0
                        End If
                        If Ges_Std_OFF_Zaehler > 2147483000 Then
                            Ges_Std_OFF_Zaehler = 0
                            Ueberlauf = True

                        End If
                    End If

                End If
                ' Stored in both branches so the next call measures from this second.
                Seku_Speicher = AktSeku
            End If

            ' Write-back runs only after a new second or an edge; the cycle counter output
            ' m_Out(6) is written further down in this block.
            If update Then
                If m_Out(1).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, Stunden_ON_Zaehler, 0)
                End If
                If m_Out(2).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(2).GR, m_Out(2).PV, Stunden_OFF_Zaehler, 0)
                End If
                If m_Out(8).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(8).GR, m_Out(8).PV, Ges_Std_ON_Zaehler, 0)
                End If
                If m_Out(9).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(9).GR, m_Out(9).PV, Ges_Std_OFF_Zaehler, 0)
                End If
                If m_Out(10).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(10).GR, m_Out(10).PV, Ges_StdWechselZae, 0)
                End If
                ' Overrun bit is set only here; it returns to 0 only through a reset input.
                If Ueberlauf Then
                    If m_Out(11).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(11).GR, m_Out(11).PV, m_Out(11).Offset, 1, 1, 0)
                    End If
                End If

                ' Advance-warning limit from m_IN(2): constant text wins, and the DINT variable is
                ' read only when the bit output m_Out(4) is connected. Non-numeric text makes CInt
                ' throw, which ends the cycle in the Catch.
                StdBisService = 0
                If m_IN(2).Konstante IsNot Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                    StdBisService = CInt(m_IN(2).Konstante)
                ElseIf m_IN(2).Anzahl > 31 AndAlso m_Out(4).Anzahl = 1 Then
                    StdBisService = VDF.ReadDint(m_IN(2).GR, m_IN(2).PV)
                End If
                ' A limit of 0 or less leaves the bit unchanged. Example: limit 500 with
                ' Stunden_ON_Zaehler 500 sets the bit, 499 clears it.
                If StdBisService > 0 Then

                    If Stunden_ON_Zaehler >= StdBisService Then
                        If m_Out(4).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                        End If
                    Else
                        If m_Out(4).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)
                        End If
                    End If

                End If
                StdBisService = 0
                ' Service limit from m_IN(3) drives the service bit m_Out(5) and the
                ' remaining-count output m_Out(3). That count turns negative once the counter
                ' passes the limit: limit 100 with counter 120 writes -20.
                If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                    StdBisService = CInt(m_IN(3).Konstante)
                ElseIf m_IN(3).Anzahl > 31 Then
                    StdBisService = VDF.ReadDint(m_IN(3).GR, m_IN(3).PV)
                End If
                If StdBisService > 0 Then

                    If Stunden_ON_Zaehler >= StdBisService Then
                        If m_Out(5).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 1, 0)
                        End If
                    Else
                        If m_Out(5).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 0, 0)
                        End If
                    End If
                    If m_Out(3).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(3).GR, m_Out(3).PV, StdBisService - Stunden_ON_Zaehler, 0)
                    End If

                End If
                If m_Out(6).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(6).GR, m_Out(6).PV, StatusWechselZae, 0)
                End If
                ' OFF warning limit from m_IN(7) is compared with the resettable OFF counter and
                ' drives m_Out(12).
                StdBisService = 0
                If m_IN(7).Konstante IsNot Nothing AndAlso m_IN(7).Konstante.Length > 0 Then
                    StdBisService = CInt(m_IN(7).Konstante)
                ElseIf m_IN(7).Anzahl > 31 Then
                    StdBisService = VDF.ReadDint(m_IN(7).GR, m_IN(7).PV)
                End If
                If StdBisService > 0 Then

                    If Stunden_OFF_Zaehler >= StdBisService Then
                        If m_Out(12).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(12).GR, m_Out(12).PV, m_Out(12).Offset, 1, 1, 0)
                        End If
                    Else
                        If m_Out(12).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(12).GR, m_Out(12).PV, m_Out(12).Offset, 1, 0, 0)
                        End If
                    End If

                End If


                ' Cleared so the next call writes only after another new second or edge.
                update = False
            End If

        Catch ex As Exception
            ' ToString includes the exception type, message and stack trace.
            p_ErrorString = ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Initialize MilliSecond-Offset on CE-Devices using TickCount info
    ''' (Call before the 1st call to GetNow on CE Devices)
    ''' </summary>
    ''' <remarks></remarks>
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Runs its body once per instance, guarded by field b. On Windows CE it busy-waits until the
    ''' clock's second changes, then keeps TickCount's millisecond remainder at that boundary as the
    ''' reference for Milliseconds. On other platforms it only sets b.
    ''' </summary>
    Private Sub InitMilliSeconds()
        'Init done?
        If b Then Exit Sub
        b = True
        'CE Device? - nothing to be done, if desktop-OS
        If Not (Environment.OSVersion.Platform = PlatformID.WinCE) Then Exit Sub

        Dim t As Integer = 0
        Dim t2 As Integer = 0
        'compare sec. of current time and sec. of TickCount until next sec. starts
        t = Now.Second
        t2 = t
        ' The wait can spin for up to one second on first use.
        While t2 = t
            t2 = Now.Second
        End While

        'use Rest of TickCount as Offset
        MilliSeconds_offset = Environment.TickCount Mod 1000
        'Sichere vor überlauf
        If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000

    End Sub
    ''' <summary>
    ''' Compute/Calculate milliseconds on CE-Devices that are not calling APIfunction
    ''' GetTickCount
    ''' </summary>
    ''' <returns>ms</returns>
    ''' <remarks></remarks>
    Private Function Milliseconds() As Integer
        ' Returns a value from 0 to 999 measured against MilliSeconds_offset. Before
        ' InitMilliSeconds has run, the offset is 0 and the raw remainder is returned.
        Dim rt As Integer = 0

        ' TickCount turns negative after about 24.9 days of uptime, and Mod then yields a negative
        ' remainder, hence 1000 is added below.
        rt = Environment.TickCount Mod 1000
        'Sichere vor überlauf
        If rt < 0 Then rt = rt + 1000

        'ms is smaller than calculated offset? (maybe next sec starts meanwhile...)
        If rt >= MilliSeconds_offset Then
            ' Example: with offset 400, a remainder of 650 gives 250 ms, and a remainder of 100
            ' gives 1000 + 100 - 400 = 700 ms. Equal values give 0.
            rt = rt - MilliSeconds_offset
        Else
            rt = 1000 + rt - MilliSeconds_offset
        End If
        'Sichere vor überlauf
        If rt < 0 Then rt = 0
        If rt > 999 Then rt = 999

        Return rt
    End Function
    ''' <summary>
    ''' use to get DateTime now - its more exact than Now but takes miliseconds from system-Timer.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNow() As Date
        ' On CE, Now is extended by the TickCount-derived milliseconds, and the first call may
        ' block up to a second in InitMilliSeconds; elsewhere Now is returned unchanged.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim tN As Date
            tN = System.DateTime.Now
            tN = tN.AddMilliseconds(Milliseconds)
            Return tN
        Else
            Return System.DateTime.Now
        End If

    End Function
#Region "Funktionen"


    ''' <summary>
    ''' Turns either separator into the one DezTrenZ selects: with 1, "1,5" becomes "1.5"; with 0,
    ''' "1.5" becomes "1,5". Strings without "." or "," come back unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String
        If InStr(1, strEingang, ".") > 0 Or _
           InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                Return strEingang.Replace(",", ".")
            Else
                Return strEingang.Replace(".", ",")
            End If
        Else
            Return strEingang
        End If
    End Function

#End Region

#End Region

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Guard for InitMilliSeconds; False until its first call.
    ''' </summary>
    Dim b As Boolean

#Region "Properties"

    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Erik Sample"
        End Get
    End Property

    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2019 Sample Automation, www.sample-automation.example"
        End Get
    End Property

    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.2.2"
        End Get
    End Property

    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.06.27"
        End Get
    End Property
    ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the Asc codes of all characters, takes the square root and stores it in an Integer,
    ''' which rounds it to a whole number: "AB" gives 65 + 66 = 131, root about 11.45, result "11".
    ''' An empty string returns "" before the loop.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim r As Integer

        For i As Integer = 0 To t.Length - 1
            r = r + Asc(CStr(t.Substring(i, 1)))
        Next

        r = Math.Sqrt(r)
        Return r.ToString

    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

#Region "Parameter-Eigenschaften"


#Region "Ein-Ausgänge"

    ''' <summary>
    ''' Indexed from 0, one lower than the m_IN slot FB_Execute reads for the same parameter: index
    ''' 0 "BIT" is the status bit in m_IN(1), index 3 "BIT" the reset request in m_IN(4). Indices
    ''' outside 0 to 6 give "BIT".
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get

            Select Case Index
                Case 0
                    Return "BIT"

                Case 1
                    Return "DINT"

                Case 2
                    Return "DINT"

                Case 3
                    Return "BIT"

                Case 4
                    Return "DINT"

                Case 5
                    Return "BIT"
                Case 6
                    Return "DINT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2; every other index, including out-of-range ones, reports 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1 To 6
                    Return 0
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Index -1 asks for the category and returns "timer". Indices 0 to 6 name the inputs, one
    ''' below the m_IN slot used, so "max. cycles" at 4 is m_IN(5).
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1   ' Kategorie
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "status"
                Case 1
                    Return "h adv.warning"
                Case 2
                    Return "h to mainte."
                Case 3
                    Return "reset mainte."
                Case 4
                    Return "max. cycles"
                Case 5
                    Return "s reset"
                Case 6
                    Return "OFF h warning"
                Case Else
                    Return ""
            End Select

        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Output types line up with m_Out one slot higher: indices 0 to 2 are the DINTs in m_Out(1) to
    ''' m_Out(3), and index 10 is the overrun bit in m_Out(11).
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get

            Select Case Index
                Case 0, 1, 2
                    Return "DINT"

                Case 3, 4
                    Return "BIT"

                Case 5
                    Return "DINT"

                Case 6
                    Return "BIT"

                Case 7, 8, 9
                    Return "DINT"

                Case 10
                    Return "BIT"

                Case 11
                    Return "BIT"

                Case Else
                    Return "BIT"

            End Select

        End Get
    End Property
    ''' <summary>
    ''' Same offset as the types; "h &gt; service" at 2 is the remaining count written to m_Out(3).
    ''' Unknown indices return a single space, not the empty string of the input list.
    ''' </summary>
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get

            Select Case Index

                Case 0
                    Return "h ON"


                Case 1
                    Return "h OFF"

                Case 2
                    Return "h > service"

                Case 3
                    Return "adv.warning"

                Case 4
                    Return "service"

                Case 5
                    Return "cycle count"

                Case 6
                    Return "max.cycles"

                Case 7
                    Return "s h ON"

                Case 8
                    Return "s h OFF"

                Case 9
                    Return "s cycle count"

                Case 10
                    Return "overrun"

                Case 11
                    Return "OFF h warning"

                Case Else
                    Return " "
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports 2 and every other index 0, as in IN_Parameter_Optional.
    ''' </summary>
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional

        Get

            Select Case Index
                Case 0
                    Return 2
                Case 1 To 11
                    Return 0
                Case Else
                    Return 0
            End Select

        End Get
    End Property
    ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Stored for the host; no code in this class reads it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Always FB_Sekuendlich (3), whatever FB_Condition holds.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Sekuendlich
        End Get
    End Property


    Public Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' ID 0 gives the German text; every other ID, including 1, gives the English text.
    ''' </summary>
    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0 ' Deutsch
                    Return "Betriebsstunden-/Wartungszähler"
                Case 1 ' Englisch
                    Return "Operating/Maintenance– Timer"
                Case Else
                    Return "Operating/Maintenance– Timer"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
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

    ''' <summary>
    ''' The Form argument is ignored; a single stored object is read and replaced for any argument.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    Dim m_MainForm As Object


    ''' <summary>
    ''' Must be set before FB_Execute; if it is Nothing, any VDF call there throws and the exception
    ''' text goes to FB_ErrorText.
    ''' </summary>
    Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' This property, DEBUG and VISAMVB only store the references they are given; no code in this
    ''' class calls through them.
    ''' </summary>
    Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get

        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region

#End Region


End Class
