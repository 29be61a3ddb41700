' Implements a step signal generator block. The host calls FB_Init once with input and output
' variable descriptors, then calls FB_Execute cyclically, as FB_ConditionMust requests. While the
' enable bit is set, each elapsed delay moves the output up by the step value until it reaches the
' maximum, then back down to the minimum, giving a triangle ramp. A reset bit zeroes the output
' and clears the enable bit. Parameters come either from constant strings, made culture-correct by
' DezFormat, or from process variables read and written through the VDF interface. Step timing
' uses GetNow, which on Windows CE adds millisecond resolution derived from the tick counter.
Option Explicit On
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
    ''' Copies of the descriptors passed to FB_Init, indexed by slot. FB_Execute reads input slots 1
    ''' to 6 and output slots 1 and 2. Each slot's Anzahl is the size check that decides whether the
    ''' slot is read or written, and whether it is handled as REAL (32) or INT (16).
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Step value"

    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 2

    ''' <summary>
    ''' Set to 1 when the current culture parses "." as the decimal separator, otherwise 0. FB_Init
    ''' sets it and DezFormat reads it.
    ''' </summary>
    Private DezTrenZ As Short = 0
    Private PFlanke As Boolean
    Private PFlaBit As Boolean
    Private MFlanke As Boolean
    Private MFlaBit As Boolean
    ''' <summary>
    ''' Edge memory for the enable bit. It is set on the first cycle the bit is seen high, so the
    ''' delay is loaded and the timer armed only once per rising edge.
    ''' </summary>
    Private IFlanke As Boolean
    ''' <summary>
    ''' Current output value. While enabled it is refreshed from the output variable each cycle
    ''' before stepping, so the ramp continues from whatever value that variable holds.
    ''' </summary>
    Private AusgabeWert As Single

    ''' <summary>
    ''' Ramp direction: False steps up toward MaxWert, True steps down toward MinWert.
    ''' </summary>
    Private IntervMinus As Boolean

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    ''' <summary>
    ''' Deadline after which the next step may be taken. Each time it passes, it is rearmed
    ''' PauseZeit milliseconds ahead.
    ''' </summary>
    Private StartTime As DateTime
    Private MinWert As Single
    Private MaxWert As Single
    Private SchrittWert As Single
    Private IntervTaste As Boolean
    ''' <summary>
    ''' Marks that AusgabeWert changed in this cycle, so the outputs are written only then.
    ''' </summary>
    Private AUpdate As Boolean = False
    ''' <summary>
    ''' Step delay in milliseconds. Values below 1 are replaced by 10 before use.
    ''' </summary>
    Private PauseZeit As Integer

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Phase of the tick counter (0 to 999) at a wall-clock second boundary, measured once on
    ''' Windows CE by InitMilliSeconds.
    ''' </summary>
    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Category names, indexed by CategorieType values. IN_Parameter_Description(-1) returns one of
    ''' these.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Execution condition codes. FB_ConditionMust reports FB_Zyklisch from this set.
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
    Private Enum CategorieType As Integer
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

    Public Property FB_Paused As Integer Implements IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each descriptor into the fixed 256-slot arrays at the same index. An array longer
    ''' than 256 elements therefore raises an exception, and slots beyond the passed length keep
    ''' their earlier contents.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim z As Integer
        For z = 0 To IN_P.Length - 1
            m_IN(z) = IN_P(z)
        Next
        For z = 0 To Out_P.Length - 1
            m_Out(z) = Out_P(z)
        Next

        ' Detects the decimal separator. Because Option Strict is off, the string "3.14" is
        ' converted to Double using the current culture, so it equals 3.14 only where "." is the
        ' decimal separator.
        Dim Zahl As Double
        Zahl = 3.14
        If ("3.14" = Zahl) Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If


    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs one cycle in a fixed order: reset check, enable-edge handling, parameter and output
    ''' refresh, timed step, then output write. Any exception ends the cycle early and its text is
    ''' stored in p_ErrorString, which is exposed as FB_ErrorText. The result is 0.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try
            If FB_Paused = -1 Then Return 0
            Dim z1 As Object

            ' Slot 6 is the reset bit. When it reads 1, the direction is set to upward, the enable
            ' bit in slot 1 is written to 0, and 0 is written to the configured outputs.
            z1 = 6
            If m_IN(z1).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(z1).GR, m_IN(z1).PV, m_IN(z1).Offset, 1) = 1 Then
                    IntervMinus = False
                    If m_IN(1).Anzahl > 0 Then VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0)
                    AusgabeWert = 0
                    ' The REAL output is written only to a 32-wide variable. The INT output is
                    ' written only to a 16-wide variable, and only when the value fits the Int16
                    ' range, so 40000 would be skipped.
                    If m_Out(1).Anzahl = 32 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, AusgabeWert, 0)
                    If m_Out(2).Anzahl = 16 Then
                        If AusgabeWert >= (-32768) And AusgabeWert <= (32767) Then
                            VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, CInt(AusgabeWert), 0)
                        End If
                    End If
                End If
            End If
            ' Slot 1 is the enable bit. If its Anzahl is 0, the enable state from earlier cycles
            ' is kept.
            If m_IN(1).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    IntervTaste = True
                    ' On the rising edge only, the delay is loaded from slot 4 and the first step
                    ' is armed PauseZeit ms ahead, so the first change comes after one full delay.
                    ' A constant takes priority over a variable, and the variable is read as INT
                    ' when its Anzahl is above 15.
                    If Not IFlanke Then
                        z1 = 4
                        If Not m_IN(z1).Konstante Is Nothing AndAlso m_IN(z1).Konstante.Length > 0 Then
                            PauseZeit = CInt(m_IN(z1).Konstante)
                        ElseIf m_IN(z1).Anzahl > 15 Then
                            PauseZeit = VDF.ReadInt(m_IN(z1).GR, m_IN(z1).PV)
                        End If
                        ' On the first edge, an empty constant with no readable variable leaves
                        ' PauseZeit at 0, so it becomes 10 ms.
                        If PauseZeit < 1 Then PauseZeit = 10
                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(PauseZeit)
                        IFlanke = True
                    End If
                Else
                    ' On the falling edge, edge detection is re-armed and stepping stops.
                    ' AusgabeWert and the direction are kept.
                    IFlanke = False
                    IntervTaste = False
                End If
            End If
            ' While enabled, min (slot 2), step (slot 3) and max (slot 5) are re-read every cycle,
            ' so changes take effect at once. A non-empty constant string has priority over a
            ' 32-wide variable, and if neither exists the previous value stays.
            If IntervTaste Then
                z1 = 2
                If Not m_IN(z1).Konstante Is Nothing AndAlso m_IN(z1).Konstante.Length > 0 Then
                    Dim tObject As Object
                    tObject = m_IN(z1).Konstante
                    ' DezFormat adapts the separator before CSng, so "2,5" and "2.5" both parse as
                    ' 2.5 whichever separator the culture uses.
                    MinWert = CSng(DezFormat(tObject))
                ElseIf m_IN(z1).Anzahl = 32 Then
                    MinWert = VDF.ReadReal(m_IN(z1).GR, m_IN(z1).PV)
                End If
                z1 = 3
                If Not m_IN(z1).Konstante Is Nothing AndAlso m_IN(z1).Konstante.Length > 0 Then
                    Dim tObject As Object
                    tObject = m_IN(z1).Konstante
                    SchrittWert = CSng(DezFormat(tObject))
                ElseIf m_IN(z1).Anzahl = 32 Then
                    SchrittWert = VDF.ReadReal(m_IN(z1).GR, m_IN(z1).PV)
                End If
                z1 = 5
                If Not m_IN(z1).Konstante Is Nothing AndAlso m_IN(z1).Konstante.Length > 0 Then
                    Dim tObject As Object
                    tObject = m_IN(z1).Konstante
                    MaxWert = CSng(DezFormat(tObject))
                ElseIf m_IN(z1).Anzahl = 32 Then
                    MaxWert = VDF.ReadReal(m_IN(z1).GR, m_IN(z1).PV)
                End If

                ' The REAL output is the preferred source of the current value. The INT output is
                ' read only when no 32-wide REAL output is configured.
                If m_Out(1).Anzahl = 32 Then
                    AusgabeWert = VDF.ReadReal(m_Out(1).GR, m_Out(1).PV)
                Else
                    If m_Out(2).Anzahl = 16 Then
                        AusgabeWert = VDF.ReadInt(m_Out(2).GR, m_Out(2).PV)

                    End If
                End If
            End If
            ' Stepping happens only after the deadline passes, and a step can come no sooner than
            ' the first call after it. The deadline is rearmed here even while disabled; a rising
            ' edge arms a fresh one anyway.
            If GetNow() > StartTime Then
                If IntervTaste Then
                    If IntervMinus = False Then
                        ' Example with min 0, max 10, step 3. Going up gives 0, 3, 6, 9; then 9 is
                        ' not below 7, so the value is clamped to 10. The next elapsed delay only
                        ' flips the direction, without a write. Going down gives 7, 4, 1, then a
                        ' clamp to 0 and another flip. Each turning point therefore holds for two
                        ' delays.
                        If AusgabeWert < MaxWert - SchrittWert Then
                            AusgabeWert = AusgabeWert + SchrittWert
                            AUpdate = True
                        Else
                            If AusgabeWert <> MaxWert Then
                                AusgabeWert = MaxWert
                                AUpdate = True
                            Else
                                IntervMinus = True
                            End If
                        End If
                    Else
                        If AusgabeWert > MinWert + SchrittWert Then
                            AusgabeWert = AusgabeWert - SchrittWert
                            AUpdate = True
                        Else
                            If AusgabeWert <> MinWert Then
                                AusgabeWert = MinWert
                                AUpdate = True
                            Else
                                IntervMinus = False
                            End If
                        End If
                    End If
                End If

                ' Repeated guard, because PauseZeit is still 0 here if no rising edge has loaded
                ' it yet.
                If PauseZeit < 1 Then PauseZeit = 10
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(PauseZeit)
            End If
            ' The INT output receives CInt of the value, which rounds halves to even: 2.5 gives 2
            ' and 3.5 gives 4. Values outside the Int16 range are not written to it.
            If AUpdate = True Then
                If m_Out(1).Anzahl = 32 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, AusgabeWert, 0)
                If m_Out(2).Anzahl = 16 Then
                    If AusgabeWert >= (-32768) And AusgabeWert <= (32767) Then
                        VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, CInt(AusgabeWert), 0)
                    End If
                End If
                AUpdate = False
            End If

        Catch ex As Exception
            ' The message replaces any earlier one and is not cleared by later successful cycles.
            p_ErrorString = ex.ToString
        End Try

    End Function

    ''' <summary>
    ''' Runs once per instance because of the Static flag. On Windows CE it waits until the
    ''' wall-clock second changes, then stores where the tick counter stands within its own 1000 ms
    ''' cycle. Later tick readings can then be expressed as milliseconds past the second. On other
    ''' platforms it only sets the flag.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static has_been_initialised As Boolean

        If has_been_initialised Then Return

        has_been_initialised = True

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' Compact Framework (Windows CE)
            ' Windows CE DateTime has only 1sec resolution (ie, milliseconds are zero)

            ' synchronise to start of next second
            Dim sec As Integer = 0
            Dim sec_new As Integer = 0

            ' get current second
            sec = Now.Second

            sec_new = sec

            ' wait for second to change
            Do While (sec_new = sec)
                ' This loop spins for up to one second, blocking the caller during the first
                ' GetNow on Windows CE.
                sec_new = Now.Second
            Loop

            ' TickCount can be negative after it wraps, and Mod keeps the sign: -250 Mod 1000 is
            ' -250, which the correction below turns into 750.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000

            ' avoid negative values
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset += 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds elapsed since the last wall-clock second boundary. This assumes the
    ''' tick counter and the clock stay in step after InitMilliSeconds measured the offset.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim ms As Integer

        ms = System.Environment.TickCount Mod 1000

        ' avoid negative values
        If ms < 0 Then
            ms += 1000
        End If

        ' Gives milliseconds since the last second boundary. With offset 300, a tick phase of
        ' 750 gives 450, 100 gives 800, and 300 itself gives 0.
        If ms >= MilliSeconds_offset Then
            Milliseconds = ms - MilliSeconds_offset
        Else
            Milliseconds = 1000 + ms - MilliSeconds_offset
        End If

        ' Protect against MilliSeconds_offset being greater
        ' than current milliseconds value
        If Milliseconds < 0 Then
            Milliseconds = 0
        End If

        If Milliseconds > 999 Then
            Milliseconds = 999
        End If
    End Function

    ''' <summary>
    ''' Supplies the current time for the step deadlines. On Windows CE, InitMilliSeconds is called
    ''' first so the offset exists before Milliseconds() is added to the whole-second clock.
    ''' </summary>
    Public Function GetNow() As DateTime
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' Compact Framework (Windows CE)

            InitMilliSeconds()

            GetNow = System.DateTime.Now
            GetNow = GetNow.AddMilliseconds(Milliseconds())
        Else
            ' Framework
            GetNow = System.DateTime.Now
        End If
    End Function
    ''' <summary>
    ''' Rewrites every "." or "," to the separator chosen by DezTrenZ, so "1.5" becomes "1,5" when
    ''' DezTrenZ is 0. Strings containing neither character are returned unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String
        '************************************************************************************************
        '***   convert decimal number format                                                          ***
        '************************************************************************************************
        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If
    End Function
    ''' <summary>
    ''' Returns 0 and does nothing; the cyclic work is in the parameterless overload.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "M.Sample"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2016 Sample GmbH, www.sample.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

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
    ''' Builds a short check string by summing the character codes, rounding the square root to an
    ''' integer and returning it as text. For example, "AB" gives 65 + 66 = 131, whose square root
    ''' is about 11.45, so the result is "11". An empty string returns "", and different strings
    ''' with equal sums give the same result.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If t.Length = 0 Then Return ""

        Dim i As Integer
        Dim sum As Integer


        For i = 0 To t.Length - 1
            sum += Asc(t.Substring(i, 1))
        Next
        sum = CInt(Math.Sqrt(sum))

        Return sum.ToString
    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get

    End Property

    ''' <summary>
    ''' Reports type names for input indices 0 to 5; any other index falls back to "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "REAL"
                Case 2
                    Return "REAL"
                Case 3
                    Return "INT"
                Case 4
                    Return "REAL"
                Case 5
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 to 4 report 2, and index 5 and above report 0.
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
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index -1 reports the block's category, here Categories(5), "impulse_signal_gen". Unknown
    ''' indices give an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal index As Integer) As String Implements IFB.IN_Parameter_Description
        ' Hier wird die Beschreibung der einzelnen Eingangsparameter, so wie sie im Block-Editor angezeigt werden eingetragen
        Get

            Select Case index
                Case -1
                    Return Categories(CategorieType.impulse_signal_gen)
                Case 0
                    Return "State"
                Case 1
                    Return "Min. value"
                Case 2
                    Return "Step value"
                Case 3
                    Return "Delay"
                Case 4
                    Return "Max. value"
                Case 5
                    Return "Reset"
            End Select
            Return ""
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports REAL, index 1 INT, and any other index BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL"
                Case 1
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal index As Integer) As String Implements IFB.Out_Parameter_Description
        ' Hier wird die Beschreibung der einzelnen Ausgangsparameter, so wie sie im Block-Editor angezeigt werden eingetragen
        Get
            Select Case index
                Case 0
                    Return "value"
                Case 1
                    Return "value"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 and 1 report 1; index 2 and above report 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1
                Case 1
                    Return 1
                Case 2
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
    ''' Reports FB_Zyklisch (1). The timing in FB_Execute only advances when it is called, so call
    ''' frequency bounds the step resolution.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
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
    ''' Language 0 gives the German text; every other ID gives the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get

            Select Case m_LanguageID
                Case 0
                    Return "Signalgenerator"
                Case 1
                    Return "signal generator"

                Case Else
                    Return "signal generator"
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

    Private m_MainForm As Object
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Access object for process variables, used for every read and write in FB_Execute. If it is
    ''' unset when a slot with nonzero Anzahl is touched, the resulting exception ends that cycle
    ''' and is stored in FB_ErrorText.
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
