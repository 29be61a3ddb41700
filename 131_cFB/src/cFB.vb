' Implements a host-loaded function block that manages VKK status values through the CALROZO
' interface, reading nine inputs from and writing four outputs to the VDF store. FB_Init must run
' first: it stores the parameter bindings in m_IN and m_Out, sizes the per-VKK history array and
' sets VOKVERS_OK from the version values read from VDF. Until that check passes, FB_Execute does
' nothing. Each FB_Execute cycle clamps a VKK range, applies the command inputs to CALROZO
' statuses and job counters, and then compares job counts with the previous cycle's to derive
' status and fault outputs. The remaining members describe parameters, category and metadata to
' the host.
Imports FB_Interfaces.Lannetec.IFB.RUNTIMESTATI
Imports FB_Interfaces.Lannetec.IFB.VisamTagParameter
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB


    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Int32 = 1000
    Private m_Modus As Int32 = 0
    Private m_Error As Int32
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Int32
    Private m_Condition As Int32
    Private m_FB_RunningTime As Int64
    Private m_FB_NR As Integer

    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Hold the parameter bindings stored by FB_Init. FB_Execute addresses inputs as m_IN(1) to
    ''' m_IN(9) and outputs as m_Out(1) to m_Out(4). Each slot's Anzahl, GR, PV, Offset and
    ''' Konstante decide whether and where a value is read or written.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    ''' <summary>
    ''' Set by FB_Init when the version read from VDF meets the minimum. While it is False,
    ''' FB_Execute returns at once without touching inputs or outputs. Nothing resets it to False
    ''' once it is set.
    ''' </summary>
    Private VOKVERS_OK As Boolean

    Private m_Name As String = "CALLARO FB VKK_Status"
    ''' <summary>
    ''' Parameter counts reported to the host; they match the nine input descriptions (indices 0 to
    ''' 8) and the four output descriptions (indices 0 to 3).
    ''' </summary>
    Private m_IN_Parameter_Length As Int32 = 9
    Private m_Out_Parameter_Length As Int32 = 4

    ' FB-spezifische Einstellungen
    Private Inx As Int32
    Private Gleich As Boolean = False
    ''' <summary>
    ''' Slot indices reused as scratch by each section of FB_Init and FB_Execute, so every section
    ''' sets them before use.
    ''' </summary>
    Private EingangNr As Integer
    Private AusgangNr As Integer
    ''' <summary>
    ''' Per-VKK history for the status array output. Row 0 holds the good-job count and row 1 the
    ''' bad-job count seen on the previous cycle, and row 2 holds the status last reported. FB_Init
    ''' allocates it as (2, 256) only when output 1's array has more than 255 items, and FB_Execute
    ''' uses it only under the same condition, so VKK numbers 1 to 255 index inside it.
    ''' </summary>
    Private iVKKSt(,) As Integer
    ''' <summary>
    ''' The same three history values as iVKKSt, kept for the single VKK at the start of the range
    ''' that feeds output 2.
    ''' </summary>
    Private GoodJoVKK1 As Integer
    Private BadJoVKK1 As Integer
    Private SpStatusVKK1 As Integer
    ''' <summary>
    ''' Seconds since midnight taken in FB_Init; the auto-init delay of input 9 is measured from it.
    ''' </summary>
    Private StartZeit As Integer
    ''' <summary>
    ''' Becomes True once the one-time auto-init has run, or has been found disabled because the
    ''' delay is below 1. After that, input 9 and the time reading are skipped.
    ''' </summary>
    Private AutoInitOK As Boolean = False

    ''' <summary>
    ''' These values index the Categories array at the end of the class, whose names are listed in
    ''' the same order; IN_Parameter_Description(-1) uses control, value 8.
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

    ''' <summary>
    ''' Members without explicit values count up from 0, so FB_Jahreswechsel is 14. FB_Bildwechsel
    ''' restarts at 30, making FB_Startabgeschlossen 31 and FB_LAST 36, and leaving 15 to 29 unused.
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

    ''' <summary>
    ''' Getter and setter keep no state, so a read yields the default 0 and any assigned value is
    ''' discarded.
    ''' </summary>
    Property FB_Paused As Int32 Implements IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Int32)
        End Set
    End Property

    ReadOnly Property FB_Threaded As Int32 Implements IFB.FB_Threaded
        Get
            Return 0           ' 0 - Kein Threading; 1 Threading
        End Get
    End Property

    ''' <summary>
    ''' Must run before FB_Execute, because it fills m_IN and m_Out, allocates iVKKSt and sets
    ''' VOKVERS_OK, all of which the cycle depends on. Bedingung is not used here.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        Dim i As Int32
        Dim j As Int32
        Dim VOKVERS As Int32
        Dim VOKBUILD As Int32
        Dim VOKSUBBUILD As Int32
        Dim VOKMAXIP_STATUS As Int32
        Dim VOKTAGS As Int32
        Dim iNew As Int32

        ' Each binding goes into the same slot number it has in IN_P or Out_P, so m_IN(n)
        ' corresponds to IN_P(n).
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next

        'Parameter aufzählen
        AusgangNr = 1
        ' The history array is sized only when output 1 is bound to an array longer than 255
        ' items, which is enough to use VKK numbers 1 to 255 as direct indices.
        If m_Out(AusgangNr).Anzahl > 0 Then
            If VDF.Array_Length(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV) > 255 Then
                ReDim iVKKSt(2, 256)
            End If
        End If

        ' Pruefung, ob Mindest CALROZO Version im Projekt vorhanden ist:
        ' Mindest CALROZO Version: 11
        ' Build 0 Subbuild 4
        VOKVERS = VDF.ReadInt(999, 991)
        VOKBUILD = VDF.ReadInt(999, 992)
        VOKSUBBUILD = VDF.ReadInt(999, 993)
        VOKMAXIP_STATUS = VDF.ReadInt(999, 994)
        VOKTAGS = VDF.ReadInt(999, 995)
        iNew = VDF.ReadInt(999, 996)

        ' Any one of three conditions passes the check: version above 11, version 11 or more with
        ' build above 0, or version 11 or more with subbuild 4 or more. For example 11/0/3 fails
        ' and leaves FB_Execute disabled, while 11/0/4 or 12/0/0 pass.
        If VOKVERS > 11 Then
            VOKVERS_OK = True
        End If
        If VOKVERS >= 11 And VOKBUILD > 0 Then
            VOKVERS_OK = True
        End If
        If VOKVERS >= 11 And VOKSUBBUILD >= 4 Then
            VOKVERS_OK = True
        End If
        ' Truncated seconds since midnight; for example 08:00:00 gives 28800.
        StartZeit = Int(Now.TimeOfDay.TotalSeconds)

    End Sub
    ''' <summary>
    ''' No resources are held, so there is nothing to release.
    ''' </summary>
    Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close
    End Sub

    ''' <summary>
    ''' Carries the text of the last exception caught in FB_Execute; a successful cycle does not
    ''' clear it.
    ''' </summary>
    Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property
    ''' <summary>
    ''' Has no body, so it returns the default 0 and resets no state.
    ''' </summary>
    Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs one cycle. It clamps the VKK range from inputs 5 and 6, applies command inputs 1, 2, 3,
    ''' 7, 8 and 9 to CALROZO, then derives outputs 1 to 4 from the change in good and bad job
    ''' counts since the previous cycle. Every path returns the default 0. An exception ends the
    ''' cycle with its text in p_ErrorString, and writes made before it stay in place.
    ''' </summary>
    Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Dim Inxv As Integer
        Dim BitVal2 As Object
        Dim BitInt As Integer
        Dim VKK_Start As Integer
        Dim VKK_End As Integer
        Dim ii As Integer
        Dim i As Object
        Dim k As Object
        Dim Restschreiben As Boolean
        Dim VKKReadOnly As Integer
        Dim VKKWithDislocations As Boolean
        Dim VKKWithError As Boolean
        Dim ErrorVkkGood As Integer
        Dim ErrorVkkBad As Integer
        Dim Time As Integer
        Dim VKKAutoInit As Integer
        Dim w1 As Boolean
        Dim w2 As Boolean

        Try
            If FB_Paused = -1 Then Exit Function
            If Not VOKVERS_OK Then
                Exit Function
            End If
            ' Initvars
            VKK_Start = 1
            ii = 0
            VKK_End = 255
            VKKReadOnly = 15

            Restschreiben = False ' Flag, ob ungesendete Ausgänge > State = 2 gesendet
            VKKWithDislocations = False ' Flag VKK mit Verschiebungen Gut / Schlecht
            VKKWithError = False ' Flag VKK nur fehlerhafte Verschiebgungen

            VKKAutoInit = 0

            ' Time is refreshed only while auto-init is pending. Because it counts seconds since
            ' midnight, a reading below StartZeit means the day has rolled over. StartZeit then
            ' moves to the new reading so the delay starts again; for example StartZeit 86390 and
            ' Time 5 give StartZeit 5.
            If Not AutoInitOK Then
                Time = Int(Now.TimeOfDay.TotalSeconds)
                If Time < StartZeit Then
                    StartZeit = Time
                End If
            End If

            EingangNr = 5
            ' A non-empty constant takes priority over a bound variable, and the variable is read
            ' only when Anzahl exceeds 7. A constant that is not numeric makes CInt throw, which
            ' ends the cycle in the Catch.
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                VKK_Start = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 7 Then
                VKK_Start = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If
            ' Clamp to 1 to 255, so 0 becomes 1 and 300 becomes 255.
            If VKK_Start < 1 Then VKK_Start = 1
            If VKK_Start > 255 Then VKK_Start = 255

            ' ii is the first 16-bit selection word touching VKK_Start, since word w covers VKK
            ' w*16+1 to w*16+16. For example VKK_Start 40 gives Fix(39/16) = 2, the word for VKKs
            ' 33 to 48. A start of 16 or less keeps ii at 0.
            If VKK_Start > 16 And VKK_Start < 256 Then
                ii = Fix((VKK_Start - 1) / 16)
                If ii > 15 Then ii = 15
            End If

            EingangNr = 6
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                VKK_End = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 7 Then
                VKK_End = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If
            ' An end below 1 falls back to the start, and an end before the start is raised to it,
            ' so the range always holds at least one VKK. For example, start 20 with end 10 gives
            ' only VKK 20.
            If VKK_End < 1 Then VKK_End = VKK_Start
            If VKK_End > 255 Then VKK_End = 255
            If VKK_End < VKK_Start Then VKK_End = VKK_Start

            ' VKKReadOnly is the last selection word to process. End 100 gives Fix(99/16) = 6,
            ' which covers VKKs 97 to 112. An end of 16 or less leaves it at its default 15, so
            ' words 0 to 15 are all processed.
            If VKK_End > 16 And VKK_End < 256 Then
                VKKReadOnly = Fix((VKK_End - 1) / 16)
                If VKKReadOnly > 15 Then VKKReadOnly = 15
            End If

            EingangNr = 1
            ' Input 1 is a one-shot command bit. When set, every VKK in the range with status
            ' above 1 goes to status 1, and the bit is written back to 0 so the command acts once.
            ' If the selection array (input 4) has more than 15 items, its words ii to VKKReadOnly
            ' are set to -1, which turns all sixteen bits on to match the new states.
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    For BitInt = VKK_Start To VKK_End
                        If CALROZO.GetVKKStat(BitInt) > 1 Then
                            CALROZO.SetVkkStat(BitInt, 1)
                        End If
                    Next
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)

                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 0 Then
                        If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) > 15 Then
                            For BitInt = ii To VKKReadOnly
                                VDF.WriteArrayItem(m_IN(EingangNr).GR, m_IN(EingangNr).PV, BitInt, -1)
                            Next
                        End If
                    End If
                End If
            End If

            EingangNr = 2
            ' Input 2 is the opposite command: status 1 becomes 2 across the range, the bit is
            ' cleared, and the covered selection words are set to 0, with all bits off.
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    For BitInt = VKK_Start To VKK_End
                        If CALROZO.GetVKKStat(BitInt) = 1 Then
                            CALROZO.SetVkkStat(BitInt, 2)
                        End If
                    Next
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)

                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 0 Then
                        If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) > 15 Then
                            For BitInt = ii To VKKReadOnly
                                VDF.WriteArrayItem(m_IN(EingangNr).GR, m_IN(EingangNr).PV, BitInt, 0)
                            Next
                        End If
                    End If
                End If
            End If

            EingangNr = 3
            ' Input 3 applies the selection array. In each covered word, bit k stands for VKK
            ' i*16+k+1. A set bit moves a VKK from a status above 1 to 1, and a clear bit moves
            ' status 1 to 2. A VKK at status 0 is left unchanged by either branch.
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)

                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 0 Then
                        If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) > 15 Then
                            For i = ii To VKKReadOnly
                                BitVal2 = VDF.ReadArrayItem(m_IN(EingangNr).GR, m_IN(EingangNr).PV, CInt(i))
                                For k = 0 To 15
                                    ' Tests bit k of the word; for example word 2 with bit 5 set
                                    ' maps to VKK 2*16+5+1 = 38. Whole words are processed, so
                                    ' VKKs that share a word with the range but lie outside
                                    ' VKK_Start to VKK_End are changed too.
                                    w1 = CBool(BitVal2 And 2 ^ k)
                                    BitInt = CInt(i * 16 + k + 1)
                                    If w1 Then
                                        If CALROZO.GetVKKStat(BitInt) > 1 Then
                                            CALROZO.SetVkkStat(BitInt, 1)
                                        End If
                                    Else
                                        If CALROZO.GetVKKStat(BitInt) = 1 Then
                                            CALROZO.SetVkkStat(BitInt, 2)
                                        End If
                                    End If
                                Next
                            Next

                        End If
                    End If
                End If
            End If

            'Cleanen von VKK Jobs
            EingangNr = 7
            ' Input 7 calls the three Clear methods for every VKK in the range once, then resets
            ' its command bit.
            If m_IN(EingangNr).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1) = 1 Then
                    For BitInt = VKK_Start To VKK_End
                        CALROZO.ClearVkkBadjobs(BitInt)
                        CALROZO.ClearVkkGoodjobs(BitInt)
                        CALROZO.ClearVkkWritejobs(BitInt)
                    Next
                    VDF.WriteBitB(m_IN(EingangNr).GR, m_IN(EingangNr).PV, m_IN(EingangNr).Offset, 1, 0, 0)
                End If
            End If

            'Restart der VKK
            EingangNr = 8
            ' Input 8 holds a single VKK number. A number from 1 to 243 whose status is above 0
            ' gets status 3, and the input is written back to 0 so the restart is issued once. For
            ' a number outside that window, or a VKK at status 0, the input keeps its value and is
            ' checked again next cycle.
            If m_IN(EingangNr).Anzahl > 15 Then
                BitInt = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                If BitInt > 0 And BitInt < 244 Then
                    Inxv = CALROZO.GetVkkStat(BitInt)
                    If Inxv > 0 Then
                        CALROZO.SetVkkStat(BitInt, 3)

                        VDF.WriteInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV, 0, 0)
                    End If
                End If
            End If

            'Auto init nach Sekunden ohne Fehler
            EingangNr = 9
            ' Input 9 gives the auto-init delay in seconds, as a constant or a bound variable, and
            ' a delay below 1 disables auto-init for good. Otherwise, once more than that many
            ' seconds have passed since StartZeit, the selection array is applied as for input 3
            ' and the range's job counters are cleared, only once. For example StartZeit 3600 with
            ' delay 30 fires at Time 3631.
            If Not AutoInitOK Then
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    VKKAutoInit = CInt(m_IN(EingangNr).Konstante)
                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    VKKAutoInit = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                End If
                If VKKAutoInit < 1 Then
                    AutoInitOK = True
                End If
                If VKKAutoInit > 0 And Time > StartZeit + VKKAutoInit Then
                    EingangNr = 4
                    If m_IN(EingangNr).Anzahl > 0 Then
                        If VDF.Array_Length(m_IN(EingangNr).GR, m_IN(EingangNr).PV) > 15 Then
                            For i = ii To VKKReadOnly
                                BitVal2 = VDF.ReadArrayItem(m_IN(EingangNr).GR, m_IN(EingangNr).PV, CInt(i))
                                For k = 0 To 15
                                    w2 = CBool(BitVal2 And 2 ^ k)
                                    BitInt = CInt(i * 16 + k + 1)
                                    If w2 Then
                                        If CALROZO.GetVKKStat(BitInt) > 1 Then
                                            CALROZO.SetVkkStat(BitInt, 1)
                                        End If
                                    Else
                                        If CALROZO.GetVKKStat(BitInt) = 1 Then
                                            CALROZO.SetVkkStat(BitInt, 2)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                    For BitInt = VKK_Start To VKK_End
                        CALROZO.ClearVkkBadjobs(BitInt)
                        CALROZO.ClearVkkGoodjobs(BitInt)
                        CALROZO.ClearVkkWritejobs(BitInt)
                    Next
                    AutoInitOK = True
                End If
            End If
            ' From here on Restschreiben is True, so outputs 3 and 4 are written to 0 whenever
            ' they are written and their fault flag is not raised.
            VKKWithDislocations = False
            VKKWithError = False
            Restschreiben = True

            ' Ausgänge setzen
            ' Restausgang
            AusgangNr = 1
            ' Output 1 is the per-VKK status array, indexed by VKK number. Each cycle takes the
            ' differences between the current good and bad counts and iVKKSt rows 0 and 1, then
            ' updates those rows, so each delta covers exactly one cycle. The first cycle compares
            ' against 0 and so sees the full counts as new.
            If m_Out(AusgangNr).Anzahl > 0 Then
                If VDF.Array_Length(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV) > 255 Then
                    For BitInt = VKK_Start To VKK_End
                        Inxv = CALROZO.GetVKKStat(BitInt)
                        ErrorVkkGood = CALROZO.GetVkkGoodJobs(BitInt) - iVKKSt(0, BitInt)
                        ErrorVkkBad = CALROZO.GetVkkBadJobs(BitInt) - iVKKSt(1, BitInt)
                        iVKKSt(0, BitInt) = CALROZO.GetVkkGoodJobs(BitInt)
                        iVKKSt(1, BitInt) = CALROZO.GetVkkBadJobs(BitInt)
                        ' A VKK at status 1 reports 1. At a status above 1, new good jobs lift a
                        ' report below 2 to 2 and bring a report of 3 or 4 back to 2. New bad jobs
                        ' together with new good jobs report 3 and raise VKKWithDislocations; new
                        ' bad jobs alone report 4 and raise VKKWithError. For example good 10 to
                        ' 12 and bad 2 to 3 at status 2 give deltas 2 and 1, so 3. With no change,
                        ' the previous report stays.
                        If Inxv = 1 Then iVKKSt(2, BitInt) = 1

                        If Inxv > 1 Then
                            If ErrorVkkGood > 0 Then
                                If iVKKSt(2, BitInt) < 2 Then iVKKSt(2, BitInt) = 2
                                If iVKKSt(2, BitInt) > 2 Then
                                    Restschreiben = True
                                    iVKKSt(2, BitInt) = 2
                                End If
                            End If
                            If ErrorVkkBad > 0 And ErrorVkkGood > 0 Then
                                Inxv = 3
                                iVKKSt(2, BitInt) = 3
                                VKKWithDislocations = True
                            ElseIf ErrorVkkBad > 0 And ErrorVkkGood < 1 Then
                                Inxv = 4
                                iVKKSt(2, BitInt) = 4
                                VKKWithError = True
                            End If
                        End If
                        ' The array item is written only when it differs, so unchanged VKKs cause
                        ' no write.
                        If VDF.ReadArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, BitInt) <> iVKKSt(2, BitInt) Then
                            VDF.WriteArrayItem(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, BitInt, iVKKSt(2, BitInt))
                        End If

                    Next
                End If

            End If

            ' Ausgang erste VKK - Status
            AusgangNr = 2
            ' Output 2 applies the same status rules to VKK_Start alone, using GoodJoVKK1,
            ' BadJoVKK1 and SpStatusVKK1, and writes its result every cycle. Its fault flags add
            ' to those raised for output 1. If VKK_Start changes between cycles, the first delta
            ' is taken against the previous VKK's counts.
            If m_Out(AusgangNr).Anzahl > 0 Then
                BitInt = VKK_Start
                Inxv = CALROZO.GetVKKStat(BitInt)
                ErrorVkkGood = CALROZO.GetVkkGoodJobs(BitInt) - GoodJoVKK1
                ErrorVkkBad = CALROZO.GetVkkBadJobs(BitInt) - BadJoVKK1
                GoodJoVKK1 = CALROZO.GetVkkGoodJobs(BitInt)
                BadJoVKK1 = CALROZO.GetVkkBadJobs(BitInt)
                If Inxv = 1 Then SpStatusVKK1 = 1

                If Inxv > 1 Then
                    If ErrorVkkGood > 0 Then
                        If SpStatusVKK1 < 2 Then SpStatusVKK1 = 2
                        If SpStatusVKK1 > 2 Then
                            SpStatusVKK1 = 2
                            Restschreiben = True
                        End If
                    End If

                    If ErrorVkkBad > 0 And ErrorVkkGood > 0 Then
                        Inxv = 3
                        SpStatusVKK1 = 3
                        VKKWithDislocations = True
                    ElseIf ErrorVkkBad > 0 And ErrorVkkGood < 1 Then
                        Inxv = 4
                        SpStatusVKK1 = 4
                        VKKWithError = True
                    End If
                End If
                VDF.WriteInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, SpStatusVKK1, 0)
            End If

            ' Störung VKK mit Verschiebungen
            AusgangNr = 3
            ' Output 3 becomes 1 only when it is bound with Anzahl 1 and some VKK showed both new
            ' good and new bad jobs this cycle; in every other case it is written 0.
            If m_Out(AusgangNr).Anzahl = 1 Then
                If VKKWithDislocations Then
                    VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                ElseIf Restschreiben Then
                    VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                End If
            ElseIf Restschreiben Then
                VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
            End If

            ' Störung
            AusgangNr = 4
            ' Output 4 is written only when bound with Anzahl 1. It is 1 when some VKK had new bad
            ' jobs without new good jobs, and 0 otherwise.
            If m_Out(AusgangNr).Anzahl = 1 Then
                If VKKWithError Then
                    VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 1, 0)
                ElseIf Restschreiben Then
                    VDF.WriteBitB(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV, m_Out(AusgangNr).Offset, 1, 0, 0)
                End If
            End If
        Catch ex As Exception
            ' The message stays readable through FB_ErrorText until a later exception overwrites
            ' it.
            p_ErrorString = ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' This overload has no body and returns the default 0. The cycle logic lives in the
    ''' parameterless FB_Execute, which works from the bindings stored by FB_Init.
    ''' </summary>
    Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Fixed identification strings reported to the host.
    ''' </summary>
    ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "John Doe"
        End Get
    End Property
    ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2019 Sample Controls AG. www.samplecontrols.example"
        End Get
    End Property
    ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.2.2"
        End Get
    End Property

    ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2019.10.01"
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 without performing any check.
    ''' </summary>
    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Sums the character codes of t, takes the square root and assigns it to an Integer, which
    ''' rounds to the nearest value. For example "AB" gives 65+66 = 131, whose root is about 11.45,
    ''' so the result is "11". An empty string returns an empty string. Only the characters matter,
    ''' not their order, so reordered strings give the same result.
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim s As Integer = 0
        For i As Integer = 0 To t.Length - 1
            s += Asc(t.Substring(i, 1))
        Next
        s = Math.Sqrt(s)
        Return s.ToString
    End Function
    ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name, indices 0 to 8 describe the nine inputs in order, and
    ''' any other index returns "Value".
    ''' </summary>
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.control)
                Case 0
                    Return "off (all)"
                Case 1
                    Return "on (all)"
                Case 2
                    Return "set selection"
                Case 3
                    Return "selection"
                Case 4
                    Return "first VKK"
                Case 5
                    Return "last VKK"
                Case 6
                    Return "reset VKK counters"
                Case 7
                    Return "restart VKK (No.)"
                Case 8
                    Return "auto.init.sec."
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Declared type of each input; any index not listed is reported as INT.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT" ' Off all
                Case 1 : Return "BIT" ' On all
                Case 2 : Return "BIT" ' Set selection
                Case 3 : Return "Array of INT" 'Selection
                Case 4 : Return "BYTE" ' first VKK
                Case 5 : Return "BYTE" ' last VKK
                Case 6 : Return "BIT" ' reset VKK counters
                Case 7 : Return "INT" ' restart VKK
                Case 8 : Return "INT" ' auto.init.sec
                Case Else : Return "INT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Inputs 0 and 1 report 2, and every other index reports 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property


    ReadOnly Property IN_Parameter_Length As Int32 Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get

            ' Indices past 3 return an empty description.
            Select Case Index
                Case 0
                    Return "VKK's status"
                Case 1
                    Return "first VKK status"
                Case 2
                    Return "errors"
                Case 3
                    Return "disturbance"
                Case Else
                    Return ""

            End Select
        End Get
    End Property
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "Array of INT" ' VKK's status
                Case 1
                    Return "INT" ' first VKK status
                Case 2
                    Return "BIT" ' Fehler
                Case 3
                    Return "BIT" ' Störung
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Int32 Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            ' Every index returns 0, including those past 3.
            Select Case Index
                Case 0, 1, 2, 3
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length As Int32 Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Stored for the host; FB_Execute does not read it.
    ''' </summary>
    Property FB_Condition As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Fixed value -1 reported to the host.
    ''' </summary>
    ReadOnly Property FB_ConditionMust As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property
    Property FB_LanguageID As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property
    ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' German text for C_Deutsch; English for C_Englisch and for any other language ID.
            Select Case m_LanguageID
                Case FB_Interfaces.Lannetec.Language.C_Deutsch
                    Return "VKK Status verwalten"
                Case FB_Interfaces.Lannetec.Language.C_Englisch
                    Return "manage VKK status"
                Case Else
                    Return "manage VKK status"
            End Select
        End Get
    End Property
    Property FB_Name As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Property FB_NR As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property
    'Schreibt/Liest Timeout
    Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Fixed capability flags reported to the host.
    ''' </summary>
    ReadOnly Property FB_Available_in_CE As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32 As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    Private m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored, so every index reads and writes the same stored object.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal value As Object)
            m_MainForm = value
        End Set
    End Property

    ''Connections
    Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal value As IVDF)
            m_VDF = value
        End Set
    End Property

    ''' <summary>
    ''' CALROZO and VDF must be assigned before FB_Init and FB_Execute, which call through them
    ''' without checking for Nothing. An unassigned VDF makes FB_Init throw to its caller, while in
    ''' FB_Execute the exception is caught into p_ErrorString.
    ''' </summary>
    Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal value As IVOK)
            m_CALROZO = value
        End Set
    End Property

    Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal value As IDEBUG)
            m_DEBUG = value
        End Set
    End Property

    Property VISAMVB() As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal value As IVISAMVB)
            m_VISAMVB = value
        End Set
    End Property


    ''' <summary>
    ''' Order must follow CategorieType, whose values are used as indices here; for example control,
    ''' value 8, selects "control".
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

End Class
