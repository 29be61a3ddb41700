' Implements a cyclically called on/off delay function block whose start condition is two bit
' inputs combined with AND. The host passes parameter descriptors to FB_Init and a data access
' object through VDF, then calls the parameterless FB_Execute on each cycle. Each cycle reads bits
' and a time value through VDF and writes the TON, TOFF and active bits back through it. The delay
' state is kept between calls in the HilfsBit, Nachlauf and TonMerker flags and the StartTime
' deadline, so FB_Init and VDF must be set before the first execution does any work. Time comes
' from GetNow, which on Windows CE adds a millisecond phase derived from Environment.TickCount;
' the other members describe the parameters and identity of the block to the host.
Imports FB_Interfaces.Lannetec


Public Class cFB
    Implements IFB


#Region "Privat"

    ''' <summary>
    ''' Every read and write in FB_Execute goes through this object via the VDF property. If it is
    ''' Nothing, the resulting exception is caught there and the cycle does nothing.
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
    ''' Both arrays have 256 slots, indices 0 to 255. FB_Init copies into them by matching index,
    ''' and FB_Execute reads input slots 1 to 6 and output slots 1 to 3.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Name As String = "CALLARO FB TON_AND"


    ''' <summary>
    ''' These counts are reported to the host through IN_Parameter_Length and Out_Parameter_Length.
    ''' FB_Execute does not read them.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 3

    Private m_Counter As Integer
    Private m_Flank_high As Integer
    Private m_Flank_low As Integer

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' HilfsBit is set while the on-delay is armed or running. Nachlauf is set while the off-delay
    ''' runs after the condition drops. TonMerker records that TON has already been written high, so
    ''' the write happens only once per activation.
    ''' </summary>
    Private HilfsBit As Boolean = False
    Private Nachlauf As Boolean = False
    Private TonMerker As Boolean = False
    ''' <summary>
    ''' Zeitwert holds the delay in milliseconds and is reused for the off-delay. When input 3 is
    ''' neither a constant nor sized 16 or 32, the previous value, initially 0, stays in use.
    ''' </summary>
    Private Zeitwert As Integer
    ''' <summary>
    ''' StartTime is the absolute deadline. Each phase overwrites it with GetNow plus Zeitwert, and
    ''' the deadline counts as reached once GetNow is strictly later.
    ''' </summary>
    Private StartTime As Date
    Private InSTat2 As Integer

    Public Property FB_ErrorText As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
#End Region
    Public Sub New()


    End Sub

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
    ''' Copies the host descriptors entry by entry into slots 0 onward. An array longer than 256
    ''' entries would fail on slot 256. The condition argument is not used.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements IFB.FB_Reset

    End Function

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
        FB_LayerÄnderung = 35  'wegen akt. Status Info
        FB_LAST = 36
    End Enum


    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Dim i As Integer
        Dim START As Integer = 1
        Dim hRweZusammenfassung As Integer

        Try
            If (Me.FB_Paused = -1) Then Exit Function

            Dim v, p As Integer
            v = 1
            p = 1


            ' Freigaben  ==================================================================
            'Reset
            i = 4
            ' Reset clears the flags and, if a delay was in progress, sets TON and TOFF to 0. A
            ' running delay restarts on the next active cycle.
            If (m_IN(i).Anzahl > 0) Then
                If VDF.ReadBitB(m_IN(i).GR, m_IN(i).PV, m_IN(i).Offset, 1) = 1 Then
                    If HilfsBit Or Nachlauf Or TonMerker Then
                        If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If
                    HilfsBit = False
                    Nachlauf = False
                    TonMerker = False
                End If
            End If

            'rückgabewert
            If m_Out(3).Anzahl > 0 Then
                If HilfsBit Or Nachlauf Or TonMerker Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            End If


            ' Input 5 inverts the expected level of input 1: v becomes 0 when its constant is "1"
            ' or its bound bit reads 1. A non-empty constant takes precedence over the bound bit,
            ' and a non-numeric constant makes CInt throw, which ends the cycle in the Catch.
            hRweZusammenfassung = 5
            If m_IN(hRweZusammenfassung).Konstante IsNot Nothing AndAlso m_IN(hRweZusammenfassung).Konstante.Length > 0 Then
                If CInt(m_IN(hRweZusammenfassung).Konstante) = 1 Then
                    v = 0
                End If
            ElseIf (m_IN(hRweZusammenfassung).Anzahl = 1) Then
                If (VDF.ReadBitB(m_IN(hRweZusammenfassung).GR, m_IN(hRweZusammenfassung).PV, m_IN(hRweZusammenfassung).Offset, 1)) = 1 Then
                    v = 0
                End If
            End If
            ' Input 6 inverts the expected level of input 2 in the same way, through p.
            hRweZusammenfassung = 6
            If m_IN(hRweZusammenfassung).Konstante IsNot Nothing AndAlso m_IN(hRweZusammenfassung).Konstante.Length > 0 Then
                If CInt(m_IN(hRweZusammenfassung).Konstante) = 1 Then
                    p = 0
                End If
            ElseIf (m_IN(hRweZusammenfassung).Anzahl = 1) Then
                If (VDF.ReadBitB(m_IN(hRweZusammenfassung).GR, m_IN(hRweZusammenfassung).PV, m_IN(hRweZusammenfassung).Offset, 1)) = 1 Then
                    p = 0
                End If
            End If

            ' The block runs only when input 1 is bound as a single bit. If input 2 is not bound,
            ' InSTat2 is set to p, so the AND reduces to input 1 alone.
            If m_IN(1).Anzahl = 1 Then
                If m_IN(2).Anzahl = 1 Then
                    InSTat2 = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)
                Else
                    InSTat2 = p
                End If
                If (VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = v) And (InSTat2 = p) Then
                    ' Runs on the first matching cycle only. It sets TON to 0 and TOFF to 1 at
                    ' once, then arms the deadline. It also clears Nachlauf, so a condition that
                    ' returns during the off-delay restarts the on-delay from zero.
                    If Not HilfsBit Then
                        If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)


                        HilfsBit = True
                        Nachlauf = False
                        StartTime = GetNow()
                        If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                            Zeitwert = CInt(m_IN(3).Konstante)
                        Else
                            ' Anzahl selects the width of the value: 16 reads it through ReadInt
                            ' and 32 through ReadDint, at the given GR and PV without an offset.
                            If m_IN(3).Anzahl = 16 Then Zeitwert = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                            If m_IN(3).Anzahl = 32 Then Zeitwert = VDF.ReadDint(m_IN(3).GR, m_IN(3).PV)
                        End If
                        StartTime = StartTime.AddMilliseconds(Zeitwert)
                    End If
                    ' Example: with Zeitwert 500 and the condition true at t=0, TOFF is 1
                    ' immediately. TON goes to 1 on the first cycle after t=500, so its actual
                    ' delay depends on the cycle time.
                    If (GetNow() > StartTime) Then
                        If Not TonMerker Then
                            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                            If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                            TonMerker = True
                        End If

                    End If
                Else
                    ' TonMerker is cleared on every cycle where the condition is false, so the
                    ' next activation can write TON again.
                    TonMerker = False
                    ' Only an activation that was armed starts the off-delay. TON drops at once,
                    ' TOFF stays 1, and a new deadline of now plus Zeitwert is set. Continuing the
                    ' example, if the condition drops at t=2000, TOFF stays 1 until the first
                    ' cycle after t=2500.
                    If HilfsBit Then
                        If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)

                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(Zeitwert)

                        HilfsBit = False
                        Nachlauf = True
                    End If
                End If

            End If

            ' Checked on every cycle, even when input 1 is not bound, so a running off-delay still
            ' finishes and clears both outputs.
            If Nachlauf = True Then
                If (GetNow() > StartTime) Then
                    If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    Nachlauf = False
                End If
            End If

        Catch ex As Exception

            ' The exception text is exposed through FB_ErrorText and stays there until it is
            ' overwritten. Steps after the failing one are skipped for this cycle, while the flags
            ' keep their values.
            p_ErrorString = ex.ToString
            Exit Try


        End Try
    End Function

    ''' <summary>
    ''' This is the TickCount phase, 0 to 999, recorded at a whole-second change. Milliseconds
    ''' measures from it.
    ''' </summary>
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' Indexed by the CategorieType values, so the order must match that enum.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' The Static flag makes this run once per instance. On Windows CE it spins until
    ''' DateAndTime.Now.Second changes, which can block the first GetNow call for up to about one
    ''' second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static Initialized As Boolean

        If Initialized Then Return
        Initialized = True

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim Now_Second As Integer = 0, Help_Now_Second As Integer = 0
            'Auf eine Sekundenänderung warten:
            Now_Second = DateAndTime.Now.Second
            Help_Now_Second = Now_Second
            Do
                If Help_Now_Second <> Now_Second Then Exit Do
                Help_Now_Second = DateAndTime.Now.Second
            Loop

            ' TickCount turns negative after wrapping and Mod keeps the sign, so 1000 is
            ' added to stay in 0..999.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds elapsed since the last recorded second change, modulo 1000.
    ''' Example: with an offset of 250 and a current tick phase of 100, the result is 1000 + 100 -
    ''' 250 = 850.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim Retw As Integer
        Dim LocalTick As Integer
        LocalTick = Environment.TickCount Mod 1000
        If LocalTick < 0 Then LocalTick = LocalTick + 1000

        If LocalTick >= MilliSeconds_offset Then
            Retw = LocalTick - MilliSeconds_offset
        Else
            Retw = 1000 + LocalTick - MilliSeconds_offset
        End If
        ' The clamps keep the result in 0..999, so adding it can never push the time past the next
        ' whole second.
        If Retw < 0 Then Retw = 0
        If Retw > 999 Then Retw = 999

        Return Retw
    End Function

    '' Return Now with milliseconds under WinCE
    Public Function GetNow() As Date
        ' Only on Windows CE is the millisecond phase added to Date.Now. Other platforms return
        ' Date.Now unchanged.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim d As Date = Date.Now
            d = d.AddMilliseconds(Milliseconds())
            Return d
        Else
            Return Date.Now
        End If
    End Function

    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function


    Public ReadOnly Property FB_Vendor As String Implements IFB.FB_Vendor
        Get
            FB_Vendor = "Telvidor Eltenor"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2019 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements IFB.FB_Version
        Get
            Return "1.0.0.1"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements IFB.FB_DateCreated
        Get
            Return "2019.11.05"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' The result is the integer square root, rounded, of the sum of the character codes. Example:
    ''' "AB" gives 65 + 66 = 131, and the square root of about 11.45 becomes "11". An empty string
    ''' returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        'CRC über den übergebenen Text berechnen und als Wert zurückgeben
        If t.Length = 0 Then Return ""
        Dim crc As Integer
        For i As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        ' CInt rounds to the nearest integer and sends halves to the even neighbour.
        crc = CInt(Math.Sqrt(crc))
        FB_CRC = crc.ToString
    End Function


    Public ReadOnly Property FB_RunningTime As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name, here timer. Indices 0 to 5 describe the inputs in the
    ''' order the host lists them, and any other index returns an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "state1"
                Case 1
                    Return "state2"
                Case 2
                    Return "time in ms"
                Case 3
                    Return "reset"
                Case 4
                    Return "neg.IN1-state"
                Case 5
                    Return "neg.IN2-state"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "DINT"
                Case 3
                    Return "BIT"
                Case 4
                    Return "BIT"
                Case 5
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 2 for the state1 and time entries and 0 for all other indices.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 2
                    Return 2
                Case 1, 3, 4, 5
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0, 1, 2, 3
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "TON"
                Case 1
                    Return "TOFF"
                Case 2
                    Return "active"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 for TON and TOFF and 0 for the active output and every other index.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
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
            Return 1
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
    ''' Language 0 returns the German text. Language 1 and any other value return English.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Ein-/Ausschaltverzögerung (AND)"
                Case 1
                    Return "On/Off delay (AND)"
                Case Else
                    Return "On/Off delay (AND)"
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

    Private m_MainForm As Object
    Public Property FB_MainForm(Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    ''' <summary>
    ''' FB_Execute reads this property rather than the field directly, so a new value assigned
    ''' between cycles takes effect on the next cycle.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements IFB.VDF
        Get
            Return Me.m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements IFB.CALROZO
        Get
            Return Me.m_CALROZO
        End Get
        Set(value As FB_Interfaces.Lannetec.IVOK)
            Me.m_CALROZO = value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements IFB.DEBUG
        Get
            Return Me.m_DEBUG
        End Get
        Set(value As FB_Interfaces.Lannetec.IDEBUG)
            Me.m_DEBUG = value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements IFB.VISAMVB
        Get
            Return Me.m_VISAMVB
        End Get
        Set(value As FB_Interfaces.Lannetec.IVISAMVB)
            Me.m_VISAMVB = value
        End Set
    End Property

End Class
