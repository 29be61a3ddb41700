' Implements a function block that checks whether every integer in an address range of the VDF
' store is equal, either to a given compare value or to the first value read, and drives
' equal/unequal bit outputs and a value output from that result. FB_Init copies the parameter
' descriptors into m_IN and m_Out, and FB_Execute reads its inputs from them on each call. The
' last written result is kept in fields across calls, so outputs are only rewritten when it
' changes or when no hold time is set. An optional hold time in milliseconds keeps the equal
' state, then reverts to the unequal outputs and sets the done bits. GetNow supplies the clock,
' with a millisecond correction on WinCE.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean

    '############ FB-Configuration ##################
    Private Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Integer
    Public Property FB_Paused As Integer Implements IFB.FB_Paused
            Get

            End Get

            Set(ByVal value As Integer)

            End Set
        End Property
    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
            Get
                Return 0
            End Get
        End Property
    ''' <summary>
    ''' Copies each descriptor into the slot with the same index, so FB_Execute must find the inputs
    ''' in m_IN slots 1 to 7 and the outputs in m_Out slots 1 to 5; an array with more than 256
    ''' entries raises an index error here.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, Bedingung As Integer) Implements IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1

            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub
    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; it is only replaced when a later
    ''' call throws or a caller sets FB_ErrorText.
    ''' </summary>
    Dim p_ErrorString As String = ""
    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Both arrays persist between calls and are read by FB_Execute on every run; entries FB_Init
    ''' does not fill keep their default values.
    ''' </summary>
    Dim m_IN(255) As IFB.PV_Struct
    Dim m_Out(255) As IFB.PV_Struct


    Dim m_Name As String = "CALLARO FB Compare_INT_Block"

    ''' <summary>
    ''' Reported to the host through IN_Parameter_Length and Out_Parameter_Length; they match the
    ''' index ranges described by the parameter description properties.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 7
    Dim m_Out_Parameter_Length As Integer = 5

    ''' <summary>
    ''' Comparison state: ErsterW is reset on every FB_Execute call so the first value read in the
    ''' range becomes the reference, while NeuWert and Gleich keep the latest value and result.
    ''' </summary>
    Dim ErsterW As Boolean = False
    Dim ErstWert As Integer
    Dim NeuerW As Boolean = False
    Dim NeuWert As Integer
    Dim Inx As Integer
    Dim Gleich As Boolean = False
    Dim EingangNr As Integer
    Dim AusgangNr As Integer
    Dim EqWwert As Integer
    Dim UnEqWwert As Integer
    ''' <summary>
    ''' True while a hold time is running; while set, FB_Execute skips the range scan and the output
    ''' writes for the compare result.
    ''' </summary>
    Dim ImpLaeuft As Boolean = False
    ''' <summary>
    ''' SpeichAusgWert and SpeichGleich record the last value and result written; SpeichGleich
    ''' starts at -1 so the first call always writes the outputs whichever result it finds.
    ''' </summary>
    Dim SpeichAusgWert As Integer
    Dim SpeichGleich As Integer = -1
    Dim StartTime As DateTime
    ''' <summary>
    ''' Milliseconds within the second at which TickCount was sampled right after a second boundary,
    ''' in the range 0 to 999; set once by InitMilliSeconds.
    ''' </summary>
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' Indexed by the CategorieType values below, so entry 2 is "data_management", the category
    ''' IN_Parameter_Description returns for index -1.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling", "handling_input_ass"}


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

    ''' <summary>
    ''' Reads the range bounds, step, compare value and hold time, scans the range, then writes
    ''' outputs. Missing or reversed bounds end the call without writing anything. Any exception
    ''' ends the call and is stored as the error text.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute


        Dim Adr_von As Short : Dim Adr_zu As Short
        Dim PV_Off_von As Short : Dim PV_Off_zu As Short
        Dim Count As Boolean
        Dim Step1 As Short = 1
        Dim StepT As Short = 0
        Dim Helper As Boolean
        Dim adr_inx As Short
        Dim pv_offset, gr_offset As Short
        Dim CV_Wert As Short

        Count = False
        Helper = False

        Try
            ' FB_Paused as shown always reads as the default, so this exit is only taken if the
            ' getter returns -1.
            If FB_Paused = -1 Then Exit Function

            ErsterW = False

            EingangNr = 1  ' von Adresse
            ' An input counts as connected to an address only when its Anzahl exceeds 15;
            ' otherwise the call ends here with no outputs touched.
            If m_IN(EingangNr).Anzahl > 15 Then
                Adr_von = m_IN(EingangNr).GR
                PV_Off_von = m_IN(EingangNr).PV
            Else
                Exit Function
            End If

            EingangNr = 2 ' zu Adresse
            If m_IN(EingangNr).Anzahl > 15 Then
                Adr_zu = m_IN(EingangNr).GR
                PV_Off_zu = m_IN(EingangNr).PV
            Else
                Exit Function
            End If
            ' A start address block above the end block leaves the range undefined, so nothing is
            ' compared or written.
            If Adr_von > Adr_zu Then
                Exit Function
            End If

            ' adr_inx is the count of positions from the start to the end address with 256
            ' positions per block, used as the upper bound of the scan loop.
            adr_inx = 0
            If Adr_zu = Adr_von Then
                ' Same block: the distance is the offset difference, e.g. offsets 10 and 40 give
                ' 30.
                adr_inx = PV_Off_zu - PV_Off_von
            ElseIf Adr_zu > Adr_von Then
                Dim tb As Short
                Dim t As Short

                ' Different blocks: the rest of the start block, plus full blocks between, plus
                ' the end offset; e.g. 2/250 to 4/10 gives 6 + 256 + 10 = 272.
                tb = 256 - PV_Off_von
                t = PV_Off_zu

                If Adr_zu > Adr_von + 1 Then
                    adr_inx = (Adr_zu - Adr_von - 1) * 256
                End If
                adr_inx = adr_inx + tb + t

            End If

            EingangNr = 3 ' Step
            ' A non-empty constant takes precedence over an address; with neither, Step1 stays 1,
            ' and values below 1 are raised to 1 so the loop always advances.
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                Step1 = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                Step1 = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If
            If Step1 < 1 Then Step1 = 1

            EingangNr = 4 ' CV_Wert
            ' Count is set only when a compare value is supplied; otherwise each value is compared
            ' with the first value read in the range.
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                CV_Wert = CInt(m_IN(EingangNr).Konstante)
                Count = True
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                CV_Wert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                Count = True
            End If

            ' Hold time in milliseconds; with neither a constant nor an address it stays 0 and no
            ' hold is started.
            EingangNr = 7 ' StepTime
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                StepT = CInt(m_IN(EingangNr).Konstante)
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                StepT = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If

            ' The scan walks offsets within a block and carries into the next block when the
            ' offset passes 255; e.g. block 2, offset 254 with step 4 becomes block 3, offset 2.
            gr_offset = Adr_von
            pv_offset = PV_Off_von
            If Not ImpLaeuft Then
                ' Step1 is used both as the loop step and as the offset increment, so the counter
                ' and the address advance together.
                For Inx = 0 To adr_inx Step Step1
                    If pv_offset > 255 Then
                        gr_offset += 1
                        pv_offset -= 256
                    End If
                    ' Stops before any read with a block or offset outside 0 to 255.
                    If gr_offset > 255 OrElse pv_offset > 255 Then Exit For
                    If gr_offset <= Adr_zu Or pv_offset <= PV_Off_zu Then

                        ' The first value read becomes the reference ErstWert and also the default
                        ' equal output value when input 5 is not read.
                        If ErsterW = False Then
                            ErstWert = VDF.ReadInt(gr_offset, pv_offset)
                            NeuWert = ErstWert
                            ErsterW = True
                            EqWwert = ErstWert
                        Else
                            NeuWert = VDF.ReadInt(gr_offset, pv_offset)
                        End If

                        ' The first mismatch sets Gleich to False and ends the scan, so one
                        ' differing value makes the whole range unequal.
                        If Count = True Then
                            If NeuWert = CV_Wert Then
                                Gleich = True
                            Else
                                Gleich = False
                                Exit For
                            End If
                        ElseIf ErsterW = True Then
                            If ErstWert = NeuWert Then
                                Gleich = True
                            Else
                                Gleich = False
                                Exit For
                            End If
                        End If
                    End If

                    ' Ends the scan once the end address is reached even when the loop bound would
                    ' allow another step.
                    If gr_offset >= Adr_zu And pv_offset >= PV_Off_zu Then

                        Exit For
                    End If
                    ' Not wrapped here; the wrap to the next block happens at the top of the next
                    ' pass.
                    pv_offset += Step1
                Next
            End If
            ' Equal_Value
            If m_Out(3).Anzahl > 15 Then
                ' Input 5 is only read when the value output is connected; without a constant or
                ' address, the first value from the scan stays as the equal value.
                EingangNr = 5 ' Equal-Wert
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    EqWwert = CInt(m_IN(EingangNr).Konstante)

                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    EqWwert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)

                End If
                EingangNr = 6 ' UnEqual-Wert
                ' Default unequal value: 0 when the equal value is non-zero, otherwise -1, so the
                ' two values differ unless input 6 supplies one.
                If EqWwert <> 0 Then
                    UnEqWwert = 0
                Else
                    UnEqWwert = -1
                End If
                If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                    UnEqWwert = CInt(m_IN(EingangNr).Konstante)

                ElseIf m_IN(EingangNr).Anzahl > 15 Then
                    UnEqWwert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)

                End If
            End If
            ' While a hold is running the compare result is ignored, so outputs stay in the equal
            ' state until the time passes.
            If Not ImpLaeuft Then
                If Gleich = True Then

                    ' With a hold time set, outputs are only rewritten when the stored output
                    ' value or the result changes. With StepT 0 they are written on every call.
                    If SpeichAusgWert <> EqWwert Or SpeichGleich <> 1 Or StepT = 0 Then
                        ' Bit outputs are written only when their Anzahl is exactly 1; the equal
                        ' bit is set and the unequal bit cleared.
                        If m_Out(1).Anzahl = 1 Then 'Bit ausgang EQ
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                        End If

                        If m_Out(2).Anzahl = 1 Then 'Bit ausgang invers UnEq
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        End If

                        If m_Out(3).Anzahl > 15 Then 'Value Ausgang
                            VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, EqWwert, 0)
                        End If
                        ' Records what was written so the next call with the same result and value
                        ' can skip the writes when a hold time is set.
                        SpeichAusgWert = EqWwert
                        SpeichGleich = 1
                        ' Starts the hold: the end time is now plus StepT milliseconds, e.g. a
                        ' StepT of 500 ends the hold half a second after this call.
                        If StepT > 0 Then
                            StartTime = GetNow()
                            StartTime = StartTime.AddMilliseconds(StepT)
                            ImpLaeuft = True
                        End If
                        ' Without a hold the done bits are set at once; with a hold they wait
                        ' until it expires.
                        If ImpLaeuft = False Then Helper = True
                    End If
                Else
                    ' Writes the unequal state: equal bit cleared, unequal bit set, and the
                    ' unequal value to the value output.
                    If SpeichAusgWert <> UnEqWwert Or SpeichGleich <> 0 Or StepT = 0 Then
                        If m_Out(1).Anzahl = 1 Then 'Bit ausgang EQ
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If

                        If m_Out(2).Anzahl = 1 Then ' Bit Ausgang UnEqual
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If
                        If m_Out(3).Anzahl > 15 Then 'Value Ausgang
                            VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, UnEqWwert, 0)
                        End If
                        SpeichAusgWert = UnEqWwert
                        SpeichGleich = 0
                        ' The unequal case never starts a hold, so the done bits are set on the
                        ' same call.
                        Helper = True

                    End If

                End If
            End If
            ' Checked after the compare step, so a hold started on this call is tested at once but
            ' only ends on a later call once the end time has passed.
            If ImpLaeuft = True Then
                If GetNow() > StartTime Then


                    ' On expiry the outputs go to the unequal state, but SpeichGleich stays 1, so
                    ' the next equal result with the same value does not rewrite outputs when
                    ' StepT is above 0.
                    ImpLaeuft = False
                    Dim lo As Object
                    lo = UnEqWwert
                    If m_Out(1).Anzahl = 1 Then 'Bit ausgang EQ
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    End If

                    If m_Out(2).Anzahl = 1 Then 'Bit ausgang invers UnEq
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                    End If

                    If m_Out(3).Anzahl > 15 Then 'Value Ausgang
                        VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, UnEqWwert, 0)
                    End If
                    Helper = True
                End If
            End If
            ' Done bits are set while the inverted done bit is cleared; they are never reset in
            ' this block.
            If Helper = True Then
                If m_Out(4).Anzahl = 1 Then ' Bit Ausgang Zeit vorbei
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                End If
                If m_Out(5).Anzahl = 1 Then ' Bit Ausgang Zeit vorbei invers
                    VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 0, 0)
                End If
                ' Helper here is the local variable; the field of the same name is hidden inside
                ' this method.
                Helper = False
            End If

        Catch ex As Exception
            ' Errors do not propagate; the host reads the text through FB_ErrorText.
            p_ErrorString = ex.ToString
        End Try


    End Function


    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute

    End Function

    ''' <summary>
    ''' Runs its body once per instance, guarded by the static flag, and only on WinCE.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static m_Milliseconds_inited As Boolean
        If m_Milliseconds_inited = True Then
            Exit Sub
        End If
        m_Milliseconds_inited = True


        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

            'Threshmanager will haben, das FBs immer aufgerufen werden.
            'Um das WinCE-Problem der Millisekunden zu lösen "wartet"
            'der FB diese Wartezeit ab

            Dim cur_seconds As Integer = 0
            Dim new_seconds As Integer = 0

            ' Busy-waits until the seconds value changes, so the TickCount sample below is taken
            ' just after a second boundary.
            cur_seconds = Now.Second
            new_seconds = cur_seconds

            While new_seconds = cur_seconds
                'synchronisation
                new_seconds = Now.Second
            End While

            'Jetzt ist oberhalb der Sekundenwechsel erfolgt
            MilliSeconds_offset = System.Environment.TickCount Mod 1000

            ' TickCount goes negative after it wraps, so 1000 is added to the remainder here and
            ' in Milliseconds.
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns milliseconds since the second boundary recorded by InitMilliSeconds, from TickCount
    ''' modulo 1000 less the offset, clamped to 0 to 999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim v As Integer

        v = System.Environment.TickCount Mod 1000
        If v < 0 Then
            v = v + 1000
        End If
        If v >= MilliSeconds_offset Then
            Milliseconds = v - MilliSeconds_offset

        Else
            ' Handles wrap past the boundary: with offset 300 and a current remainder of 100 the
            ' result is 1000 + 100 - 300 = 800.
            Milliseconds = 1000 + v - MilliSeconds_offset
        End If
        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999

    End Function

    ''' <summary>
    ''' On WinCE the millisecond part is added to Date.Now, giving hold-time checks sub-second
    ''' resolution; elsewhere Date.Now is returned unchanged.
    ''' </summary>
    Public Function GetNow() As Date
        'Spezialfall für Threshmanagerkonstrukt mit WINCE ohne Runter
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            'Threshmanager will haben, das FBs immer aufgerufen werden.
            'Um das WinCE-Problem der Millisekunden zu lösen "wartet"
            'der FB diese Wartezeit ab
            InitMilliSeconds()

            GetNow = Date.Now
            GetNow = GetNow.AddMilliseconds(Milliseconds())
        Else
            GetNow = Date.Now

        End If

    End Function




    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get
    End Property
    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2018 Example Automation GmbH. www.automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version

        Get
            Return "1.0.0.2"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Sums the character codes of the text and returns the rounded square root as text; e.g. "AB"
    ''' gives 65 + 66 = 131, whose root 11.45 rounds to "11". An empty string returns an empty
    ''' string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim crc As Integer

        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        ' CInt rounds to the nearest integer, with halves going to the even value.
        crc = CInt(Math.Sqrt(crc))
        Return crc.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Every index, including ones outside 0 to 6, reports INT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6
                    Return "INT"

                Case Else

                    Return "INT"

            End Select
        End Get
    End Property
    ''' <summary>
    ''' The first two inputs, the range bounds, return 2 and all others return 0, so the bounds are
    ''' marked differently from the optional inputs.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1
                    Return 2

                Case 2, 3, 4, 5, 6
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index n describes the input FB_Execute reads from m_IN slot n + 1, e.g. index 2 "step" is
    ''' slot 3; index -1 returns the category name instead.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(2)

                Case 0
                    Return "from address"
                Case 1
                    Return "to address"
                Case 2
                    Return "step (adr.)"
                Case 3
                    Return "compare value"
                Case 4
                    Return "Equal out value"
                Case 5
                    Return "UnEqual out value"
                Case 6
                    Return "out time / mode"
                Case Else
                    Return "Value"
            End Select
        End Get

    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Index n describes m_Out slot n + 1: slots 1, 2, 4 and 5 are bits, slot 3 is the integer
    ''' value output.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case 3, 4
                    Return "BIT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index 3 and 4 are the done bits that FB_Execute sets only after the outputs are written
    ''' without a hold or when a hold expires.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "all equal"
                Case 1
                    Return "NOT equal"
                Case 2
                    Return "Value"
                Case 3
                    Return "done"
                Case 4
                    Return "done neg."
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' The equal, unequal and value outputs return 1; the done outputs and anything beyond return
    ''' 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get

            Select Case Index
                Case 0, 1, 2
                    Return 1
                Case 3, 4
                    Return 0
                Case Else
                    Return 0
            End Select

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    Public Property FB_Condition As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust As Integer Implements IFB.FB_ConditionMust
        Get
            'wird in UTIL-Klasse abgefragt, ob Bedingung erfüllt ist.
            Return -1
        End Get
    End Property


    Public Property FB_LanguageID As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Language 0 gives the German text; any other ID falls back to English.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "INT-Block Vergleicher"
                Case 1
                    Return "INT-block comparing"
                Case Else
                    Return "INT-block comparing"
            End Select
        End Get
    End Property
    Public Property FB_Name As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property FB_NR As Integer Implements IFB.FB_NR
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
    Public ReadOnly Property FB_Available_in_CE As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_GUI As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    Dim m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' FB_Execute reads and writes all block data through this object, so it must be set before the
    ''' first call; an unset object leads to an exception that is stored as the error text.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
