' Computes a running minimum, maximum and average of one integer input for a host that drives it
' through the Visam IFB interface. VDF must be assigned before FB_Init, because FB_Init and
' FB_Execute read and write process data only through it. FB_Init copies the host slot arrays into
' m_IN and m_Out, then either restores or seeds min and max. Each FB_Execute call then reads the
' value, applies a pending reset, updates min and max with their change bits, and folds samples
' into the average, either on a millisecond timer held in StartTime or on value changes tracked
' through altWert. The remaining properties describe parameters, texts and capabilities to the
' host, and GetNow supplies the clock with estimated milliseconds on Windows CE.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    'Enumerators

    Private Enum CategorieType
        ''' <summary>
        ''' Order must match the Categories array, because a member's numeric value is used as an
        ''' index into it; data_management (2) yields "data_management".
        ''' </summary>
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
    ''' Members without an explicit value take 0 to 14; FB_Bildwechsel onward are fixed at 30 to 36,
    ''' leaving a gap in the numbering.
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
        FB_Startabgeschlossen = 31
        FB_Beenden = 32
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum

    'Default Werte
    Private m_VDF As Visam.IVDF
    Private m_DEBUG As Visam.IDEBUG
    Private m_CALROZO As Visam.IVOK
    Private m_VISAMVB As Visam.IVISAMVB
    Private m_Timeout As Integer = 1000
    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean
    Private Helper As Boolean

    'Languages
    Private m_LanguageID As Integer

    Private m_Condition As Integer


    'Running Time
    Private m_FB_RunningTime As Long
    'Zuordnung
    Private m_FB_NR As Integer


    'Local Variables
    Private m_IN(255) As Visam.IFB.PV_Struct
    ''' <summary>
    ''' Both slot arrays hold indices 0 to 255, and FB_Init copies the host arrays into them element
    ''' by element. Slots 1 to 6 of m_Out carry min, min change bit, max, max change bit, average
    ''' and average change bit, one above the matching Out_Parameter_Description index.
    ''' </summary>
    Private m_Out(255) As Visam.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB MinMaxAv INT"
    ''' <summary>
    ''' Counts reported to the host; they match the three input descriptions (0 to 2) and the six
    ''' output descriptions (0 to 5).
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 3
    Private m_Out_Parameter_Length As Integer = 6

    Dim m_min As Integer
    Dim m_max As Integer
    Dim m_mittelwert As Integer
    ''' <summary>
    ''' Last value counted into the average in change-driven mode. On every restart it is set to -1
    ''' or 0, whichever differs from the current value, so the next Execute counts that value as a
    ''' change.
    ''' </summary>
    Dim altWert As Integer
    ''' <summary>
    ''' Running sum and sample count for the average; both return to 0 on reset, when the average
    ''' leaves the 16-bit range and in the error handler.
    ''' </summary>
    Dim Summe As Integer
    Dim Anzahl As Integer
    ''' <summary>
    ''' Earliest time for the next timed average sample; FB_Init sets it to the current time, so the
    ''' first sample is taken on the first Execute after that moment.
    ''' </summary>
    Dim StartTime As Date
    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Dim Wert As Integer
    ''' <summary>
    ''' Value of TickCount Mod 1000 recorded right after a seconds rollover on Windows CE;
    ''' Milliseconds measures the elapsed part of the second from it.
    ''' </summary>
    Dim MilliSeconds_offset As Integer

    Dim Categories() As String = New String() {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    ' Form
    Dim m_MainForm As Object 'cMyForm


#Region "Constructor"

    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; nothing in this class clears it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

#End Region

#Region "cFB_Methods"

    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the host slot arrays, then establishes min and max. If the stored max exceeds the
    ''' stored min, those values are resumed; otherwise both collapse to the current input value and
    ''' are written back. Example: stored min 10 and max 50 keep the range, while stored 0 and 0
    ''' restart it at the current value.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        Dim MaxWert As Integer
        Dim MinWert As Integer
        Dim Taktzeit As Integer
        'Init der FB-Variablen fuer die Adress-Verwaltung in der FB_Base
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' Slot 1 is the measured value; despite the local's name, this reading seeds min, max and
        ' the average sentinel.
        If m_IN(1).Anzahl > 0 Then
            Taktzeit = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
        End If
        ' Integer outputs are touched only when their Anzahl exceeds 15. Otherwise MinWert and
        ' MaxWert stay 0, and the Else branch below reseeds from the input.
        If m_Out(1).Anzahl > 15 And m_Out(3).Anzahl > 15 Then
            MinWert = VDF.ReadInt(m_Out(1).GR, m_Out(1).PV)
            MaxWert = VDF.ReadInt(m_Out(3).GR, m_Out(3).PV)
        End If
        ' With an average output present, altWert is chosen to differ from the current value (-1
        ' for 0, else 0), so change-driven averaging counts the first reading.
        If m_Out(5).Anzahl > 15 Then
            'Mittelwert init
            If Taktzeit = 0 Then

                altWert = -1
            Else
                altWert = 0
            End If
            Summe = 0
            Anzahl = 0
        End If
        If MaxWert > MinWert Then
            m_min = MinWert
            m_max = MaxWert
        Else
            m_min = Taktzeit
            m_max = Taktzeit
            If m_Out(1).Anzahl > 15 Then
                VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_min, 0)
            End If
            If m_Out(3).Anzahl > 15 Then
                VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, m_max, 0)
            End If
        End If

        ' Starts the timed-average schedule; on Windows CE this first GetNow call also initialises
        ' the millisecond offset.
        StartTime = GetNow()
    End Sub

    ''' <summary>
    ''' Both message helpers show whatever is in strMessageboxtext and differ only in the icon
    ''' style.
    ''' </summary>
    Private Sub ShowMSG_Info()
        Dim strMessage As String = strMessageboxtext

        MsgBox(strMessage, MsgBoxStyle.Information)
    End Sub

    Private Sub ShowMSG_Error()
        Dim strMessage As String = strMessageboxtext

        MsgBox(strMessage, MsgBoxStyle.Critical)
    End Sub

    Public Sub FB_Close() Implements Visam.IFB.FB_Close
        'nach Exceute noch aufgerufen
    End Sub

    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
        'nach Exceute noch aufgerufen
    End Function

    ''' <summary>
    ''' Runs one cycle: it reads the value and trigger time, handles a reset, updates min and max,
    ''' then the average. A reset reseeds min and max from the current value before the comparisons,
    ''' so those comparisons then find no change in that cycle.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Dim Reset As Integer
        Dim isChanged As Boolean

        Try
            If FB_Paused = True Then
                Exit Function
            End If
            ' vdf1 is the average trigger time in ms. A non-empty constant in slot 3 takes
            ' precedence over a variable, and a constant that CInt cannot convert leaves 0, which
            ' selects change-driven averaging.
            Dim vdf1 As Integer = 0
            If m_IN(1).Anzahl > 0 Then
                Wert = VDF.ReadInt(m_IN(1).GR, m_IN(1).PV)
            End If
            If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                Try
                    vdf1 = CInt(m_IN(3).Konstante)
                Catch ex As Exception

                End Try
            Else
                If m_IN(3).Anzahl > 0 Then
                    vdf1 = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                End If
            End If

            ' Slot 2 is a reset bit. When it is set, min, max and average are reseeded from the
            ' current value and the bit is cleared here so the reset acts once. The new min and
            ' max are written out and both change bits are cleared.
            If m_IN(2).Anzahl > 0 Then
                'Reset
                Reset = VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1)
                If Reset = 1 Then
                    'Init des min-max-Werttes mit dem aktuellen Taktzeitwert
                    m_min = Wert
                    m_max = Wert
                    m_mittelwert = Wert
                    altWert = Wert
                    If Wert = 0 Then

                        altWert = -1
                    Else
                        altWert = 0
                    End If
                    Summe = 0
                    Anzahl = 0
                    VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                    If m_Out(1).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                    End If
                    If m_Out(2).Anzahl > 0 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If
                    If m_Out(3).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                    End If
                    If m_Out(4).Anzahl > 0 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 0, 0)
                    End If
                End If
            End If
            'min-max-Werte fuer den Taktzeitwert ermitteln 
            'zunaechst m_min, da kleinste Zahl
            If Wert < m_min Then
                ' A new minimum is written out and its change bit is set to 1; in this class only
                ' the reset branch clears that bit again, so it stays set across later cycles.
                m_min = Wert
                If m_Out(1).Anzahl > 15 Then
                    VDF.WriteInt(m_Out(1).GR, m_Out(1).PV, m_min, 0)
                End If
                If m_Out(2).Anzahl > 0 Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                End If
            End If
            If Wert > m_max Then
                ' Same pattern for a new maximum, using slots 3 and 4.
                m_max = Wert
                If m_Out(3).Anzahl > 15 Then
                    VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, m_max, 0)
                End If
                If m_Out(4).Anzahl > 0 Then
                    VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                End If
            End If

            ' The average runs only if its output is wide enough. With a positive trigger time, a
            ' sample is taken once the current time passes StartTime, and the next deadline
            ' becomes that moment plus vdf1 ms. With 0 or less, a sample is taken whenever the
            ' value differs from altWert.
            If m_Out(5).Anzahl > 15 Then
                isChanged = False
                If vdf1 > 0 Then
                    If DateTime.Compare(GetNow, StartTime) > 0 Then
                        ' Time is up, publish value
                        isChanged = True
                        StartTime = GetNow
                        StartTime = StartTime.AddMilliseconds(vdf1)
                    End If
                Else
                    If Wert <> altWert Then
                        isChanged = True
                    End If
                End If
                'Mittelwert
                If isChanged = True Then

                    ' Summe is an Integer, so under VB's default overflow checking a sum past its
                    ' range throws, and the Catch block restarts the average.
                    Summe = Summe + Wert
                    Anzahl = Anzahl + 1
                    altWert = Wert
                    isChanged = False
                    ' Summe / Anzahl is a floating division, and CInt rounds half to even: a sum
                    ' of 7 over 2 samples gives 3.5 and yields 4, while a sum of 5 over 2 gives
                    ' 2.5 and yields 2.
                    m_mittelwert = CInt(Summe / Anzahl)
                    ' If the average leaves the 16-bit signed range, it restarts from the current
                    ' value with an empty sum, the same way a reset does.
                    If m_mittelwert > 32767 Or m_mittelwert < -32768 Then
                        m_mittelwert = Wert
                        If Wert = 0 Then

                            altWert = -1
                        Else
                            altWert = 0
                        End If
                        Summe = 0
                        Anzahl = 0
                    End If

                    ' The average change bit is set on every timed sample. In change-driven mode
                    ' it is set only when the new average differs from the value currently in slot
                    ' 5, so that read must stay before the WriteInt below.
                    If m_Out(6).Anzahl > 0 Then
                        If vdf1 > 0 Then
                            VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                        Else
                            If m_mittelwert <> VDF.ReadInt(m_Out(5).GR, m_Out(5).PV) Then
                                VDF.WriteBitB(m_Out(6).GR, m_Out(6).PV, m_Out(6).Offset, 1, 1, 0)
                            End If
                        End If
                    End If
                    VDF.WriteInt(m_Out(5).GR, m_Out(5).PV, m_mittelwert, 0)
                End If
            End If

        Catch ex As Exception
            ' Any exception, including a failed VDF call or an overflow, is recorded for
            ' FB_ErrorText, and averaging restarts from the last read value; min and max are left
            ' as they were.
            p_ErrorString = ex.ToString
            'Fehlerbehandlung, Initialisieren der Werte auf irgendwelche Werte
            m_mittelwert = Wert
            If Wert = 0 Then
                altWert = -1
            Else
                altWert = 0
            End If
            Summe = 0
            Anzahl = 0
        End Try
    End Function

