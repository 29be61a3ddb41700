' Implements an on/off delay timer block for a host that calls FB_Init once with its input and
' output parameter tables and then calls FB_Execute repeatedly. FB_Execute reads the input, reset
' and negation bits through the VDF interface and runs a three-flag state machine (HilfsBit,
' TonMerker, Nachlauf) that persists between calls. It then writes the TON, TOFF and active bits
' back. Delays are measured by comparing GetNow against the shared StartTime, and on Windows CE
' GetNow adds a TickCount-based millisecond part. The remaining members report fixed parameter
' metadata and hold references the host assigns, of which VDF must be set before FB_Execute
' touches any connected parameter.
Option Explicit On
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
#Region "Declarations"
    ''' <summary>
    ''' Every bit and integer read or write in FB_Execute goes through this reference; if it is
    ''' Nothing when a connected slot is used, the resulting exception is caught and stored in
    ''' p_ErrorString.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK 'Schnittstelle zum VISAM Object Kernel
    Private m_VISAMVB As IVISAMVB
    Private m_Timeout As Int32 = 1000
    Private m_Modus As Int32 = 0            '1= GFB_Condition
    Private m_Error As Int32
    Private m_Fehlerstring As String
    Private m_BinNochDran As Boolean      'RE_TrigStart und RE_TrigBeenden
    Private Helper As Boolean
    Private m_LanguageID As Int32
    Private m_Condition As Int32
    Private m_FB_RunningTime As Int64
    Private m_FB_NR As Int32
    ''' <summary>
    ''' Filled by FB_Init; FB_Execute uses only input slots 1 to 4 (state, time, reset, negation, in
    ''' the order IN_Parameter_Description lists them from index 0) and output slots 1 to 3 (TON,
    ''' TOFF, active). Anzahl is treated as 1 for a bit, 16 or 32 for an integer width, and greater
    ''' than 0 for a connected slot.
    ''' </summary>
    Private m_IN(255) As Visam.IFB.PV_Struct
    Private m_Out(255) As Visam.IFB.PV_Struct
    Private m_Name As String = "CALLARO FB TON_TOFF"
    Private m_IN_Parameter_Length As Int32 = 4
    Private m_Out_Parameter_Length As Int32 = 3
    Private m_Counter As Int32
    Private m_Flank_high As Int32
    Private m_Flank_low As Int32
    Dim strMessageboxtext As String = ""
    ''' <summary>
    ''' Set only by the Catch in FB_Execute and by the FB_ErrorText setter, so a message stays until
    ''' the host overwrites it.
    ''' </summary>
    Private p_ErrorString As String = ""
    ''' <summary>
    ''' True from the call that sees the input become active until the call that sees it inactive
    ''' again; this is what makes the rising and falling edges detectable.
    ''' </summary>
    Private HilfsBit As Boolean = False
    ''' <summary>
    ''' True while the off-delay after a falling edge is running.
    ''' </summary>
    Private Nachlauf As Boolean = False
    ''' <summary>
    ''' True once the on-delay has elapsed and TON was written 1, so that write happens only once
    ''' per activation.
    ''' </summary>
    Private TonMerker As Boolean = False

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
    ''' Indexed by CategorieType values, so the order must match the enum, e.g. timer = 7 selects
    ''' "timer".
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}
#End Region
    Private Enum Conditions
        FB_No_condition = 0
        FB_Zyklisch = 1
        FB_VDF_BEDINGUNG = 2
        FB_Sekuendlich = 3 'alle 1000 ms
        FB_Sekuendlich_10 = 4 'alle 10000ms (alle 10 Sekunden)
        FB_Minütlich = 5 'Alle 60 SEK
        FB_Minütlich_5 = 6 'Alle 5 Min
        FB_Minütlich_10 = 7 'Alle 10 Min
        FB_Minütlich_15 = 8 'Alle 15 Min
        FB_Stündlich = 9 'Alle 60 Min
        FB_Tageswechsel = 10 'Alle Tageswechsel
        FB_TagesAbschluss = 11 'Zur Erstellung von Berichten etc.. alle Tageswechsel
        FB_Wochenwechsel = 12 'Alle Tageswechsel
        FB_Monatswechsel = 13 'Alle Tageswechsel
        FB_Jahreswechsel = 14 'Alle Tageswechsel
        FB_Bildwechsel = 30 'Alle Bildwechsel
        FB_Startabgeschlossen = 31 'Bedingung einmalig zum Bildstart
        FB_Beenden = 32 'Bedingung einmalig beim Verlassen der Funktion
        FB_FehlerCALROZO = 33
        FB_Feldeingabe = 34
        FB_LayerÄnderung = 35
        FB_LAST = 36
    End Enum
#Region "Events"
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal Value As String)
            p_ErrorString = Value
        End Set
    End Property

    Public Property FB_Paused() As Int32 Implements Visam.IFB.FB_Paused
        Get

        End Get
        Set(ByVal Value As Int32)

        End Set
    End Property


    Public ReadOnly Property FB_Threaded() As Int32 Implements Visam.IFB.FB_Threaded
        Get
            ''0...kein Threadbetrieb
            ''1...IVISAM_FB.FB_Execute wird mittels Thread ausgeführt. 
            ''2...EventExecute  ist der Haupt Aufrufpfad, IVISSAM_FB.FB_Execute wird nur mehr für die Kommunikation in Basic benötigt.
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies each supplied element to the same index; a table longer than 256 entries raises
    ''' IndexOutOfRangeException, and slots beyond the supplied length keep their previous contents.
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Int32) Implements Visam.IFB.FB_Init
        Dim idx As Integer

        For idx = 0 To IN_P.Length - 1
            m_IN(idx) = IN_P(idx)
        Next
        For idx = 0 To Out_P.Length - 1
            m_Out(idx) = Out_P(idx)
        Next

    End Sub
    Sub FB_Close() Implements Visam.IFB.FB_Close

    End Sub
    Function FB_Reset() As Int32 Implements Visam.IFB.FB_Reset

    End Function
    ''' <summary>
    ''' Runs reset, active output, negation, edge handling and off-delay expiry in that order on
    ''' every call; it returns 0 on every path because no return value is ever assigned.
    ''' </summary>
    Function FB_Execute() As Int32 Implements Visam.IFB.FB_Execute
        Try

            If FB_Paused = -1 Then Exit Function 'Pause wenn FB_Paused = -1
            Dim idx As Int32
            ' The bit value that counts as an active input: 1 normally, 0 when the negation
            ' parameter is set.
            Dim Eingangsnormal As Int32 = 1
            idx = 1

            If m_IN(3).Anzahl > 0 Then
                ' Reset clears the three flags and, if a delay was in progress, sets TON and TOFF to 0.
                ' It is checked before the input, so an input that is still active counts as a new
                ' rising edge in this same call and the on-delay starts again.
                If VDF.ReadBitB(m_IN(3).GR, m_IN(3).PV, m_IN(3).Offset, 1) = 1 Then 'Abarbeitung aussetzen
                    If HilfsBit Or Nachlauf Or TonMerker Then
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If

                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                        End If
                    End If
                    HilfsBit = False
                    Nachlauf = False
                    TonMerker = False
                End If
            End If

            ' The active bit is written before the input is evaluated, so it reflects the flags
            ' left by the previous call and the reset; on the call that detects a rising edge it
            ' still writes 0 and changes to 1 on the next call.
            If m_Out(3).Anzahl > 0 Then
                If (HilfsBit Or Nachlauf Or TonMerker) Then
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1, 0)
                Else
                    VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0, 0)
                End If
            End If

            idx = 4
            ' A non-empty constant takes precedence over a variable; a constant that CInt cannot
            ' convert throws, which is caught and recorded, and nothing after it in this call
            ' runs.
            If m_IN(idx).Anzahl = 1 Then
                If Not m_IN(idx).Konstante Is Nothing AndAlso m_IN(idx).Konstante.Length > 0 Then
                    'Wert TRUE bei konstante
                    If CInt(m_IN(idx).Konstante) = 1 Then 'kennzeichen normal
                        Eingangsnormal = 0
                    End If
                Else
                    'Wert TRUE bei variablen
                    If m_IN(idx).Anzahl = 1 Then
                        If VDF.ReadBitB(m_IN(idx).GR, m_IN(idx).PV, m_IN(idx).Offset, 1) = 1 Then
                            Eingangsnormal = 0
                        End If
                    End If
                End If
            End If

            ' The input is evaluated only when slot 1 is a single bit; otherwise the flags change
            ' only through reset and off-delay expiry.
            If m_IN(1).Anzahl = 1 Then ' Eingang Aktion setzen
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = Eingangsnormal Then
                    ' Rising edge: TON is forced to 0, TOFF to 1, any running off-delay is
                    ' abandoned and the on-delay deadline is computed.
                    If Not HilfsBit Then
                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If

                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If
                        HilfsBit = True
                        Nachlauf = False
                        StartTime = GetNow()
                        ' A constant time wins; otherwise width 16 uses ReadInt and width 32 uses
                        ' ReadDint, and any other width keeps the previous Zeitwert (0 on the
                        ' first activation).
                        If Not m_IN(2).Konstante Is Nothing AndAlso m_IN(2).Konstante.Length > 0 Then
                            'START TIME
                            Zeitwert = CInt(m_IN(2).Konstante)
                        Else
                            If m_IN(2).Anzahl = 16 Then Zeitwert = VDF.ReadInt(m_IN(2).GR, m_IN(2).PV)
                            If m_IN(2).Anzahl = 32 Then Zeitwert = VDF.ReadDint(m_IN(2).GR, m_IN(2).PV)

                        End If
                        ' Example: Zeitwert 500 and an edge at 10:00:00.000 give StartTime
                        ' 10:00:00.500; TON becomes 1 on the first later call whose GetNow is past
                        ' that.
                        StartTime = StartTime.AddMilliseconds(Zeitwert)


                    End If

                    ' The comparison is strict, so with Zeitwert 0 TON is set in the same call
                    ' only if the clock has already moved on.
                    If GetNow > StartTime Then

                        'SPS-Eingang kurzzeitig auf Logisch1 setzen
                        If TonMerker = False Then
                            If m_Out(1).Anzahl = 1 Then
                                VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                            End If

                            If m_Out(2).Anzahl = 1 Then
                                VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                            End If
                            TonMerker = True
                        End If
                    End If
                Else
                    TonMerker = False
                    ' Falling edge: TON goes to 0 while TOFF stays 1, and the off-delay uses the
                    ' Zeitwert captured at the rising edge without reading it again. If the input
                    ' drops before the on-delay elapsed, TON never rose but TOFF still holds for
                    ' the full delay.
                    If HilfsBit Then

                        If m_Out(1).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                        End If

                        If m_Out(2).Anzahl = 1 Then
                            VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1, 0)
                        End If
                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(Zeitwert)
                        HilfsBit = False
                        Nachlauf = True
                    End If

                End If

            End If
            ' Checked on every call, even when the input slot is not connected. Example: a fall at
            ' 10:00:02.000 with Zeitwert 500 turns both outputs off on the first call after
            ' 10:00:02.500; a new rising edge before then clears Nachlauf, so TOFF stays 1
            ' throughout.
            If Nachlauf = True Then
                If GetNow > StartTime Then
                    If m_Out(1).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    End If

                    If m_Out(2).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0, 0)
                    End If
                    Nachlauf = False
                End If

            End If
        Catch ex As Exception
            ' Bits already written in this call stay written and the flags may be only partly
            ' updated; the next call continues from that state.
            p_ErrorString = ex.ToString()
        End Try
    End Function


    ''' <summary>
    ''' Deadline shared by the on-delay and the off-delay; each edge overwrites it.
    ''' </summary>
    Private StartTime As DateTime
    Private Zeitwert As Int32

    ''' <summary>
    ''' Holds TickCount mod 1000 at the moment a change of Now.Second was observed, so Milliseconds
    ''' counts from that second boundary; it stays 0 on other platforms.
    ''' </summary>
    Private MilliSeconds_offset As Int32
    ''' <summary>
    ''' The Static flag makes the calibration run once per instance; on Windows CE the first call
    ''' busy-waits up to a second for Now.Second to change.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static doneAlready As Boolean = False
        If Not doneAlready Then
            doneAlready = True
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                Dim oldSecond As Int32 = 0
                Dim newSecond As Int32 = 0
                oldSecond = Now.Second
                newSecond = oldSecond
                Do While newSecond = oldSecond
                    newSecond = Now.Second
                Loop
                MilliSeconds_offset = Environment.TickCount Mod 1000
                If MilliSeconds_offset < 0 Then
                    MilliSeconds_offset = MilliSeconds_offset + 1000
                End If
            End If
        End If
    End Sub

    'wird alleine nicht benötigt, wohl aber durch Extension für DateTime.Now
    'Er liefert die Milisekunden, aber nicht wie die echte JetzZeit, sondern erst seit dem Start gezählt,
    'um den Wert der Millisekunda auf 0 - 999 zu begrenzen
    Private Function Milliseconds() As Int32
        ' Example: with offset 300 and TickCount mod 1000 = 100, the result is 1000 + 100 - 300 =
        ' 800. A negative TickCount such as -250 first gives -250, which is corrected to 750.
        Dim milliSecondsNow As Int32
        milliSecondsNow = Environment.TickCount Mod 1000
        'Tickcount can be negative
        If milliSecondsNow < 0 Then
            milliSecondsNow = milliSecondsNow + 1000
        End If
        'now correct the offset, so it may start with 0
        If milliSecondsNow >= MilliSeconds_offset Then
            Milliseconds = milliSecondsNow - MilliSeconds_offset
        Else
            Milliseconds = 1000 + milliSecondsNow - MilliSeconds_offset
        End If
        'should not be possible, but anyway
        If Milliseconds < 0 Then
            Milliseconds = 0
        End If
        'should not be possible, but anyway
        If Milliseconds > 999 Then
            Milliseconds = 999
        End If
    End Function
    ''' <summary>
    ''' On Windows CE returns Now plus 0 to 999 ms from Milliseconds, calibrating on first use;
    ''' elsewhere returns Now unchanged.
    ''' </summary>
    Public Function GetNow() As DateTime
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim t As DateTime
            t = Now
            t = t.AddMilliseconds(Milliseconds())
            Return t
        Else
            Return Now
        End If
    End Function
    ''' <summary>
    ''' This overload has an empty body and returns 0; the timer logic lives in the parameterless
    ''' FB_Execute.
    ''' </summary>
    Function FB_Execute(ByRef IN_P() As visam.IFB.PV_Struct, ByRef Out_P() As visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute

    End Function
#End Region
#Region "Properties"
    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "Max Mustermann"

        End Get
    End Property
    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2019 Muster Automation, www.muster-automation.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.1.3"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2019.06.26"
        End Get
    End Property
    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' Sums the Asc codes of all characters, takes the square root and rounds with CInt. Example:
    ''' "AB" gives 65 + 66 = 131, sqrt about 11.45, result "11". An empty string returns "".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        Dim countAsc As Integer
        Dim i As Integer

        If t.Length = 0 Then Return ""

        For i = 0 To t.Length - 1
            countAsc = countAsc + Asc(t.Substring(i, 1))
        Next

        countAsc = CInt(Math.Sqrt(countAsc))
        Return countAsc.ToString()
    End Function

    Public ReadOnly Property FB_RunningTime() As Int64 Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Int32) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"
                ' Index 1 is the time input, matching the ReadDint path for a 32-bit slot 2 in
                ' FB_Execute.
                Case 1 : Return "DINT"
                Case 2 : Return "BIT"
                Case 3 : Return "BIT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 2
                Case 1 : Return 2
                Case 2 : Return 0
                Case Else : Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Int32) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index
                ' Index -1 reports the block's category rather than a parameter.
                Case -1 : Return Categories(CategorieType.timer)
                Case 0 : Return "state"
                Case 1 : Return "time in ms"
                Case 2 : Return "reset"
                Case 3 : Return "neg.IN-state"
                Case Else : Return String.Empty
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Four, matching descriptions 0 to 3.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Length() As Int32 Implements Visam.IFB.IN_Parameter_Length
        Get
            'Maximale Anzahl der Parameter
            Return m_IN_Parameter_Length
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Int32) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0 : Return "BIT"   'TON
                Case 1 : Return "BIT"   'TOFF
                Case 2 : Return "BIT"
                Case 3 : Return "BIT"
                Case Else : Return "BIT"
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Int32) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0 : Return "TON"
                Case 1 : Return "TOFF"
                Case 2 : Return "active"
                Case Else : Return String.Empty
            End Select
        End Get
    End Property
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0 : Return 1
                Case 1 : Return 1
                Case 2 : Return 0
                Case Else : Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Three, matching TON, TOFF and active.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Length() As Int32 Implements Visam.IFB.Out_Parameter_Length
        Get
            'Maximale Anzahl der Parameter
            Return m_Out_Parameter_Length
        End Get
    End Property
    Public Property FB_Condition() As Int32 Implements Visam.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Int32)
            m_Condition = Value
        End Set
    End Property
    Public ReadOnly Property FB_ConditionMust() As Int32 Implements Visam.IFB.FB_ConditionMust
        Get
            Return 1
        End Get
    End Property
    Public Property FB_LanguageID() As Int32 Implements Visam.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Int32)
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            ' Any language other than German falls back to the English text.
            Select Case m_LanguageID
                Case LanguageID.German : Return "Ein-/Ausschaltverzögerung"
                Case LanguageID.English : Return "On/Off delay"
                Case Else : Return "On/Off delay"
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

    Public Property FB_Timeout() As Int32 Implements Visam.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Int32)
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
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned by the host before FB_Execute reads or writes any connected slot.
    ''' </summary>
    Public Property VDF() As Visam.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As Visam.IVDF)
            m_VDF = Value
        End Set
    End Property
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
