Imports FB_Interfaces
Imports FB_Interfaces.Lannetec


Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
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
    'Categories (to sort the tools in groups) - have to match the list in VISAM_Communicator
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
    Private m_FB_RunningTime As Long
    Private m_FB_NR As Int32
    Private m_IN(255) As PV_Struct
    Private m_Out(255) As PV_Struct
    Private m_Name As String = "CALLARO FB Heartb_Analyser"
    Private m_IN_Parameter_Length As Int32 = 4
    Private m_Out_Parameter_Length As Int32 = 3
    Private OnBit As Integer
    Private OffBit As Integer
    Private Intervall_Zeit As Integer = 1000
    Private PulseSpeicher As Boolean
    Private ZaeSpeicher As Integer = 0
    Private ChangeFlag As Boolean
    Private ChangeCount As Integer
    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private HilfsBit As Boolean = False
    Private Nachlauf As Boolean = False
    Private HB_Puls As Boolean = PulseSpeicher
    Private HB_Count As Integer = ZaeSpeicher
    Private Anzahl_ON As Integer = 0
    Private StartTime As DateTime
    Private MilliSeconds_offset As Integer
    Private Categories As String() = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
    Private m_MainForm As Object

    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        'Return the state of the timer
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

    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Int32) Implements Visam.IFB.FB_Init
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        If (m_Out(1).Anzahl = 1) Then
            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, CInt(m_Out(1).Offset), 1, 1, 0)
        End If    'set flags
        If (m_Out(2).Anzahl = 1) Then
            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
        End If    'set flags
        If (m_Out(3).Anzahl > 15) Then
            VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, 0, 0)
        End If    'set flags
        If Not (m_IN(3).Konstante Is Nothing) AndAlso (m_IN(3).Konstante.Length > 0) Then
            Intervall_Zeit = m_IN(3).Konstante
        ElseIf m_IN(3).Anzahl > 15 Then
            Intervall_Zeit = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV) 'read Intervall
        End If
        If Intervall_Zeit < 1 Then
            Intervall_Zeit = 1
        End If
        StartTime = GetNow()
        StartTime = StartTime.AddMilliseconds(Intervall_Zeit * 100)
    End Sub

    Public Sub FB_Close() Implements Visam.IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
    End Function

    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Try
            If (FB_Paused = -1) Then Exit Function
            If m_IN(4).Anzahl > 0 AndAlso (VDF.ReadBitB(m_IN(4).GR, m_IN(4).PV, CInt(m_IN(4).Offset), 1) = 1) Then

                If (m_Out(1).Anzahl = 1) Then
                    VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, CInt(m_Out(1).Offset), 1, 1, 0)
                End If    'set flags
                If (m_Out(2).Anzahl = 1) Then
                    VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
                End If    'set flags
                If Intervall_Zeit < 1 Then
                    Intervall_Zeit = 1
                End If
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(Intervall_Zeit * 100)
                Exit Function
            End If

            If m_IN(1).Anzahl > 0 Then
                If (VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, CInt(m_IN(1).Offset), 1) = 1) Then
                    HB_Puls = True
                Else
                    HB_Puls = False
                End If
            End If
            If m_IN(2).Anzahl > 15 Then
                HB_Count = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
            End If
            If (PulseSpeicher <> HB_Puls) Or (HB_Count <> ZaeSpeicher) Then
                PulseSpeicher = HB_Puls
                ZaeSpeicher = HB_Count
                ChangeFlag = True
                ChangeCount += 1
            End If
            If (GetNow() > StartTime) Then
                If (ChangeFlag = True) Then
                    If (m_Out(1).Anzahl = 1) Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, CInt(m_Out(1).Offset), 1, 1, 0)
                    End If    'set flags
                    If (m_Out(2).Anzahl = 1) Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 0, 0)
                    End If    'set flags
                    If (m_Out(3).Anzahl > 15) Then
                        If (ChangeCount > 32767) Then
                            ChangeCount = 32767
                        End If
                        VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, ChangeCount, 0)
                    End If    'set flags
                    ChangeCount = 0
                    ChangeFlag = False
                Else
                    If (m_Out(1).Anzahl = 1) Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, CInt(m_Out(1).Offset), 1, 0, 0)
                    End If    'set flags
                    If (m_Out(2).Anzahl = 1) Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, CInt(m_Out(2).Offset), 1, 1, 0)
                    End If    'set flags
                    If (m_Out(3).Anzahl > 15) Then
                        VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, 0, 0)
                    End If    'set flags
                    ChangeFlag = False
                    ChangeCount = 0
                End If
                If Not (m_IN(3).Konstante Is Nothing) AndAlso (m_IN(3).Konstante.Length > 0) Then
                    Intervall_Zeit = m_IN(3).Konstante
                ElseIf m_IN(3).Anzahl > 15 Then
                    Intervall_Zeit = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV) 'read Intervall
                End If
                If Intervall_Zeit < 1 Then
                    Intervall_Zeit = 1
                End If
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(Intervall_Zeit * 100)
            End If
        Catch ex As Exception
            p_ErrorString = ex.ToString

        End Try
    End Function
