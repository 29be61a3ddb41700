' Implements a function block that adds up, for each of 16 switch states, how many seconds that
' state has been active, and publishes the totals on 16 DINT outputs. FB_Init copies the parameter
' descriptors in and records the current second. VDF must be assigned before FB_Execute, because
' each FB_Execute call reads the state and reset inputs through it. Each call then adds the
' seconds elapsed since the previous call to the counter of the current state and writes the
' counter back. The remaining members describe the block's parameters, names and capabilities, and
' FB_ErrorText exposes the text of any exception caught during execution.
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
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
    ''' Descriptor slots filled by FB_Init. There are 256 slots, so FB_Init throws on a longer
    ''' array. FB_Execute reads the state at slot 1 and the reset at slot 2, and the counter for
    ''' state n at output slot n+1.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB SwiChrono"
    Private m_IN_Parameter_Length As Integer = 2
    Private m_Out_Parameter_Length As Integer = 16
    ''' <summary>
    ''' Second-of-minute (0..59) seen at the previous FB_Execute or at FB_Init; the next call
    ''' measures its elapsed time against this value.
    ''' </summary>
    Private Seku_Speicher As Integer
    ''' <summary>
    ''' Per-state second counters indexed by switch state 0..15. Each counter is reloaded from its
    ''' output before it is incremented, so the output variable, not this array, carries the running
    ''' total between calls.
    ''' </summary>
    Private Seku_Status_Zaehler(16) As Integer
    Private Neustart As Boolean = False
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""

    Private StartTime As System.DateTime
    Private AktSeku As Int16
    Private AktStatus As Integer
    Private DifSek As Int16

    Private ON_Stunde As Integer
    Private ON_Minute As Int16
    Private ON_Seku As Int16
    Private RestMin As Integer = 0
    Private RestSek As Integer = 0
    ''' <summary>
    ''' TickCount mod 1000 captured by InitMilliSeconds just after a second edge. It stays 0 until
    ''' that runs, and it is never set on platforms other than WinCE.
    ''' </summary>
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Order matches the CategorieType values, so Categories(CategorieType.timer) yields "timer".
    ''' Adding a category needs the same position in both.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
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
    ''' Values count up from 0 until FB_Bildwechsel, which restarts numbering at 30. So
    ''' FB_Sekuendlich is 3 and FB_LAST is 36.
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


    Public Property FB_Paused As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property


    Public ReadOnly Property FB_Threaded As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the descriptors element by element and anchors Seku_Speicher to the current second,
    ''' so the first FB_Execute counts only time after init.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init

        For m = 0 To IN_P.Length - 1
            m_IN(m) = IN_P(m)
        Next

        For m = 0 To Out_P.Length - 1
            m_Out(m) = Out_P(m)
        Next


        Seku_Speicher = Second(Now())
        Neustart = False



    End Sub

  
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
        Return 0
    End Function

    ''' <summary>
    ''' Returns the Integer default 0 on every path, including early exits and caught exceptions.
    ''' Problems are reported only through p_ErrorString.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

        Try

            If (FB_Paused = FB_Interfaces.Lannetec.IFB.enumStatus.Paused) Then Exit Function

            If (m_IN(2).Anzahl > 0) Then
                ' A single reset bit of 1 zeroes, in both the array and the target variable, every
                ' counter whose output descriptor has Anzahl above 31.
                If (VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1) Then
                    For n = 0 To 15
                        If (m_Out(n + 1).Anzahl > 31) Then
                            Seku_Status_Zaehler(n) = 0
                            VDF.WriteDint(m_Out(n + 1).GR, m_Out(n + 1).PV, Seku_Status_Zaehler(n), 0)
                        End If
                    Next
                End If
            End If
            If (m_IN(1).Anzahl > 0) Then
                ' The state is read as a number Anzahl bits wide from the status input.
                AktStatus = VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, m_IN(1).Anzahl)
                AktSeku = Second(Now())
                ' States above 15 have no counter. The second is still recorded, so time spent in
                ' such a state is not credited to the next counted state.
                If (AktStatus > 15) Then
                    Seku_Speicher = AktSeku
                    Exit Function
                End If
                ' Reloading from the output makes any value written or reset elsewhere the base
                ' for this increment.
                Seku_Status_Zaehler(AktStatus) = VDF.ReadDint(m_Out(AktStatus + 1).GR, m_Out(AktStatus + 1).PV)
                ' Counting happens only when the second-of-minute has changed, so calls within the
                ' same second add nothing. Only second-of-minute values are compared, so each
                ' increment lies between 1 and 59.
                If (AktSeku <> Seku_Speicher) Then
                    If (Seku_Speicher > AktSeku) Then
                        ' Handles the minute wrap. Example: previous 58 and now 3 give 60 - 58 + 3
                        ' = 5 seconds.
                        DifSek = 60 - Seku_Speicher + AktSeku
                    Else
                        DifSek = AktSeku - Seku_Speicher
                    End If
                    Seku_Status_Zaehler(AktStatus) += DifSek
                    If (Seku_Status_Zaehler(AktStatus) < 0) Then
                        Seku_Status_Zaehler(AktStatus) = 0
                    End If
                    If (Seku_Status_Zaehler(AktStatus) > Int32.MaxValue) Then
                        For n = 0 To 15
                            If (m_Out(n + 1).Anzahl > 31) Then
                                Seku_Status_Zaehler(n) = 0
                                VDF.WriteDint(m_Out(n + 1).GR, m_Out(n + 1).PV, Seku_Status_Zaehler(n), 0)
                            End If
                        Next
                    End If
                    ' Written back under the same Anzahl > 31 rule as the reset. Otherwise the
                    ' incremented value is not stored, and the next call reloads the old output.
                    If (m_Out(AktStatus + 1).Anzahl > 31) Then
                        VDF.WriteDint(m_Out(AktStatus + 1).GR, m_Out(AktStatus + 1).PV, Seku_Status_Zaehler(AktStatus), 0)
                    End If
                End If
                ' Updated even when the second has not changed, so the next call measures from
                ' this call's second.
                Seku_Speicher = AktSeku
            End If
        Catch ex As Exception
            ' Any exception, including a NullReferenceException when VDF was never assigned, ends
            ' this call and leaves its text in FB_ErrorText.
            p_ErrorString = ex.ToString
        End Try

    End Function
    Dim InitDone As Boolean
    Private Sub InitMilliSeconds()
        ' The InitDone guard makes the calibration run at most once per instance.
        If (InitDone) Then Exit Sub
        InitDone = True

        ' Only on WinCE, it busy-waits up to one second for the second value to change and records
        ' the TickCount phase of that edge. Example: an edge seen at TickCount 12345 gives an
        ' offset of 345.
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim s0 As Integer = 0, s1 As Integer = 0

            ' set MilliSeconds_offset nahe zum Sekundenwert
            ' millisecods = 0
            s0 = Now().Second()
            s1 = s0
            Do While (s1 = s0)
                s1 = Now().Second()
            Loop
            MilliSeconds_offset = System.Environment.TickCount Mod 1000
            ' TickCount goes negative after it wraps, and Mod keeps the sign. Example: -1234 Mod
            ' 1000 is -234, and adding 1000 gives 766.
            If (MilliSeconds_offset < 0) Then MilliSeconds_offset += 1000
        End If

    End Sub


    ''' <summary>
    ''' Milliseconds since the last second edge, derived from TickCount. With offset 300: tc 450
    ''' gives 150, and tc 100 gives 1000 + 100 - 300 = 800. When tc equals the offset the result is
    ''' 0.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim ms As Integer
        Dim tc As Integer = System.Environment.TickCount Mod 1000
        If (tc < 0) Then tc += 1000
        If (tc >= MilliSeconds_offset) Then
            ms = tc - MilliSeconds_offset
        Else
            ms = 1000 + tc - MilliSeconds_offset

        End If
        If (ms < 0) Then ms = 0
        If (ms > 999) Then ms = 999

        Return ms

    End Function

    ''' <summary>
    ''' On WinCE it first makes sure the offset has been captured, then adds Milliseconds() (0..999)
    ''' to DateTime.Now. On other platforms it returns DateTime.Now unchanged.
    ''' </summary>
    Public Function GetNow() As System.DateTime
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()

            Dim d As DateTime = DateTime.Now()
            d = d.AddMilliseconds(Milliseconds())

            Return d
        Else
            Return DateTime.Now()
        End If
    End Function


    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function
#Region "Funktionen die nicht geändert werden müssen"
    Public ReadOnly Property FB_Vendor As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Beispiel"
        End Get

    End Property
    Public ReadOnly Property FB_Copyright As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2017 Muster GmbH, www.fbvendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2017.03.29"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the character codes of the text, takes the square root and returns it rounded as a
    ''' decimal string. Example: "AB" gives 65 + 66 = 131, and the root 11.45 gives "11". Empty text
    ''' gives "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC

        If (t.Length = 0) Then Return ""
        Dim zw As Integer
        For a = 0 To t.Length - 1
            zw += Asc(t.Substring(a, 1))
        Next
        zw = Math.Round(Math.Sqrt(zw))

        Return zw.ToString

    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Input 0, the switch state, is a BYTE. Every other index, including the reset at 1, is a BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 reports the block's category rather than a parameter name, here "timer".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "Swi-Status"
                Case 1
                    Return "Reset"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Indices 0..15 are the per-state second counters, matching Out_Parameter_Length 16.
    ''' FB_Execute writes them with WriteDint.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "DINT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Example: index 3 gives "s - Stat.3".
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Description
        Get
            Select Case Index
                Case 0 To 15
                    Return "s - Stat." & Index

                Case Else
                    Return " "
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 0

                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Length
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
    ''' The value 3 equals Conditions.FB_Sekuendlich in the enum above.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return 3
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
    ''' Language 0 gives the German text; every other ID falls back to English.
    ''' </summary>
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Schalterstatus-Zeitmesser"
                Case 1
                    Return "switch state chronometer"
                Case Else
                    Return "switch state chronometer"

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

    ''' <summary>
    ''' The Form argument is ignored, and a single stored object is returned for every index.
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
    ''' Must be assigned before FB_Execute, which reads and writes every input and counter through
    ''' this object.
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