#Region "GetNow for WinCE"
    ''' <summary>
    ''' Runs once, guarded by MIlliSecondsInitialized, and only on Windows CE. It busy-waits until
    ''' Now.Second changes, which can block for up to about a second, then records the tick position
    ''' of that rollover.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If MIlliSecondsInitialized = True Then
            Exit Sub
        End If
        MIlliSecondsInitialized = True
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim i0 As Integer = 0
            Dim i1 As Integer = 0
            i0 = Now.Second
            i1 = i0
            Do While i1 = i0
                i1 = Now.Second
            Loop
            ' TickCount can be negative after it wraps, so 1000 is added to the remainder.
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If


    End Sub
    ''' <summary>
    ''' Estimates the milliseconds since the last seconds rollover as the distance from the recorded
    ''' offset to the current TickCount Mod 1000, wrapping by 1000 and clamping to 0..999.
    ''' </summary>
    Private Function Milliseconds() As Integer

        Dim i As Integer

        Dim mytick As Integer
        mytick = System.Environment.TickCount Mod 1000
        If mytick < 0 Then
            mytick = mytick + 1000
        End If

        ' Example: offset 340 and tick remainder 100 give 1000 + 100 - 340 = 760 ms. Equal
        ' values give 0.
        If mytick >= MilliSeconds_offset Then
            i = mytick - MilliSeconds_offset
        Else
            i = 1000 + mytick - MilliSeconds_offset
        End If

        If i < 0 Then i = 0
        If i > 999 Then i = 999

        Milliseconds = i

    End Function
    ''' <summary>
    ''' Set on the first InitMilliSeconds call, so the rollover wait happens only once per instance.
    ''' </summary>
    Dim MIlliSecondsInitialized As Boolean
    ''' <summary>
    ''' On Windows CE, returns Date.Now plus the estimated milliseconds and initialises the offset
    ''' on first use; elsewhere it returns Date.Now unchanged. FB_Init and FB_Execute use it for the
    ''' average timer.
    ''' </summary>
    Function GetNow() As Date

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

            InitMilliSeconds()

            Dim i As Date
            i = Date.Now
            i = i.AddMilliseconds(Milliseconds)
            GetNow = i
        Else
            Return Date.Now
        End If

    End Function