#Region "DateTime.Now replacements for CE"
    ' DateTime.Now replacement because CE.Net only has a resolution of 1000ms 
    ' We can make it a little better by taking the Ticks and adding it to DateTime.Now.Milliseconds
    ' Everytime the full one rolls over.
    Private Sub InitMilliSeconds()
        Static bMsOffsetInitialized As Boolean
        If (bMsOffsetInitialized) Then
            Return
        End If

        bMsOffsetInitialized = True

        'Don't interrupt the app with a timer interrupt when running on a desktop machine 
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then

            Dim iThisSecond As Int32 = 0
            Dim iNextSecond As Int32 = 0

            iThisSecond = Now.Second
            iNextSecond = iThisSecond

            'Wait around and catch when the second value changes in the system
            While iNextSecond = iThisSecond

                iNextSecond = Now.Second

            End While


            'Get the offset mod 1000 to set up the function.  
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If (MilliSeconds_offset < 0) Then
                MilliSeconds_offset += 1000
            End If
        End If
    End Sub

    Private Function Milliseconds() As Int32

        Dim iTick As Int32 = Environment.TickCount Mod 1000
        Dim iReturn As Int32

        If (iTick < 0) Then
            iTick += 1000
        End If

        If (iTick >= MilliSeconds_offset) Then
            iReturn = iTick - MilliSeconds_offset
        Else
            iReturn = 1000 + iTick - MilliSeconds_offset
        End If

        If (iReturn < 0) Then
            iReturn = 0
        End If

        If (iReturn > 999) Then
            iReturn = 999
        End If

        Return iReturn
    End Function

    Public Function GetNow() As DateTime
        If (System.Environment.OSVersion.Platform = PlatformID.WinCE) Then
            'make sure we have figured out the offset from Now to Ticks
            InitMilliSeconds()

            Dim dCurrentTime As DateTime = DateTime.Now

            dCurrentTime = dCurrentTime.AddMilliseconds(Milliseconds())

            Return dCurrentTime

        Else

            'just pass thru to DateTime.Now
            Return DateTime.Now

        End If
    End Function
#End Region
    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute
        'Not used in FB
    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            FB_Vendor = "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2018 Muster Automation GmbH, www.muster-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            FB_Version = "1.0.7"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2018.10.28"
        End Get
    End Property


    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            'give back information about number of remaining licences available. return 0 if no free licence
            Return 1
        End Get
    End Property


    'CRC
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        If (t.Length = 0) Then Return ""
        Dim CRC As Integer
        Dim i As Integer

        For i = 0 To t.Length - 1
            CRC += Asc(t.Substring(i, 1))
        Next
        CRC = CInt(Math.Sqrt(CRC))

        Return CRC.ToString
    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    'INPUT DEFINITIONEN (1. Parameter AnzahlBit, 2.Parameter Optional)
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Int32) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Index
                Case 0 : Return "BIT"               'Heartbeat pulse
                Case 1 : Return "INT"
                Case 2 : Return "INT"               'intervall
                Case 3 : Return "BIT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Int32) As Int32 Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Index
                Case 0, 1 : Return 1
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Int32) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Index
                Case -1 : Return Categories(CategorieType.impulse_signal_gen)
                Case 0 : Return "HB pulse"
                Case 1 : Return "HB count"
                Case 2 : Return "intervall 0.1s"
                Case 3 : Return "break"
                Case Else : Return ""
            End Select
        End Get
    End Property

    'Length
    Public ReadOnly Property IN_Parameter_Length() As Int32 Implements Visam.IFB.IN_Parameter_Length
        Get
            IN_Parameter_Length = m_IN_Parameter_Length
        End Get
    End Property

    'Out Parameter (Visam 3.7)
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Int32) As String Implements Visam.IFB.OUT_Parameter_Type
        Get
            Select Case Index
                Case 0, 1 : Return "BIT"
                Case 2 : Return "INT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Int32) As String Implements Visam.IFB.OUT_Parameter_Description
        Get
            Select Index
                Case 0 : Return "alive"             'Heartbeat ok
                Case 1 : Return "not alive"         'Heartbeat offline
                Case 2 : Return "HB count"
                Case Else : Return ""
            End Select

        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Int32) As Int32 Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1 : Return 1
                Case 2 : Return 0
                Case Else : Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Int32 Implements Visam.IFB.Out_Parameter_Length
        Get
            Out_Parameter_Length = m_Out_Parameter_Length
        End Get
    End Property
    Public Property FB_Condition() As Int32 Implements Visam.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property

    Public ReadOnly Property FB_ConditionMust() As Int32 Implements Visam.IFB.FB_Conditionmust
        Get
            FB_ConditionMust = Conditions.FB_Zyklisch
        End Get
    End Property

    Public Property FB_LanguageID() As Int32 Implements Visam.IFB.FB_LanguageID
        Get
            FB_LanguageID = m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property

    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0 : Return "Lebenzeichen Auswertung"
                Case 1 : Return "Heartbeat analyser"
                Case Else : Return "Heartbeat analyser"
            End Select
        End Get
    End Property

    Public Property FB_Name() As String Implements Visam.IFB.FB_Name
        Get
            FB_Name = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property FB_NR() As Int32 Implements Visam.IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Int32)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Int32 Implements Visam.IFB.FB_Timeout
        Get
            FB_Timeout = m_Timeout
        End Get
        Set(ByVal Value As Int32)
            m_Timeout = Value
        End Set
    End Property

    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements Visam.IFB.FB_Available_in_CE
        Get
            FB_Available_in_CE = True
        End Get
    End Property

    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements Visam.IFB.FB_Available_in_Win32
        Get
            FB_Available_in_Win32 = True
        End Get
    End Property

    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements Visam.IFB.FB_64BitNeeded
        Get
            FB_64BitNeeded = False
        End Get
    End Property

    Public ReadOnly Property FB_GUI() As Boolean Implements Visam.IFB.FB_GUI
        Get
            FB_GUI = False
        End Get
    End Property

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            FB_MainForm = m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    Public Property VDF() As IVDF Implements Visam.IFB.VDF
        Get
            VDF = m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements Visam.IFB.CALROZO
        Get
            CALROZO = m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements Visam.IFB.DEBUG
        Get
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            VISAMVB = m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
