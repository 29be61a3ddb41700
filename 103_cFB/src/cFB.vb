' Implements a pulse generator behind the IFB interface. The caller sets the VDF link, passes
' parameter descriptors to FB_Init, then calls the parameterless FB_Execute repeatedly. Each call
' reads an enable bit and runs a small state machine in OnBit and OffBit. That machine toggles an
' output bit after ON and OFF times in milliseconds, counts ON phases and can stop after a set
' number of them. Times come from GetNow, which on Windows CE adds milliseconds derived from
' Environment.TickCount. The remaining properties report parameter types, descriptions and fixed
' capabilities.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    ''' <summary>
    ''' Member order must match the Categories array, because IN_Parameter_Description uses an enum
    ''' value as the array index.
    ''' </summary>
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
    ''' Members count up from 0 to FB_Jahreswechsel = 14, then restart at 30, so
    ''' FB_Startabgeschlossen is 31 and FB_LAST is 36.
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

    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    Private m_Timeout As Int32 = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Int32
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Int32
    Private m_Condition As Int32
    Private m_FB_RunningTime As Int64
    Private m_FB_NR As Int32
    ''' <summary>
    ''' Fixed 256-slot stores filled by FB_Init. FB_Execute reads slots 1 to 4 of the inputs and
    ''' slots 1 and 2 of the outputs.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB ON/OFF Pulse"
    Private m_IN_Parameter_Length As Int32 = 4
    Private m_Out_Parameter_Length As Int32 = 2
    ''' <summary>
    ''' OnBit and OffBit encode the state: both 0 means idle, OnBit = -1 is the ON phase and OffBit
    ''' = -1 is the OFF phase.
    ''' </summary>
    Private OnBit As Int32
    Private OffBit As Int32
    ''' <summary>
    ''' Number of ON phases started since the enable flag was last seen false.
    ''' </summary>
    Private onZaehler As Int32
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private HilfsBit As Boolean = False
    Private Nachlauf As Boolean = False
    ''' <summary>
    ''' Enable flag. It is refreshed only when m_IN(1).Anzahl &gt; 0; otherwise it keeps its last
    ''' value, which starts as False.
    ''' </summary>
    Private TonMerker As Boolean = False
    Private ON_Zeitwert As Int32 = 1
    Private OFF_Zeitwert As Int32 = 1
    Private Anzahl_ON As Int32 = 0
    ''' <summary>
    ''' Holds the end of the current phase, not its start.
    ''' </summary>
    Private StartTime As Date
    Private MilliSeconds_offset As Integer


    ''' <summary>
    ''' Index i must name the CategorieType member with value i.
    ''' </summary>
    Private Categories As String() = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", _
                "management_ratios", "timer", "control", "handling_input_ass"}


    Property FB_ErrorText As String Implements Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property


    Public Property FB_Paused As Int32 Implements Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Int32)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded As Int32 Implements Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Assigns each element into the fixed arrays at the same index. Either array must have at most
    ''' 256 elements, since m_IN and m_Out only have slots 0 to 255.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByVal Bedingung As Int32) Implements Lannetec.IFB.FB_Init
        Dim i As Int32
        Dim i2 As Int32

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next i

        For i2 = 0 To Out_P.Length - 1
            m_Out(i2) = Out_P(i2)
        Next i2
    End Sub

    Public Sub FB_Close() Implements Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Int32 Implements Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Called once per cycle, so the phases are only as precise as the calling rate. A phase ends
    ''' on the first call after its deadline.
    ''' </summary>
    Public Function FB_Execute() As Int32 Implements Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = -1 Then Exit Function
            If m_IN(1).Anzahl > 0 Then
                ' Reading on every call makes the enable flag follow the VDF bit. The bit is also
                ' cleared by this method when a pulse count limit is reached.
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    TonMerker = True
                Else
                    TonMerker = False
                End If
            End If

            If TonMerker = True Then
                ' Idle while enabled starts a new ON phase: read the times and limit, set the
                ' output, count the pulse and set the deadline.
                If OnBit = 0 And OffBit = 0 Then
                    OnBit = -1

                    ' A non-empty constant wins over the VDF variable. A non-numeric constant
                    ' makes CInt throw, and the Catch below records it.
                    If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                        ON_Zeitwert = CInt(m_IN(2).Konstante)
                    Else
                        If m_IN(2).Anzahl > 15 Then ON_Zeitwert = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
                    End If

                    ' Zero or negative times are raised to 1 ms, so a phase never has a deadline
                    ' in the past.
                    If ON_Zeitwert < 1 Then ON_Zeitwert = 1

                    ' If neither source applies, Anzahl_ON keeps its previous value. A value of 0
                    ' or less means no limit, because the limit test needs Anzahl_ON > 0.
                    If Not m_IN(4).Konstante Is Nothing AndAlso m_IN(4).Konstante.Length > 0 Then
                        Anzahl_ON = CInt(m_IN(4).Konstante)
                    Else
                        If m_IN(4).Anzahl > 15 Then Anzahl_ON = VDF.ReadInt(m_IN(4).GR, m_IN(4).PV)
                    End If


                    If m_Out(1).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If

                    ' The counter includes the phase now starting. The first pulse after enabling
                    ' writes 1 to m_Out(2).
                    onZaehler = onZaehler + 1
                    If m_Out(2).Anzahl > 31 Then
                        VDF.WriteDint(m_Out(2).GR, m_Out(2).PV, onZaehler, 0)
                    End If


                    ' Example: an ON time of 500 ms begun at 10:00:00.000 ends on the first call
                    ' strictly after 10:00:00.500.
                    Me.StartTime = GetNow()
                    Me.StartTime = Me.StartTime.AddMilliseconds(ON_Zeitwert)
                End If

                ' This also runs in the same call that started the phase, but the deadline
                ' normally has not passed yet then.
                If OnBit = -1 And OffBit = 0 Then
                    If GetNow() > Me.StartTime Then
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If
                        OnBit = 0
                        OffBit = -1

                        ' jetzt off-Zeit prüfen
                        If Anzahl_ON > 0 And onZaehler >= Anzahl_ON Then
                            ' With Anzahl_ON = 3, the third ON phase ends with onZaehler = 3. The
                            ' block returns to idle without an OFF phase.
                            If onZaehler >= Anzahl_ON Then
                                OnBit = 0
                                OffBit = 0
                                If m_IN(1).Anzahl > 0 Then
                                    ' Clearing the enable bit in VDF makes the next call take the
                                    ' disabled branch, which zeroes onZaehler. A new burst needs
                                    ' the bit set again.
                                    VDF.WriteBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1, 0, 0)
                                End If
                                Exit Function
                            End If
                        End If

                        ' The OFF time is read again at the start of each OFF phase, so changes
                        ' take effect from the next cycle.
                        If Not m_IN(3).Konstante Is Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                            OFF_Zeitwert = CInt(m_IN(3).Konstante)
                        Else
                            If m_IN(3).Anzahl > 15 Then OFF_Zeitwert = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                        End If

                        If OFF_Zeitwert < 1 Then OFF_Zeitwert = 1
                        Me.StartTime = GetNow()
                        Me.StartTime = Me.StartTime.AddMilliseconds(OFF_Zeitwert)
                    End If
                End If

                ' At the end of the OFF phase the output is set to 1 at once. The next call then
                ' finds the idle state and starts the timed ON phase, counting it.
                If OffBit = -1 Then
                    If GetNow() > Me.StartTime Then
                        OnBit = 0
                        OffBit = 0
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                        End If
                    End If
                End If
            Else
                ' The disabled state resets all phase state and the counter and drives the output
                ' to 0 on every call.
                OnBit = 0
                OffBit = 0
                onZaehler = 0
                If m_Out(1).Anzahl = 1 Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                End If

            End If

        Catch ex As Exception
            ' The full exception text is stored for FB_ErrorText. State fields keep whatever
            ' values they had when the exception was thrown.
            p_ErrorString = ex.ToString
        End Try
    End Function


    ''' <summary>
    ''' Computes MilliSeconds_offset once per instance, since a Static local in an instance method
    ''' is kept per instance. Later calls return at once.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static OffsetMilliSeconds As Boolean
        Dim lastsec As Integer
        Dim sec As Integer

        If True = OffsetMilliSeconds Then Exit Sub

        OffsetMilliSeconds = True

        ' ---------------------------------------------------------
        ' on windows CE the system time is given in  
        ' milliseconds by the function "GetTickCount" only.
        ' which gives the number of milliseconds since the device started
        ' This function does not include millisecond information 
        ' for the Now function. 
        ' -----------------------------------------------------------
        ' On Windows CE the system time is given in  
        ' milliseconds by the function "GetTickCount" only.
        ' So here the sub calculates an offset for computation of
        ' milliseconds in TimeOfDay()
        ' -----------------------------------------------------------

        If PlatformID.WinCE = Environment.OSVersion.Platform Then
            ' milliseconds aren't given by "now" under windowsce.
            lastsec = 0 : sec = 0
            ' Busy-waits until the seconds value of Now changes, which can block the calling
            ' thread for up to about one second on the first call.
            lastsec = Now.Second
            sec = lastsec
            ' wait for down-count of system-time to get seconds in sync.
            Do Until sec <> lastsec
                sec = Now.Second
            Loop
            ' Environment.TickCount turns negative after it wraps, and Mod then gives a negative
            ' remainder, hence 1000 is added.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset = MilliSeconds_offset + 1000
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds elapsed since the last whole second, as estimated from the tick
    ''' remainder relative to the offset taken at a second boundary. The clamp keeps the result in 0
    ''' to 999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim tickMs As Integer, ms As Integer
        tickMs = Environment.TickCount Mod 1000
        If tickMs < 0 Then tickMs = tickMs + 1000
        ' With offset 300, a remainder of 750 gives 450 ms, and a remainder of 100 gives 1000 +
        ' 100 - 300 = 800 ms. Equal values give 0.
        If tickMs >= MilliSeconds_offset Then
            ms = tickMs - MilliSeconds_offset
        Else
            ms = 1000 + tickMs - MilliSeconds_offset
        End If
        If ms < 0 Then ms = 0
        If ms > 999 Then ms = 999
        Return ms
    End Function

    ''' <summary>
    ''' FB_Execute uses this for every deadline. On Windows CE it initializes the offset on first
    ''' use and adds 0 to 999 ms to DateTime.Now; elsewhere DateTime.Now is used unchanged.
    ''' </summary>
    Function GetNow() As DateTime
        If System.PlatformID.WinCE = Environment.OSVersion.Platform Then
            InitMilliSeconds()
            Dim ret As DateTime
            ret = DateTime.Now
            ret = ret.AddMilliseconds(Milliseconds())
            Return ret
        Else
            Return DateTime.Now
        End If
    End Function

    Public Function FB_Execute(ByRef IN_P() As Lannetec.IFB.PV_Struct, ByRef Out_P() As Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Int32 Implements Lannetec.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor As String Implements Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright As String Implements Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Vendor GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.10.07"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Int32 Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes, takes the square root and converts the result to Int32 by
    ''' rounding. Example: "AB" gives 65 + 66 = 131, whose root of about 11.45 becomes "11". An
    ''' empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        Dim summe As Int32
        If t.Length = 0 Then Return ""

        For i = 0 To t.Length - 1
            summe = summe + Microsoft.VisualBasic.Asc(t.Substring(i, 1))
        Next

        summe = System.Math.Sqrt(summe)
        Return summe.ToString
    End Function


    Public ReadOnly Property FB_RunningTime As Long Implements Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the state bit and indexes 1 to 3 are the two times and the count. Any other index
    ''' reports "BIT".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Int32) As String Implements Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 ' IN(0)
                    Return "BIT"
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 2 for indexes 0 to 2. Every other index yields False converted to Int32, which is 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Int32) As Int32 Implements Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2
                    Return 2
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.IN_Parameter_Description

        Get
            Select Case Index
                Case -1
                    ' CategorieType.impulse_signal_gen has value 5, so this returns Categories(5),
                    ' "impulse_signal_gen". Index -1 is the category query rather than a
                    ' parameter.
                    Return Categories(CategorieType.impulse_signal_gen)
                Case 0
                    Return "state"
                Case 1
                    Return "ON time ms"
                Case 2
                    Return "OFF time ms"
                Case 3
                    Return "count"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Four inputs match the descriptions at indexes 0 to 3.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length As Int32 Implements Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the signal bit and index 1 is the DINT pulse counter. FB_Execute writes m_Out(2)
    ''' with WriteDint only when its Anzahl exceeds 31.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Int32) As String Implements Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "DINT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Lannetec.IFB.Out_Parameter_Description

        Get
            Select Case Index
                Case 0
                    Return "signal"
                Case 1
                    Return "on count"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only index 0 returns 2; every other index gives False, which converts to 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Int32) As Int32 Implements Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return False
                Case 2
                    Return False
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Two outputs match the signal and on-count descriptions.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Length As Int32 Implements Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition As Int32 Implements Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust As Int32 Implements Lannetec.IFB.FB_ConditionMust
        Get
            Return 1
        End Get
    End Property

    Public Property FB_LanguageID As Int32 Implements Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description As String Implements Lannetec.IFB.FB_Description
        Get
            ' Only ID 0 selects the German text; every other value, including unknown IDs, gives
            ' the English one.
            Select Case m_LanguageID
                Case 0 'Deutsch
                    Return "Ein-/Aus Takgeber"
                Case 1 'Englisch
                    Return "On/Off pulse"
                Case Else
                    Return "On/Off pulse"
            End Select
        End Get

    End Property

    Public Property FB_Name As String Implements Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR As Int32 Implements Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout As Int32 Implements Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Int32)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE As Boolean Implements Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32 As Boolean Implements Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded As Boolean Implements Lannetec.IFB.FB_64BitNeeded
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
    Property FB_MainForm(Form) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FB_Execute runs, since every read and write goes through it. A missing
    ''' link surfaces only as an exception text in FB_ErrorText.
    ''' </summary>
    Public Property VDF As Lannetec.IVDF Implements Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO As Lannetec.IVOK Implements Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG As Lannetec.IDEBUG Implements Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB As Lannetec.IVISAMVB Implements Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