#End Region

    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute

    End Function

#End Region

#Region "Property FB General"
    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "J. Doe u. Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.example-automation.example"

        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.0.7"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2016.07.20"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the Asc code of each character, takes the square root and rounds it with CInt: "AB"
    ''' gives 65 + 66 = 131, a root of about 11.45, and the result "11". An empty string returns an
    ''' empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim rc As Integer
        For i As Integer = 0 To t.Length - 1
            rc = rc + Asc(t.Substring(i, 1))
        Next
        rc = CInt(Math.Sqrt(rc))
        Return rc.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Indices 0 and 2 are integer inputs and index 1 is the reset bit; any other index reports
    ''' BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type

        Get
            Select Case Index
                Case 0 : Return "INT"
                Case 1 : Return "BIT"
                Case 2 : Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get

    End Property

    ''' <summary>
    ''' Only the value input (index 0) is Variable; every other index, including the trigger time,
    ''' reports Fest.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional

        Get
            Select Case Index
                Case 0
                    Return Visam.IFB.IFB_Parameter_Optional.Variable
            End Select
            Return Visam.IFB.IFB_Parameter_Optional.Fest

        End Get

    End Property

    ''' <summary>
    ''' Index -1 returns the category name instead of a parameter description.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description

        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.data_management)
                Case 0
                    Return "Value"
                Case 1
                    Return "Reset"
                Case 2
                    Return "Av.trig.time (ms)"
                Case Else
                    Return ""
            End Select
        End Get

    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Even indices are the three integer outputs and odd indices are their change bits; indices
    ''' outside 0 to 5 also report BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 1, 3, 5
                    Return "BIT"
                Case 0, 2, 4
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select

        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "Min value"
                Case 1
                    Return "Min change flank"
                Case 2
                    Return "Max value"
                Case 3
                    Return "Max change flank"
                Case 4
                    Return "Average value"
                Case 5
                    Return "Average Change flank"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Min and max outputs and their change bits (0 to 3) are Optional; the average pair and any
    ''' other index report Fest.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3
                    Return Visam.IFB.IFB_Parameter_Optional.Optional
            End Select
            Return Visam.IFB.IFB_Parameter_Optional.Fest
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Stored for the host only; FB_Execute does not consult it.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            Return Visam.IFB.IFB_Parameter_Must.MUSS
        End Get
    End Property

    Public Property FB_LanguageID() As Integer Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Language 0 gives the German text; 1 and any other ID give English.
            Select Case m_LanguageID
                Case 0 : Return "Min- Max- Mittel- Wert"
                Case 1 : Return "Min- Max- Average values"
                Case Else
                    Return "Min- Max- Average values"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1000 from m_Timeout; this class only stores it for the host.
    ''' </summary>
    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property


    ''' <summary>
    ''' The capability flags are constants: available on Windows CE and Win32, no 64-bit requirement
    ''' and no GUI.
    ''' </summary>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is ignored; the getter and setter work on the single stored m_MainForm.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before FB_Init or FB_Execute, which access the process data only through
    ''' it.
    ''' </summary>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the following interface references are stored for the host and not used elsewhere
    ''' in this class.
    ''' </summary>
    Public Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As Visam.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As Visam.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As Visam.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As Visam.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property




#End Region
End Class
