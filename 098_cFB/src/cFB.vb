' Measures how long one bit input stays on and how long it stays off, and keeps two running second
' counters. Each counter is also split into hours, minutes and seconds and written to process
' points through the VDF interface. FB_Init copies the host's parameter descriptors into m_IN and
' m_Out and seeds the reference second. The host then calls FB_Execute again and again: each call
' reloads the counters from their output points, handles the hold and reset inputs, adds the
' seconds elapsed since the previous call, and writes only values that changed. The other members
' describe inputs, outputs, category and required trigger condition to the host.
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    Private m_VDF As FB_Interfaces.Lannetec.IVDF
    Private m_DEBUG As FB_Interfaces.Lannetec.IDEBUG
    Private m_CALROZO As FB_Interfaces.Lannetec.IVOK
    Private m_VISAMVB As FB_Interfaces.Lannetec.IVISAMVB
    ''' <summary>
    ''' Only stored and returned through FB_Timeout; nothing in this class reads it otherwise.
    ''' </summary>
    Private m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0
    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean
    Private m_LanguageID As Integer
    Private m_Condition As Integer
    Dim m_FB_RunningTime As Long
    Dim m_FB_NR As Integer
    ''' <summary>
    ''' Fixed 256-slot copies of the host's parameter descriptors; FB_Execute reads input slots 1 to
    ''' 3 and output slots 1 to 8.
    ''' </summary>
    Dim m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Dim m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB Chronometer"
    ''' <summary>
    ''' Reported to the host through IN_Parameter_Length and Out_Parameter_Length; they match the
    ''' three input and eight output entries described further down.
    ''' </summary>
    Dim m_IN_Parameter_Length As Integer = 3
    Dim m_Out_Parameter_Length As Integer = 8

    ''' <summary>
    ''' Second-of-minute (0 to 59) seen at the last counting step; elapsed time is always measured
    ''' from this reference, so any code that skips counting must refresh it.
    ''' </summary>
    Dim Seku_Speicher As Integer
    ''' <summary>
    ''' Accumulated seconds with the state input on and off; FB_Execute reloads both from their DINT
    ''' outputs before counting.
    ''' </summary>
    Dim Seku_ON_Zaehler As Integer
    Dim Seku_OFF_Zaehler As Integer
    ''' <summary>
    ''' Last counter values written out, so outputs are rewritten only when a counter actually
    ''' changes.
    ''' </summary>
    Dim Seku_ON_Speicher As Integer
    Dim Seku_OFF_Speicher As Integer
    Dim Neustart As Boolean = False

    Dim strMessageboxtext As String = ""
    Private p_ErrorString As String = ""


    Dim StartTime As DateTime
    ''' <summary>
    ''' Second-of-minute now and the seconds added in the current step; Int16 is enough because both
    ''' stay below 60.
    ''' </summary>
    Dim AktSeku, DifSek As Int16
    Dim ON_Stunde As Integer
    Dim ON_Minute, ON_Seku As Int16
    Dim RestMin As Integer = 0
    Dim RestSek As Integer = 0
    ''' <summary>
    ''' Tick remainder (0 to 999) captured when the wall-clock second last changed; Milliseconds
    ''' measures from it.
    ''' </summary>
    Dim MilliSeconds_offset As Integer


    Public Property FB_ErrorText As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property
    ''' <summary>
    ''' Trigger conditions the host understands; values run 0 to 14 implicitly, then jump to 30 to
    ''' 36, so FB_Sekuendlich returned by FB_ConditionMust is 3.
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

    ''' <summary>
    ''' Order must match the Categories array below, because IN_Parameter_Description indexes that
    ''' array with these values.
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
        controlling
        handling_input_ass
    End Enum

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies every descriptor the host passes into the 256-element arrays, so more than 256
    ''' entries would throw. Seeding Seku_Speicher with the current second keeps the first
    ''' FB_Execute call from counting time that passed before initialisation.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        Dim I As Integer

        For I = 0 To IN_P.Length - 1
            m_IN(I) = IN_P(I)
        Next
        For I = 0 To Out_P.Length - 1
            m_Out(I) = Out_P(I)
        Next

        Seku_Speicher = Second(DateAndTime.Now())
        Neustart = False
    End Sub
    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub
    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset
        Return 0
    End Function
    ''' <summary>
    ''' Any exception is caught and its text is stored for FB_ErrorText; in that case, and on the
    ''' early exits, m_FB_RunningTime keeps its previous value.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Try
            If FB_Paused = True Then
                Exit Function
            End If
            Dim OFF_Minute, OFF_Stunde As Object
            Dim T0, T1 As Integer
            Dim DWERT As Int32

            T0 = System.Environment.TickCount

            ' Hold input in slot 3: while it is set, the reference second follows the clock and
            ' nothing is counted. This way the seconds spent in hold are never added later.
            If m_IN(3).Anzahl = 1 Then
                If VDF.ReadBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1) = 1 Then
                    Seku_Speicher = Second(DateAndTime.Now())
                    Exit Function
                End If
            End If

            ' Each output is touched only when its Anzahl exceeds the width threshold for its
            ' access: 31 for DINT reads and writes, 15 for WriteInt, 7 for the 8-bit WriteBitB.
            ' Reloading here means the counters continue from whatever value the output points
            ' currently hold.
            If m_Out(1).Anzahl > 31 Then
                Seku_ON_Zaehler = VDF.ReadDint(m_Out(1).GR, m_Out(1).PV)
            End If
            If m_Out(2).Anzahl > 31 Then
                Seku_OFF_Zaehler = VDF.ReadDint(m_Out(2).GR, m_Out(2).PV)
            End If

            ' Reset input in slot 2: clears both counters and the reference second, then writes
            ' the bit back to 0 so one set bit causes exactly one reset.
            If m_IN(2).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                    Seku_ON_Zaehler = 0
                    Seku_OFF_Zaehler = 0
                    Seku_Speicher = Second(DateAndTime.Now())
                    VDF.WriteBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1, 0, 0)
                End If
            End If

            If Neustart = False Then
                Neustart = True
            End If

            ' Counting runs only when the state input in slot 1 is configured as a single bit; its
            ' value decides whether the elapsed seconds go to the ON or the OFF counter.
            If m_IN(1).Anzahl = 1 Then
                AktSeku = Second(DateAndTime.Now())
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then

                    If (AktSeku <> Seku_Speicher) Then
                        ' The second value wrapped past a minute boundary: with the reference at
                        ' 58 and the clock at 3, DifSek = 60 - 58 + 3 = 5.
                        If Seku_Speicher > AktSeku Then
                            DifSek = 60 - Seku_Speicher + AktSeku
                        Else
                            DifSek = AktSeku - Seku_Speicher
                        End If
                        Seku_ON_Zaehler += DifSek

                        If Seku_ON_Zaehler < 0 Then
                            Seku_ON_Zaehler = 0
                        End If

                        ' Passing the limit clears both counters together, so ON and OFF always
                        ' restart as a pair.
                        If Seku_ON_Zaehler > 117936000 Then
                            Seku_ON_Zaehler = 0
                            Seku_OFF_Zaehler = 0
                        End If
                    End If
                Else
                    If (AktSeku <> Seku_Speicher) Then
                        If Seku_Speicher > AktSeku Then
                            DifSek = 60 - Seku_Speicher + AktSeku
                        Else
                            DifSek = AktSeku - Seku_Speicher
                        End If
                        Seku_OFF_Zaehler += DifSek

                        If Seku_OFF_Zaehler < 0 Then
                            Seku_OFF_Zaehler = 0
                        End If
                        If Seku_OFF_Zaehler > 117936000 Then '3,7400629 Jahre
                            Seku_ON_Zaehler = 0
                            Seku_OFF_Zaehler = 0
                        End If
                    End If
                End If

                ' Updated after either branch, so the next call measures only from this moment.
                Seku_Speicher = AktSeku
            End If

            If Seku_ON_Speicher <> Seku_ON_Zaehler Then
                If m_Out(1).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(1).GR, m_Out(1).PV, Seku_ON_Zaehler, 0)
                End If
                Seku_ON_Speicher = Seku_ON_Zaehler

                ' The breakdown is computed only if at least one of the hours, minutes or seconds
                ' outputs is wide enough to be written. Example: 3725 s gives 3725 \ 3600 = 1 h;
                ' remainder 125 gives 2 min and 5 s.
                If m_Out(3).Anzahl > 15 Or m_Out(4).Anzahl > 7 Or m_Out(5).Anzahl > 7 Then
                    If Seku_ON_Zaehler > 0 Then
                        ON_Stunde = Seku_ON_Zaehler \ 3600
                    Else
                        ON_Stunde = 0
                    End If
                    RestMin = Seku_ON_Zaehler Mod 3600
                    If RestMin > 0 Then
                        ON_Minute = RestMin \ 60
                    Else
                        ON_Minute = 0
                    End If
                    RestSek = RestMin Mod 60
                    If m_Out(3).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, ON_Stunde, 0)
                    End If
                    If m_Out(4).Anzahl > 7 Then
                        ' Minutes and seconds are written as 8-bit values at the slot's bit
                        ' offset; both stay in 0 to 59.
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 8, ON_Minute, 0)
                    End If
                    If m_Out(5).Anzahl > 7 Then
                        VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 8, RestSek, 0)
                    End If
                End If

            End If

            ' Same change check and h/m/s split as the ON branch, using output slots 2 and 6 to 8
            ' for the OFF counter.
            If Seku_OFF_Speicher <> Seku_OFF_Zaehler Then
                If m_Out(2).Anzahl > 31 Then
                    VDF.WriteDint(m_Out(2).GR, m_Out(2).PV, Seku_OFF_Zaehler, 0)
                End If
                Seku_OFF_Speicher = Seku_OFF_Zaehler

                If m_Out(6).Anzahl > 15 Or m_Out(7).Anzahl > 7 Or m_Out(8).Anzahl > 7 Then
                    If Seku_OFF_Zaehler > 0 Then
                        OFF_Stunde = Seku_OFF_Zaehler \ 3600
                    Else
                        OFF_Stunde = 0
                    End If
                    RestMin = Seku_OFF_Zaehler Mod 3600
                    If RestMin > 0 Then
                        OFF_Minute = RestMin \ 60
                    Else
                        OFF_Minute = 0
                    End If
                    RestSek = RestMin Mod 60
                    If m_Out(6).Anzahl > 15 Then
                        VDF.WriteInt(m_Out(6).GR, m_Out(6).PV, CInt(OFF_Stunde), 0)
                    End If
                    If m_Out(7).Anzahl > 7 Then
                        VDF.WriteBitB(m_Out(7).GR, m_Out(7).PV, m_Out(7).Offset, 8, CInt(OFF_Minute), 0)
                    End If
                    If m_Out(8).Anzahl > 7 Then
                        VDF.WriteBitB(m_Out(8).GR, m_Out(8).PV, m_Out(8).Offset, 8, RestSek, 0)
                    End If
                End If

            End If

            ' TickCount difference in milliseconds, exposed as FB_RunningTime.
            T1 = System.Environment.TickCount
            m_FB_RunningTime = T1 - T0
        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' The Static flag makes the calibration run at most once per instance. On Windows CE it
    ''' busy-waits until Now.Second changes, then records the tick remainder at that boundary as the
    ''' zero point for Milliseconds.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static SetinWork As Boolean
        If SetinWork = True Then
            Exit Sub
        End If
        SetinWork = True

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim start, actual As Integer
            start = 0
            actual = 0

            start = Now.Second
            actual = start

            Do While (actual = start)
                actual = Now.Second
            Loop

            ' TickCount becomes negative after it wraps, so 1000 is added to the remainder before
            ' it is used as an offset.
            MilliSeconds_offset = (System.Environment.TickCount Mod 1000)
            If (MilliSeconds_offset < 0) Then
                MilliSeconds_offset += 1000
            End If
        End If
    End Sub


    ''' <summary>
    ''' Milliseconds elapsed since the calibrated second boundary, clamped to 0 to 999. Example:
    ''' offset 250 and tick remainder 100 give 1000 + 100 - 250 = 850.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim tickMs As Integer

        tickMs = (Environment.TickCount Mod 1000)
        If (tickMs < 0) Then
            tickMs += 1000
        End If

        If (tickMs >= MilliSeconds_offset) Then
            Milliseconds = (tickMs - MilliSeconds_offset)
        Else
            Milliseconds = (1000 + tickMs - MilliSeconds_offset)
        End If

        If (Milliseconds < 0) Then
            Milliseconds = 0
        End If

        If (Milliseconds > 999) Then
            Milliseconds = 999
        End If
    End Function

    ''' <summary>
    ''' On Windows CE the current time is refined with the calibrated millisecond part; on other
    ''' platforms it is DateTime.Now unchanged.
    ''' </summary>
    Public Function GetNow() As Date
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            GetNow = System.DateTime.Now
            GetNow = GetNow.AddMilliseconds(Milliseconds())
        Else
            GetNow = System.DateTime.Now
        End If

    End Function

    'Old F()
    Public Function FB_Execute(ByRef IN_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Out_P() As FB_Interfaces.Lannetec.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
    End Function

    Public ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Max Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Example GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.1.2"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.10.26"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Adds up the character codes and returns the square root rounded to an integer, as text; an
    ''' empty string returns an empty string. Example: "AB" gives 65 + 66 = 131, whose root 11.45
    ''' becomes "11".
    ''' </summary>
    Public Function FB_CRC(t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim crc As Integer = 0
        For i As Integer = 0 To t.Length - 1
            crc = crc + Asc(t.Substring(i, 1))
        Next
        crc = CInt(System.Math.Sqrt(crc))
        Return crc.ToString

    End Function

    Public ReadOnly Property FB_RunningTime As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            ' Running Time in Millisec
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Every index, including unknown ones, reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case Else
                    Return "BIT"

            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index -1 returns the block's category name, "timer", looked up through the CategorieType
    ''' value.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.timer)
                Case 0
                    Return "state"
                Case 1
                    Return "reset"
                Case 2
                    Return "break"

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
    Dim Categories() As String = {"none", 'CategorieType.none
        "logic", 'CategorieType.logic
        "data_management", 'CategorieType.data_management
        "math_functions", 'CategorieType.math_functions
        "converter", 'CategorieType.converter
        "impulse_signal_gen", 'CategorieType.impulse_signal_gen
        "management_ratios", 'CategorieType.management_ratios
        "timer", 'CategorieType.timer
        "controlling", 'CategorieType.controlling
        "handling_input_ass"} 'CategorieType.handling_input_ass
    ''' <summary>
    ''' Eight typed entries, indices 0 to 7, matching Out_Parameter_Length; any other index reports
    ''' BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "DINT"
                Case 1
                    Return "DINT"
                Case 2
                    Return "INT"
                Case 3
                    Return "BYTE"
                Case 4
                    Return "BYTE"
                Case 5
                    Return "INT"
                Case 6
                    Return "BYTE"
                Case 7
                    Return "BYTE"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "s ON"
                Case 1
                    Return "s OFF"
                Case 2
                    Return "ON h"
                Case 3
                    Return "ON m"
                Case 4
                    Return "ON s"
                Case 5
                    Return "OFF h"
                Case 6
                    Return "OFF m"
                Case 7
                    Return "OFF s"
                Case Else
                    Return " "
            End Select
        End Get
    End Property

    Public ReadOnly Property OUT_Parameter_Optional(Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional

        Get
            Select Case Index
                Case 0
                    Return 0
                Case 1
                    Return 0
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case 5
                    Return 0
                Case 6
                    Return 0
                Case 7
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
    Public ReadOnly Property FB_ConditionMust As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            ' Asks the host to run the block with the per-second condition, which fits FB_Execute
            ' adding elapsed whole seconds.
            Return Conditions.FB_Sekuendlich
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
    Public ReadOnly Property FB_Description As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language 0 gets the German text; every other ID falls back to English.
            Select Case m_LanguageID
                Case 0
                    Return "Zeitmesser"
                Case 1
                    Return "chronometer"
                Case Else
                    Return "chronometer"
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
    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    Dim m_MainForm As Object

    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned before FB_Execute runs, because every read and write there goes through
    ''' this interface.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
End Class
