' Turns level changes on eight channel inputs and one central input into timed pulses on separate
' ON and OFF output bits, as a function block behind the host's IFB interface. The host passes the
' parameter tables through FB_Init and sets VDF, then calls the parameterless FB_Execute once per
' cycle. Each call reads the lock, central and duration inputs, updates edge memories and pulse
' deadlines that persist in fields between calls, and writes every configured output. Pulse
' deadlines come from GetNow, which on Windows CE adds a millisecond part measured from TickCount.
' The remaining members report fixed metadata and parameter descriptions to the host.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports FB_Interfaces.Lannetec.IFB.Categories


''' <summary>
''' Each instance keeps its own edge memories and deadlines between cycles, so one instance serves
''' one configured block.
''' </summary>
Public Class cFB
    Implements IFB


    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB
    ''' <summary>
    ''' Default returned through FB_Timeout until the host sets another value.
    ''' </summary>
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
    ''' Copies of the host parameter tables. FB_Execute reads inputs at indexes 1 to 11 and outputs
    ''' at indexes 1 to 16, which is one above the indexes used by the descriptor properties, so
    ''' entry 0 of either table is never read.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct
    Private m_Name As String = "CALLARO FB On Off Multi_Timer"
    ''' <summary>
    ''' 11 inputs and 16 outputs, matching descriptor indexes 0 to 10 and 0 to 15 below.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 11
    Private m_Out_Parameter_Length As Integer = 16


    ''' <summary>
    ''' Central pulse flags plus the last central input level seen or forced. After an edge, at most
    ''' one of C_On and C_Off is true.
    ''' </summary>
    Private C_On As Boolean = False
    Private C_Off As Boolean = False
    Private C_OO_Speicher As Boolean

    ''' <summary>
    ''' Per-channel counterparts of the central fields, used at indexes 1 to 8. e_OO_Speicher holds
    ''' the last level seen or forced for each channel input.
    ''' </summary>
    Private e_On(11) As Boolean
    Private e_Off(11) As Boolean
    Private e_OO_Speicher(11) As Boolean

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    Private Inx As Integer = 0

    ''' <summary>
    ''' Lock mirrors input 1 on each cycle. Zeitwert is the pulse length in tenths of a second and
    ''' stays 20 until an input supplies a value. ZehntelSek holds that length in milliseconds.
    ''' </summary>
    Private Lock As Boolean = False
    Private Zeitwert As Integer = 20
    Private ZehntelSek As Integer = 10

    ''' <summary>
    ''' Deadlines after which the central pulse and each channel pulse end. EinzStartTime is used at
    ''' indexes 1 to 8.
    ''' </summary>
    Private CeStartTime As DateTime
    Private EinzStartTime(8) As DateTime

    Private dummy As Boolean = False

    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        'Liefert den Rückgabewert der FB_Execute FUnktion 
        Get
            FB_ErrorText = p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property


    Public Property FB_Paused As Integer Implements Visam.IFB.FB_Paused
        '0: FB_Execute wird normal gerufen 
        '-1: FB_Execute wird nicht gerufen, er ist im Ruhezustand 
        '1 ... x: FB_Execute wird immer im entsprechenden Layerdurchlauf gerufen 
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property


    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        '0 oder nichts: FB_Exceute wird ganz normal im VISAM - Thread ausgeführt 
        '1: FB_Execute wird ausserhalb des VISAM Threads ausgeführt 
        Get
            FB_Threaded = 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each table entry to the same index. The fields hold indexes 0 to 255, so a table with
    ''' more than 256 entries raises an index error here.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        'INIT wird zu Beginn genau einmalig aufgerufen. Hier können Parameter übergeben und geprüft werden.       
        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub


    Public Sub FB_Close() Implements Visam.IFB.FB_Close
        'wird immer aufgerufen, wenn die Funktion nicht mehr benötigt wird.
    End Sub

    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
        '0: Reset ok
        'sonst FB_Reset schlug fehl

    End Function


    ''' <summary>
    ''' Runs one cycle. No return value is assigned on any path, so it returns 0, and failures are
    ''' reported only through FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute

        'Ein / Aus Impulsausgang
        '1 Impuls auf den Ausgang der nicht in m_IN(x) steht.


        Try
            If FB_Paused = -1 Then Exit Function

            Dim OOI As Integer = 1

            '****************************
            'FB Funktionsparameter holen
            '***************************************************************************************************
            OOI = 1
            ' Input 1 sets the lock. When input 1 is not configured, Lock keeps its last value,
            ' which is false at the start.
            If m_IN(OOI).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 Then
                    Lock = True
                Else
                    Lock = False
                End If
            End If

            OOI = 3  'Zeitwert
            ' A constant takes precedence over a 16-bit variable, and if neither is set the
            ' previous Zeitwert stays. A non-numeric constant makes CInt throw, so the catch
            ' records the error and no outputs are written that cycle.
            If m_IN(OOI).Konstante IsNot Nothing AndAlso m_IN(OOI).Konstante.Length > 0 Then
                Zeitwert = CInt(m_IN(OOI).Konstante)
            ElseIf m_IN(OOI).Anzahl = 16 Then
                Zeitwert = VDF.ReadInt(m_IN(OOI).GR, m_IN(OOI).PV)
            End If

            ' Converts tenths of a second to milliseconds: Zeitwert 20 gives 2000 ms and 5 gives
            ' 500 ms. Zero or a negative value falls back to 500 ms.
            If Zeitwert >= 1 Then
                ZehntelSek = Zeitwert * 100
            Else
                ZehntelSek = 500
            End If


            '**************************************************************************************************

            'zentral an aus
            '*************************
            If Lock = False Then
                ' A rising edge on the central input starts a central ON pulse, and a falling edge
                ' starts a central OFF pulse. C_OO_Speicher makes each edge count once, so a
                ' steady level starts nothing.
                OOI = 2
                If m_IN(OOI).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 Then
                        If C_OO_Speicher = False Then
                            C_On = True
                            C_Off = False
                            C_OO_Speicher = True
                            ' The deadline is the edge time plus the pulse length, for example an
                            ' edge at t with 2000 ms ends after t + 2000 ms.
                            CeStartTime = GetNow()
                            CeStartTime = CeStartTime.AddMilliseconds(ZehntelSek)
                        End If
                    Else
                        If C_OO_Speicher = True Then
                            C_Off = True
                            C_On = False
                            C_OO_Speicher = False
                            CeStartTime = GetNow()
                            CeStartTime = CeStartTime.AddMilliseconds(ZehntelSek)
                        End If
                    End If
                End If

                ' A pulse ends on the first cycle after its deadline, so its real length is
                ' rounded up to the host's cycle time.
                If C_On = True Or C_Off = True Then
                    If GetNow() > CeStartTime Then
                        C_On = False
                        C_Off = False
                    End If
                End If

            Else
                ' While locked, any change at the central input is written back to the remembered
                ' level. The input therefore cannot change state, and no edge appears after
                ' unlocking.
                OOI = 2
                If m_IN(OOI).Anzahl > 0 Then
                    If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 And C_OO_Speicher = False Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 0, 0)
                    If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 0 And C_OO_Speicher = True Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 1, 0)
                End If

                ' Engaging the lock cancels a running central pulse at once.
                C_On = False
                C_Off = False
            End If


            'einzeln an aus
            '*************************

            'Fehlerfall abfragen
            If Lock = False And C_On = False And C_Off = False Then

                'istzustand abfragen
                For Inx = 1 To 8
                    ' Channels are evaluated only when unlocked and no central pulse is running.
                    ' Channel n reads input n + 3, so channel 1 is input 4 and channel 8 is input
                    ' 11, and edges are handled the same way as on the central input.
                    OOI = Inx + 3
                    If m_IN(OOI).Anzahl > 0 Then
                        If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 Then
                            If e_OO_Speicher(Inx) = False Then
                                e_On(Inx) = True
                                e_Off(Inx) = False
                                e_OO_Speicher(Inx) = True
                                EinzStartTime(Inx) = GetNow()
                                EinzStartTime(Inx) = EinzStartTime(Inx).AddMilliseconds(ZehntelSek)
                            End If
                        Else
                            If e_OO_Speicher(Inx) = True Then
                                e_On(Inx) = False
                                e_Off(Inx) = True
                                e_OO_Speicher(Inx) = False
                                EinzStartTime(Inx) = GetNow()
                                EinzStartTime(Inx) = EinzStartTime(Inx).AddMilliseconds(ZehntelSek)
                            End If
                        End If
                    End If
                Next

                ' Each channel pulse expires on its own deadline, independent of the others.
                For Inx = 1 To 8
                    If e_On(Inx) = True Or e_Off(Inx) = True Then
                        If GetNow() > EinzStartTime(Inx) Then
                            e_On(Inx) = False
                            e_Off(Inx) = False
                        End If
                    End If
                Next
            Else
                ' Otherwise channel pulses are cleared. During a central pulse, every channel
                ' memory and every configured channel input is forced to the central level, so the
                ' channels match it when the central pulse ends and show no edge.
                For Inx = 1 To 8
                    e_On(Inx) = False
                    e_Off(Inx) = False

                    If C_On = True Then
                        e_OO_Speicher(Inx) = True
                        OOI = Inx + 3
                        If m_IN(OOI).Anzahl > 0 Then If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 0 Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 1, 0)
                    End If

                    If C_Off = True Then
                        e_OO_Speicher(Inx) = False
                        OOI = Inx + 3
                        If m_IN(OOI).Anzahl > 0 Then If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 0, 0)
                    End If

                    ' While locked, each channel input is written back to its memory, the same way
                    ' as the central input above.
                    If Lock = True AndAlso m_IN(Inx + 3).Anzahl > 0 Then
                        OOI = Inx + 3
                        If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 0 And e_OO_Speicher(Inx) = True Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 1, 0)
                        If VDF.ReadBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1) = 1 And e_OO_Speicher(Inx) = False Then VDF.WriteBitB(m_IN(OOI).GR, m_IN(OOI).PV, m_IN(OOI).Offset, 1, 0, 0)
                    End If

                Next
            End If

            'Zentral setzen on
            For Inx = 1 To 8
                ' ON outputs 1 to 8 carry the channel's own ON pulse or the central ON pulse. An
                ' output is written only when its Anzahl is exactly 1. It is driven low on every
                ' cycle without a pulse, so it is high only while a pulse runs.
                OOI = Inx
                If m_Out(OOI).Anzahl = 1 Then
                    If e_On(Inx) = True Or C_On = True Then
                        VDF.WriteBitB(m_Out(OOI).GR, m_Out(OOI).PV, m_Out(OOI).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(OOI).GR, m_Out(OOI).PV, m_Out(OOI).Offset, 1, 0, 0)
                    End If
                End If
            Next

            'Zentral setzen off
            For Inx = 9 To 16
                ' OFF outputs 9 to 16 map to channels 1 to 8 by subtracting 8, so output 12
                ' follows e_Off(4) or the central OFF pulse.
                OOI = Inx
                If m_Out(OOI).Anzahl = 1 Then
                    If e_Off(Inx - 8) = True Or C_Off = True Then
                        VDF.WriteBitB(m_Out(OOI).GR, m_Out(OOI).PV, m_Out(OOI).Offset, 1, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(OOI).GR, m_Out(OOI).PV, m_Out(OOI).Offset, 1, 0, 0)
                    End If
                End If
            Next

        Catch ex As Exception

            ' Keeps the full exception text for FB_ErrorText. Steps after the failing one are
            ' skipped for this cycle, and field changes made before it stay.
            p_ErrorString = ex.ToString


        End Try
    End Function

    ''' <summary>
    ''' Finds, once per instance, the TickCount position at which the clock second changes, and does
    ''' this only on Windows CE. It spins until Now.Second changes, which can block the first call
    ''' for up to one second.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static ready As Boolean


        If ready Then Return
        ' ready is set before measuring, so the spin loop runs at most once per instance.
        ready = True
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim altsek As Integer = 0
            Dim neusek As Integer = 0
            altsek = Now.Second
            neusek = altsek
            Do While neusek = altsek
                neusek = Now.Second
            Loop
            ' TickCount turns negative after it wraps, and Mod keeps the sign, so 1000 is
            ' added.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000
        End If

    End Sub

    ''' <summary>
    ''' Converts the current TickCount into milliseconds since the last second change, using the
    ''' offset found by InitMilliSeconds. The result is clamped to 0 to 999, so it never adds a full
    ''' second.
    ''' </summary>
    Private Function Milliseconds() As Integer

        Dim _tick As Integer = Environment.TickCount Mod 1000

        Dim _ret As Integer

        If _tick < 0 Then _tick += 1000

        ' Milliseconds since the last second boundary. With offset 300: tick 450 gives 150, and
        ' tick 100 gives 1000 + 100 - 300 = 800. A tick equal to the offset gives 0.
        If _tick >= MilliSeconds_offset Then
            _ret = _tick - MilliSeconds_offset
        Else
            _ret = 1000 + _tick - MilliSeconds_offset
        End If

        If _ret < 0 Then _ret = 0
        If _ret > 999 Then _ret = 999

        Return _ret

    End Function

    '=================================================================================================================
    ' Millisecond timer
    '=================================================================================================================
    'http://www.codeproject.com/KB/mcpp/TWinCE.aspx
    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Gives the current time used for pulse deadlines. On Windows CE, InitMilliSeconds runs first
    ''' and the sub-second part from Milliseconds is added. On other platforms, DateTime.Now is
    ''' returned unchanged.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Return DateTime.Now.AddMilliseconds(Milliseconds())
        Else
            Return DateTime.Now
        End If
    End Function

    ''' <summary>
    ''' The order matches CategorieType, so an enum value indexes its own name.
    ''' IN_Parameter_Description uses this for index -1.
    ''' </summary>
    Private Categories() As String = {"none",
                           "logic",
                           "data_management",
                           "math_functions",
                           "converter",
                           "impulse_signal_gen",
                           "management_ratios",
                           "timer",
                           "control",
                           "handling_input_ass"}

    ''' <summary>
    ''' This overload has an empty body: it returns 0 and leaves the tables and Fehlerstring
    ''' unchanged. The cycle work is done by the parameterless FB_Execute.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute


    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        'Herstellername (frei) 
        Get
            FB_Vendor = "Max Sample"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2018 Sample Automation GmbH, www.sample-automation.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        'Versionsnummer, danach wird sortiert, typischerweise in der Form Main.Minor.x.y 
        Get

            FB_Version = "1.0.0.2"

        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        'Erstellungsdatum 
        Get
            FB_DateCreated = "2018.03.06"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        'Freischaltung zurückliefern. Null oder nicht implementiert: 1 (lizenziert) 
        Get
            FB_IsLicensed = 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes and returns the square root rounded to an integer, as text. For
    ''' example, "AB" gives 65 + 66 = 131, whose square root is about 11.45, so the result is "11".
    ''' An empty string returns an empty string.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        If t.Length = 0 Then
            FB_CRC = ""
            Exit Function
        End If

        Dim crc As Integer
        Dim i As Integer

        For i = 0 To t.Length - 1
            crc += Asc(t.Substring(i, 1))
        Next
        crc = CInt(Math.Sqrt(crc))
        FB_CRC = crc.ToString

    End Function

    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        'Die Zeit, wielange die Funktion insgesamt schon gelaufen ist
        'wird von der XRAY Funktion verwendet, um die Zeit des VFBs zu ermitteln. 
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property


    ''' <summary>
    ''' Index 2, the pulse duration, is the only INT. Every other index, in range or not, reports
    ''' BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "INT"
                Case 3, 4, 5, 6, 7, 8, 9, 10
                    Return "BIT"
            End Select
            Return "BIT"

        End Get
    End Property

    ''' <summary>
    ''' Every input from 0 to 10 is optional. FB_Execute skips inputs that are not configured.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name. Indexes 3 to 10 give "1 on/off" to "8 on/off".
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "lock all"
                Case 1
                    Return "central on/off"
                Case 2
                    Return "pulse duration (0.1 sec.)"
                Case 3, 4, 5, 6, 7, 8, 9, 10
                    Return (Index - 2).ToString & " on/off"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Gibt die Anzahl er möglichen IN_Parameter zurück, -1 Für unendlich
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BIT"
            End Select
            Return "BIT"

        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 to 7 name the ON outputs "1 ON" to "8 ON", and indexes 8 to 15 name the OFF
    ''' outputs "1 OFF" to "8 OFF". FB_Execute addresses these outputs one index higher.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0, 1, 2, 3, 4, 5, 6, 7
                    Return (Index + 1).ToString & " ON"
                Case 8, 9, 10, 11, 12, 13, 14, 15
                    Return (Index - 7).ToString & " OFF"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' All 16 outputs are optional. FB_Execute writes only those whose Anzahl is 1.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 To 15
                    Return 1
            End Select
            Return 0

        End Get
    End Property


    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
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
    ''' Returns Conditions.FB_Zyklisch, whose value is 1.
    ''' </summary>
    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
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

    ''' <summary>
    ''' Language 0 gives the German text, and every other value gives the English one.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            Select Case m_LanguageID
                Case 0
                    Return "Ein/Aus Impulsausgang"
                Case 1
                    Return "on/off pulse out"
                Case Else
                    Return "on/off pulse out"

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
        'Nummer des FB, wird festgelegt und darf danach nicht mehr verändert werden.
        'Nur einmal zu Anfang wird hiermit der Wert gesetzt.
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
        'Timeout in Millisekunden, falls die Ausführungszeit überschritten wird,
        'kann ein Fehler aufgetreten sein. 
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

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


    Private m_MainForm As Object

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        'Das Hauptfenster
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' FB_Execute reads and writes every configured input and output through this object, so it
    ''' must be set before the first cycle. If it is Nothing, the first access throws and the catch
    ''' records the error.
    ''' </summary>
    Public Property VDF() As IVDF Implements Visam.IFB.VDF
        'Hier wird das VDF-Objekt zugewiesen, wenn es von Interesse ist.
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements Visam.IFB.CALROZO
        'Hier wird die CALROZO-Klasse zugewiesen, wenn es von Interesse ist.
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property


    Public Property DEBUG() As IDEBUG Implements Visam.IFB.DEBUG
        'Hier wird die Debug Klasse zugewiesen
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements Visam.IFB.VISAMVB
        'Hier werden alle Funktionen aus Visamvb zugewiesen. 
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

End Class
