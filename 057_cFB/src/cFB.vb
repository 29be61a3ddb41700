' Implements a function block that, once a bit input is set, waits a delay, then raises up to
' fifteen signal bits for an ON time, and then clears them and sets a final "done" bit, all
' through the host's VDF data interface. The host copies the parameter slots in with FB_Init,
' assigns VDF, and then calls the parameterless FB_Execute. The state is held in OnBit, OffBit and
' StartTime and only moves on when FB_Execute runs, so the host must call it over and over. Every
' time is a deadline that is checked against GetNow. On Windows CE, GetNow adds a millisecond part
' that it works out from the tick counter. The other members report fixed parameter, category,
' name and platform data to the host, or keep values the host assigns.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

    Dim m_VDF As IVDF
    Dim m_DEBUG As IDEBUG
    Dim m_CALROZO As IVOK
    Dim m_VISAMVB As IVISAMVB


    Dim m_Timeout As Integer = 1000
    Dim m_Modus As Integer = 0

    Dim m_Error As Integer
    Dim m_Fehlerstring As String
    Dim m_BinNochDran As Boolean
    Dim Helper As Boolean

    Dim m_LanguageID As Integer
    Dim m_Condition As Integer
    Dim m_FB_RunningTime As Long
    Dim m_FB_NR As Integer

    ''' <summary>
    ''' FB_Init fills these 256 slots. FB_Execute reads only input slots 1 to 3 and output slots 1
    ''' to 16, and never reads slot 0.
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB Flick_Pulse"
    ''' <summary>
    ''' These lengths match the slots FB_Execute uses: three inputs (state, delay, ON time) and
    ''' sixteen outputs (fifteen signals plus done).
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 3
    Private m_Out_Parameter_Length As Integer = 16

    Private strMessageboxtext As String = ""
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' Holds ex.ToString of the last exception caught in FB_Execute. A later successful run does
    ''' not clear it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property
    Dim HilfsBit As Boolean = False
    Dim Nachlauf As Boolean = False
    Dim TonMerker As Boolean = False
    ''' <summary>
    ''' OnBit and OffBit form the state pair and hold only 0 or -1. (0,0) is idle, (0,-1) means the
    ''' delay is running, and (-1,0) means the ON time is running or has ended. Both go back to 0
    ''' when the input drops.
    ''' </summary>
    Dim OnBit As Integer
    Dim OffBit As Integer

    ''' <summary>
    ''' Both times are in milliseconds and start at 1. They keep their last value, which FB_Execute
    ''' reuses when the slot gives neither a constant nor a variable.
    ''' </summary>
    Dim ON_Zeitwert As Integer = 1
    Dim Ein_Verzoeg As Integer = 1
    Dim Anzahl_ON As Integer = 0
    ''' <summary>
    ''' Despite its name, this holds the next deadline: the current time plus either the delay or
    ''' the ON time.
    ''' </summary>
    Dim StartTime As DateTime
    Dim MilliSeconds_offset As Integer
    ''' <summary>
    ''' The value of each member equals its index in Categories. For example, impulse_signal_gen is
    ''' 5, and Categories(5) is "impulse_signal_gen".
    ''' </summary>
    Private Enum CategorieType As Integer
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
    ''' Members 0 to 14 are numbered in order. FB_Bildwechsel jumps to 30, and the members after it
    ''' count on from there, so FB_LAST is 36.
    ''' </summary>
    Private Enum Conditions As Integer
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
    ''' The getter always returns the Integer default 0, and the setter keeps nothing.
    ''' </summary>
    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the host's arrays element by element. An array with more than 256 elements throws
    ''' IndexOutOfRangeException. A shorter array leaves the higher slots with whatever they held
    ''' before.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) _
                                                                                        Implements Visam.IFB.FB_Init

        Dim i As Integer
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements Visam.IFB.FB_Close
    End Sub

    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset
    End Function

    ''' <summary>
    ''' Returns 0 on every path, because no return value is ever assigned. Any exception, including
    ''' one from an unassigned VDF, ends the call and is kept for FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Dim i As Object
        Try
            If FB_Paused = -1 Then
                Exit Function
            End If
            ' When slot 1 has an Anzahl of 0 or less, the bit is not read and TonMerker keeps the
            ' last value read.
            If m_IN(1).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    TonMerker = True
                Else
                    TonMerker = False
                End If
            End If

            ' The three state checks below run in order within one call. A check can act on a
            ' state that the check before it set in the same call, but only once GetNow has passed
            ' the new deadline, which is always at least 1 ms ahead.
            If TonMerker = True Then
                If OnBit = 0 And OffBit = 0 Then
                    ' A constant takes precedence over a linked variable. With neither, the last
                    ' delay, 1 at first, is used again. A non-numeric constant makes CInt throw, and
                    ' the block stays idle.
                    If m_IN(2).Konstante IsNot Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                        Ein_Verzoeg = CInt(m_IN(2).Konstante)
                    ElseIf m_IN(2).Anzahl > 15 Then
                        Ein_Verzoeg = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
                    End If
                    If Ein_Verzoeg < 1 Then
                        Ein_Verzoeg = 1
                    End If
                    ' Clears all sixteen outputs, done included, before the delay starts, so a
                    ' done bit left from an earlier run is dropped.
                    For i = 1 To 16
                        If m_Out(i).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                        End If
                    Next
                    ' For example, a delay of 500 started at 10:00:00.000 gives a deadline of
                    ' 10:00:00.500. The first call after that time raises the signals.
                    StartTime = GetNow()
                    StartTime = StartTime.AddMilliseconds(Ein_Verzoeg)
                    OffBit = -1
                End If
                If OnBit = 0 And OffBit = -1 Then
                    If GetNow() > StartTime Then
                        ' Sets only signals 1 to 15. Output 16, done, stays cleared while the
                        ' pulse is on.
                        For i = 1 To 15
                            If m_Out(i).Anzahl = 1 Then
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 1, 0)
                            End If
                        Next
                        OnBit = -1
                        OffBit = 0
                        If m_IN(3).Konstante IsNot Nothing AndAlso m_IN(3).Konstante.Length > 0 Then
                            ON_Zeitwert = CInt(m_IN(3).Konstante)
                        ElseIf m_IN(3).Anzahl > 15 Then
                            ON_Zeitwert = VDF.ReadInt(m_IN(3).GR, m_IN(3).PV)
                        End If
                        If ON_Zeitwert < 1 Then
                            ON_Zeitwert = 1
                        End If
                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(ON_Zeitwert)
                    End If
                End If
                ' OnBit stays -1 after the ON time ends. While the input stays set, each later
                ' call writes the signals to 0 and done to 1 again. A new pulse needs the input to
                ' drop first so the flags reset.
                If OnBit = -1 Then
                    If GetNow() > StartTime Then
                        For i = 1 To 15
                            If m_Out(i).Anzahl = 1 Then
                                VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                            End If
                        Next
                        If m_Out(16).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(16).GR, m_Out(16).PV, m_Out(16).Offset, 1, 1, 0)
                        End If
                    End If
                End If
                Exit Function
            End If
            ' When the input has dropped, the outputs are cleared only if a run had begun. From
            ' idle, nothing is written.
            If OnBit = -1 Or OffBit = -1 Then
                For i = 1 To 16
                    If m_Out(i).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(i).GR, m_Out(i).PV, m_Out(i).Offset, 1, 0, 0)
                    End If
                Next
            End If
            OnBit = 0
            OffBit = 0
        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' A Static local in an instance method is kept per instance, so the setup below runs once for
    ''' each block. On Windows CE the first call busy-waits for up to about one second. On any other
    ''' platform it only sets the flag.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static b As Boolean
        If Not b Then

            b = True
            If Environment.OSVersion.Platform = PlatformID.WinCE Then

                'Will hang until the beginning of a second is reached
                Dim r1 As Integer = 0
                Dim r2 As Integer = 0
                r1 = Now.Second
                r2 = r1
                While r2 = r1
                    r2 = Now.Second
                End While

                'Get an offset for Milliseconds
                MilliSeconds_offset = Environment.TickCount Mod 1000
                ' TickCount turns negative after about 24.9 days, and VB Mod keeps the sign of the
                ' dividend, so 1000 is added.
                If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000

            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the tick count's position within the second, measured from the offset taken at a
    ''' second boundary, folded into 0 to 999. For example, with an offset of 300, a TC of 450 gives
    ''' 150, and a TC of 250 gives 1000 + 250 - 300 = 950.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim TC As Integer = Environment.TickCount Mod 1000
        If TC < 0 Then TC += 1000
        Dim Ret As Integer

        ' When TC equals the offset, the result is 0.
        If TC >= MilliSeconds_offset Then
            Ret = TC - MilliSeconds_offset
        Else
            Ret = 1000 + TC - MilliSeconds_offset
        End If

        If Ret < 0 Then Ret = 0
        If Ret > 999 Then Ret = 999

        Return Ret
    End Function

    ''' <summary>
    ''' All deadlines in FB_Execute are set and compared with this, so both sides of each comparison
    ''' use the same clock. On Windows CE, the first call can block in InitMilliSeconds.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then

            InitMilliSeconds()
            Dim Ret As DateTime = DateTime.Now
            Ret = Ret.AddMilliseconds(Milliseconds)
            Return Ret
        End If

        Return DateTime.Now

    End Function

    Public Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute
        FB_Execute = 0
    End Function
    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            FB_Vendor = "John Sample"
        End Get

    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            FB_Copyright = "(c) 2018 Example Automation GmbH, www.automation.example"
        End Get

    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            FB_Version = "1.0.0.5"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            FB_DateCreated = "2018.10.23"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            FB_IsLicensed = 1
        End Get
    End Property

    ''' <summary>
    ''' Sums Asc of every character and stores Math.Sqrt of that sum in an Integer, which rounds to
    ''' the nearest whole number. For example, "AB" gives 65 + 66 = 131, sqrt is about 11.45, so the
    ''' result is "11". Strings with the same sum give the same result. A Nothing argument throws at
    ''' t.Length.
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        Dim i As Integer
        Dim r As Integer

        If t.Length = 0 Then
            FB_CRC = ""
            Exit Function
        End If

        r = 0
        For i = 0 To t.Length - 1
            r = r + Asc(t.Substring(i, 1))
        Next
        r = Math.Sqrt(r)
        FB_CRC = r.ToString ' Ergebnis als Text zurückgeben

    End Function


    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Index 0 reports BIT, indexes 1 to 3 report INT, and any other index reports BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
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

    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get

            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 0
                Case 2
                    Return 2
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Index -1 returns the category name, "impulse_signal_gen". Indexes 0 to 2 describe state,
    ''' delay and ON time, which FB_Execute reads from m_IN slots 1 to 3.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(CategorieType.impulse_signal_gen)
                Case 0
                    Return "state"
                Case 1
                    Return "delay ms"
                Case 2
                    Return "ON time ms"
                Case 3
                    Return ""
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property IN_Parameter_Length() As Integer Implements Visam.IFB.IN_Parameter_Length
        Get
            IN_Parameter_Length = m_IN_Parameter_Length
        End Get
    End Property

    ''' <summary>
    ''' Every index, in range or not, reports BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 To 15
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property


    ''' <summary>
    ''' The + binds tighter than &amp;, and the "1" from 1.ToString is added as a number. So index 0
    ''' gives "signal 1" and index 14 gives "signal 15". Index 15, "done", is the bit FB_Execute
    ''' writes to m_Out(16).
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 To 14
                    Return "signal " & Index + 1.ToString
                Case 15
                    Return "done"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 for every index.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index

                Case Else
                    Return 1
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Out_Parameter_Length = m_Out_Parameter_Length
        End Get
    End Property

    Public Property FB_Condition() As Integer Implements Visam.IFB.FB_Condition
        Get
            FB_Condition = m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    'Beim Befehl aktive Bedingungen
    Public ReadOnly Property FB_ConditionMust() As Integer Implements Visam.IFB.FB_ConditionMust
        Get
            ' Returns 1, the cyclic condition, which fits the need to call FB_Execute repeatedly
            ' for the timing to move on.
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

    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Language ID 0 gives "Wisch Impuls". Every other ID gives the English name.
            Select Case m_LanguageID
                Case 0
                    Return "Wisch Impuls"
                Case 1
                    Return "Flick pulse"
                Case Else
                    Return "Flick pulse"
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

    Public Property FB_NR() As Integer Implements Visam.IFB.FB_NR
        Get
            FB_NR = m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property

    Public Property FB_Timeout() As Integer Implements Visam.IFB.FB_Timeout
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
            'Lies: Kann eine GUI aufrufen
            Return False

        End Get
    End Property
    Dim m_MainForm As Object
    ''' <summary>
    ''' The Form argument is ignored. One stored object serves every index.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned before FB_Execute reads or writes a slot. Otherwise the call throws
    ''' NullReferenceException, which is caught and kept in FB_ErrorText.
    ''' </summary>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            VDF = m_VDF
        End Get

        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property
    Public Property CALROZO() As Visam.IVOK Implements Visam.IFB.CALROZO
        Get
            CALROZO = m_CALROZO
        End Get
        Set(ByVal Value As Visam.IVOK)
            m_CALROZO = Value
        End Set
    End Property
    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            DEBUG = m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property
    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            VISAMVB = m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

    Dim onZaehler As Integer

    ''' <summary>
    ''' The order must match CategorieType, because IN_Parameter_Description indexes this array with
    ''' an enum value.
    ''' </summary>
    Dim Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
End Class
