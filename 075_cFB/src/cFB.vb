' Implements a setpoint adjuster function block. Plus, minus and interval bit inputs step a value
' between a minimum and a maximum, and the result is written to a REAL output, an INT output, or
' both. The host copies its parameter slots in through FB_Init, assigns VDF, and then calls the
' parameterless FB_Execute repeatedly. Edge flags, button flags, a shared repeat deadline and the
' working value persist in fields between those calls. GetNow supplies the clock for the repeat
' timing. The descriptor properties report the type, description and optional code of each
' parameter slot to the host.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports System.Threading

Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB
    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute. A later pass that succeeds does
    ''' not clear it, so it keeps the last failure until the host overwrites it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements Visam.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Members count up from 0 through FB_Jahreswechsel (14). The explicit 30 restarts numbering,
    ''' so FB_Bildwechsel is 30, FB_Startabgeschlossen is 31, and so on, and 15 to 29 have no name.
    ''' </summary>
    Private Enum Conditions As Integer
        FB_No_condition = 0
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




#Region "Globale Variablen"

#Region "Property Variablen"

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
    ''' Each array holds 256 slots. FB_Init copies the host arrays index for index, and FB_Execute
    ''' reads inputs from slots 1 to 6 and outputs from slots 1 and 2.
    ''' </summary>
    Private m_IN(255) As FB_Interfaces.Lannetec.IFB.PV_Struct
    Private m_Out(255) As FB_Interfaces.Lannetec.IFB.PV_Struct

    ''' <summary>
    ''' Default block name. The host can replace it through FB_Name.
    ''' </summary>
    Private m_Name As String = "CALLARO FB Set_GValue"
    Private m_IN_Parameter_Length As Integer = 6
    Private m_Out_Parameter_Length As Integer = 2
    ''' <summary>
    ''' Set to 1 by FB_Init when the current culture parses "3.14" as 3.14 (period decimal
    ''' separator), otherwise 0. DezFormat uses it to pick which separator to normalise to.
    ''' </summary>
    Private DezTrenZ As Short = 0
    ''' <summary>
    ''' PFlanke, MFlanke and IFlanke remember that the input was high on the previous pass, so an
    ''' edge is seen only once. PFlaBit and MFlaBit request one immediate step, and FB_Execute
    ''' consumes that request in the same pass.
    ''' </summary>
    Private PFlanke As Boolean
    Private PFlaBit As Boolean
    Private MFlanke As Boolean
    Private MFlaBit As Boolean
    Private IFlanke As Boolean
    ''' <summary>
    ''' Working copy of the output value. While any button is held it is reloaded from the
    ''' configured output, so a value changed elsewhere becomes the base for the next step.
    ''' </summary>
    Private AusgabeWert As Single
    ''' <summary>
    ''' Direction of interval mode: False counts up toward MaxWert, True counts down toward MinWert.
    ''' A plus edge sets it up, a minus edge sets it down, and it flips at each limit.
    ''' </summary>
    Private IntervMinus As Boolean
    Private strMessageboxtext As String = ""
    '=================================================================
    'ErrorText Variable
    Dim p_ErrorString As String = ""
    ''' <summary>
    ''' One deadline shared by all three buttons. Any new edge pushes it to now + 500 ms, and each
    ''' repeat step pushes it to now + 250 ms.
    ''' </summary>
    Dim StartTime As DateTime
    ''' <summary>
    ''' MinWert, MaxWert and SchrittWert keep their last read values between passes. If a slot has
    ''' neither a constant nor a 32-bit process value, the old value stays in use.
    ''' </summary>
    Private MinWert As Single
    Private MaxWert As Single
    Private SchrittWert As Single
    Private PlusTaste As Boolean = False
    Private EineTaste As Boolean = False
    Private MinusTaste As Boolean = False
    Private IntervTaste As Boolean
    ''' <summary>
    ''' Set whenever a step changes AusgabeWert. It causes the outputs to be written once at the end
    ''' of the pass and is then cleared.
    ''' </summary>
    Private AUpdate As Boolean = False
#End Region

#End Region

#Region "neues Interface"
    '14.12.09
    Private Enum CategorieType As Integer
        none = 0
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
    ''' Indexed by CategorieType values, so the array order must match the enum order.
    ''' IN_Parameter_Description(-1) relies on this.
    ''' </summary>
    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}


    Public Property FB_Paused() As Integer Implements Visam.IFB.FB_Paused
        Get
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements Visam.IFB.FB_Threaded
        Get
            Return 0 'Kein Threadbetrieb
        End Get
    End Property

    ''' <summary>
    ''' Takes copies of the host parameter slots and probes the culture's decimal separator. It must
    ''' run before FB_Execute, which reads only the copied m_IN and m_Out.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByVal Bedingung As Integer) Implements Visam.IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
        'Dezimaltrennzeichen ermitteln
        Dim Zahl As Double
        Zahl = 3.14
        ' CDbl parses with the current culture. Only when the period is the decimal separator does
        ' the result equal the literal 3.14, which selects DezTrenZ = 1.
        If CDbl("3.14") = Zahl Then
            DezTrenZ = 1
        Else
            DezTrenZ = 0
        End If
    End Sub
    Public Sub FB_Close() Implements Visam.IFB.FB_Close

    End Sub

    Public Function FB_Reset() As Integer Implements Visam.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Runs one scan. It samples the button inputs, refreshes limits and the current value while a
    ''' button is held, applies an immediate step on a fresh press, and auto-repeats once the shared
    ''' deadline has passed. Any change is written to the outputs. Exceptions are caught and stored
    ''' as text.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements Visam.IFB.FB_Execute
        Try
            If Me.FB_Paused = -1 Then Exit Try

            ' Cleared each pass. It ends up True only if at least one button flag is still set
            ' after all three inputs have been sampled.
            EineTaste = False
            ' Only slots with Anzahl > 0 are read. For an unconfigured slot the flag keeps
            ' whatever value it had before.
            If m_IN(1).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    EineTaste = True
                    PlusTaste = True
                    ' Rising edge of plus. It queues one immediate step, delays auto-repeat by 500
                    ' ms, and makes interval mode start upward.
                    If PFlanke = False Then
                        PFlaBit = True
                        StartTime = Me.GetNow
                        StartTime = StartTime.AddMilliseconds(500)
                        PFlanke = True
                        IntervMinus = False
                    End If
                Else
                    PFlanke = False
                    PlusTaste = False
                End If
            End If
            If m_IN(2).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(2).GR, m_IN(2).PV, m_IN(2).Offset, 1) = 1 Then
                    EineTaste = True
                    MinusTaste = True
                    ' Rising edge of minus. Same as plus, but interval mode will start downward.
                    If MFlanke = False Then
                        MFlaBit = True
                        StartTime = Me.GetNow
                        StartTime = StartTime.AddMilliseconds(500)
                        MFlanke = True
                        IntervMinus = True
                    End If
                Else
                    MinusTaste = False
                    MFlanke = False
                End If
            End If
            ' Read after plus and minus, so while interval is held it clears both flags and only
            ' interval stepping runs on the timer. A pending edge step from this pass is still
            ' applied later.
            If m_IN(6).Anzahl > 0 Then
                If VDF.ReadBitB(m_IN(6).GR, m_IN(6).PV, m_IN(6).Offset, 1) = 1 Then
                    EineTaste = True
                    IntervTaste = True
                    MinusTaste = False
                    PlusTaste = False
                    If IFlanke = False Then
                        StartTime = Me.GetNow
                        StartTime = StartTime.AddMilliseconds(500)
                        IFlanke = True
                    End If
                Else
                    IFlanke = False
                    IntervTaste = False
                End If
            End If
            If PlusTaste = False And MinusTaste = False And IntervTaste = False Then EineTaste = False
            If EineTaste = True Then
                Dim kk As Object
                kk = 3
                ' A non-empty constant string takes precedence over the process value. The string
                ' is passed through DezFormat, and assigning the returned string to a Single
                ' converts it with the current culture. For example, "2,5" becomes "2.5" when
                ' DezTrenZ is 1.
                If m_IN(kk).Konstante IsNot vbNullString AndAlso m_IN(kk).Konstante.Length > 0 Then
                    Dim IValueSingle As Object = Me.m_IN(kk).Konstante
                    MinWert = Me.DezFormat(CStr(IValueSingle))
                ElseIf m_IN(kk).Anzahl = 32 Then
                    MinWert = Me.VDF.ReadReal(m_IN(kk).GR, m_IN(kk).PV)
                End If
                kk = 4
                If m_IN(kk).Konstante IsNot vbNullString AndAlso m_IN(kk).Konstante.Length > 0 Then
                    Dim IValueSingle As Object = Me.m_IN(kk).Konstante
                    SchrittWert = Me.DezFormat(CStr(IValueSingle))
                ElseIf m_IN(kk).Anzahl = 32 Then
                    SchrittWert = Me.VDF.ReadReal(m_IN(kk).GR, m_IN(kk).PV)
                End If
                kk = 5
                If m_IN(kk).Konstante IsNot vbNullString AndAlso m_IN(kk).Konstante.Length > 0 Then
                    Dim IValueSingle As Object = Me.m_IN(kk).Konstante
                    MaxWert = Me.DezFormat(CStr(IValueSingle))
                ElseIf m_IN(kk).Anzahl = 32 Then
                    MaxWert = Me.VDF.ReadReal(m_IN(kk).GR, m_IN(kk).PV)
                End If
                ' Reloads the current value from the REAL output if it is 32 bits wide. Only when
                ' it is not does the INT output (16 bits) serve as the source.
                If m_Out(1).Anzahl = 32 Then
                    AusgabeWert = VDF.ReadReal(m_Out(1).GR, m_Out(1).PV)
                ElseIf m_Out(2).Anzahl = 16 Then
                    AusgabeWert = VDF.ReadInt(m_Out(2).GR, m_Out(2).PV)
                End If

            End If
            ' Reached 500 ms after a press and then every 250 ms while a button is held. If no
            ' button is held, the block still reaches here, but none of the step branches apply.
            If Me.GetNow > StartTime Then
                If IntervTaste = True Then
                    ' Ping-pong example with Min 0, Step 1.5, Max 10 and value 9. Since 9 < 8.5 is
                    ' false, the value is set to 10. The next tick finds 10 = Max and flips
                    ' IntervMinus, and the following tick steps down to 8.5.
                    If IntervMinus = False Then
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
                ' Plus and minus held together cancel each other, so neither repeat branch runs.
                If PlusTaste = True And MinusTaste = False Then
                    ' A full step is taken only while it stays within the limit. Otherwise the
                    ' value snaps to MaxWert once. For example, value 9 with Step 1.5 and Max 10
                    ' gives 10, not 10.5.
                    If AusgabeWert < MaxWert - SchrittWert Then
                        AusgabeWert = AusgabeWert + SchrittWert
                        AUpdate = True
                    Else
                        If AusgabeWert <> MaxWert Then
                            AusgabeWert = MaxWert
                            AUpdate = True
                        End If
                    End If
                End If
                If MinusTaste = True And PlusTaste = False Then
                    If AusgabeWert > MinWert + SchrittWert Then
                        AusgabeWert = AusgabeWert - SchrittWert
                        AUpdate = True
                    Else
                        If AusgabeWert <> MinWert Then
                            AusgabeWert = MinWert
                            AUpdate = True
                        End If
                    End If
                End If
                ' Re-arms the deadline 250 ms ahead, which sets the auto-repeat rate.
                StartTime = Me.GetNow
                StartTime = StartTime.AddMilliseconds(250)
            End If
            ' Applies the single step queued by the plus edge, using the same clamp rule as the
            ' repeat. The flag is then cleared so one press gives one immediate step.
            If PFlaBit = True And MinusTaste = False Then
                If AusgabeWert < MaxWert - SchrittWert Then
                    AusgabeWert = AusgabeWert + SchrittWert
                    AUpdate = True
                Else
                    If AusgabeWert <> MaxWert Then
                        AusgabeWert = MaxWert
                        AUpdate = True
                    End If
                End If
                PFlaBit = False
            End If
            If MFlaBit = True And PlusTaste = False Then
                If AusgabeWert > MinWert + SchrittWert Then
                    AusgabeWert = AusgabeWert - SchrittWert
                    AUpdate = True
                Else
                    If AusgabeWert <> MinWert Then
                        AusgabeWert = MinWert
                        AUpdate = True
                    End If
                End If
                MFlaBit = False

            End If
            If AUpdate = True Then
                ' The REAL output is written only if configured with 32 bits, and the INT output
                ' only if configured with 16 bits. Either one, both or neither may receive the
                ' value.
                If m_Out(1).Anzahl = 32 Then VDF.WriteReal(m_Out(1).GR, m_Out(1).PV, AusgabeWert, 0)
                If m_Out(2).Anzahl = 16 Then
                    ' Only values inside the signed 16-bit range go to the INT output. Outside it,
                    ' the INT write is skipped while the REAL write above still happens.
                    If AusgabeWert >= -32768.0 And AusgabeWert <= 32767.0 Then
                        VDF.WriteInt(m_Out(2).GR, m_Out(2).PV, AusgabeWert, 0)
                    End If
                End If
                AUpdate = False
            End If
        Catch ex As Exception
            ' The full exception text, including the stack trace, is kept for FB_ErrorText, and
            ' the exception is not rethrown to the host.
            p_ErrorString = ex.ToString
        End Try
    End Function
    'Zeit-Funktionen für Messages
#Region "klasse zyklus"

    Private m_OffsetInitialized As Boolean
    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Runs its body once per instance and only on WinCE. It waits for the wall-clock second to
    ''' change and records TickCount's phase within a second at that moment as MilliSeconds_offset.
    ''' </summary>
    Private Sub InitMilliSeconds()
        'is it sufficient to initialize once?
        If m_OffsetInitialized = True Then Exit Sub

        m_OffsetInitialized = True
        'this is a must only for a WindowsCE Device
        'or better ONLY for CALLARO PDA => Pocket PC 2003 OS devices
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim before, after As Integer
            before = 0
            after = 0

            ' Busy-waits on Now.Second until it ticks over, which can block for up to one second
            ' on the first call.
            before = Now.Second
            after = before
            'fill 1 whole second to get a new offset most accurate
            While after = before
                after = Now.Second
            End While
            'get the current offset of the milliseconds
            MilliSeconds_offset = Environment.TickCount Mod 1000

            ' TickCount is signed and becomes negative after it wraps, and Mod keeps the sign. For
            ' example, -250 Mod 1000 is -250, which becomes 750.
            If (MilliSeconds_offset < 0) Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If
    End Sub
    Private Function Milliseconds() As Integer
        Dim TICKOFFSET As Integer
        ' Current phase of TickCount within a 1000 ms cycle, normalised to 0 to 999 in the same
        ' way as the offset.
        TICKOFFSET = Environment.TickCount Mod 1000

        If (TICKOFFSET < 0) Then
            TICKOFFSET = TICKOFFSET + 1000
        End If

        Dim ms As Integer

        ' Gives the milliseconds since the last second boundary. Example with offset 300: a phase
        ' of 450 gives 150, and a phase of 100 gives 1000 + 100 - 300 = 800. Equal phases give
        ' 0.
        If TICKOFFSET >= MilliSeconds_offset Then
            ms = TICKOFFSET - MilliSeconds_offset
        Else
            ms = 1000 + TICKOFFSET - MilliSeconds_offset
        End If

        ' Keeps the result inside a valid millisecond range before it is added to the date.
        If ms < 0 Then ms = 0
        If ms > 999 Then ms = 999
        Return ms
    End Function
    ''' <summary>
    ''' Returns the wall-clock time used for all button timing. On WinCE it adds the millisecond
    ''' part from Milliseconds(); on other platforms it returns Date.Now directly.
    ''' </summary>
    Public Function GetNow() As DateTime
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim nowDate As DateTime = Date.Now()
            nowDate = nowDate.AddMilliseconds(Milliseconds())
            Return nowDate
        Else
            Return Date.Now()
        End If
    End Function

    ''' <summary>
    ''' Normalises both separators to the one the culture expects. With DezTrenZ = 0, "3.14" becomes
    ''' "3,14", and with 1, "0,5" becomes "0.5". Strings without either separator pass through
    ''' unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String
        Dim strAusgang As String
        'Wenn . oder , vorhanden, Komma auf auch in 3.14 auch x.00510 umsetzten
        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                strAusgang = strEingang.Replace(",", ".")
            Else
                strAusgang = strEingang.Replace(".", ",")
            End If
        Else
            strAusgang = strEingang
        End If
        Return strAusgang

    End Function

#End Region

    Public Function FB_Execute(ByRef IN_P() As Visam.IFB.PV_Struct, ByRef Out_P() As Visam.IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements Visam.IFB.FB_Execute

    End Function

    Public ReadOnly Property FB_Vendor() As String Implements Visam.IFB.FB_Vendor
        Get
            Return "M.Mustermann"
        End Get
    End Property

    Public ReadOnly Property FB_Copyright() As String Implements Visam.IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Automation GmbH, www.vendor.example"
        End Get
    End Property

    Public ReadOnly Property FB_Version() As String Implements Visam.IFB.FB_Version
        Get
            Return "1.0.0.6"
        End Get
    End Property

    Public ReadOnly Property FB_DateCreated() As String Implements Visam.IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements Visam.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes from Asc and returns the square root as text, or an empty string
    ''' for empty input. For "AB", 65 + 66 = 131, the square root is about 11.45, and the result is
    ''' "11".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements Visam.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim crc As Integer
        For x As Integer = 0 To t.Length - 1
            crc += Asc(t.Substring(x, 1))
        Next

        ' Assigning the Double square root to an Integer rounds it to the nearest whole number.
        ' The fraction is not truncated.
        crc = Math.Sqrt(crc)
        Return crc.ToString()
    End Function
    Public ReadOnly Property FB_RunningTime() As Long Implements Visam.IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Type reported for each input descriptor. FB_Execute reads these inputs from m_IN slots 1 to
    ''' 6, in the same order as cases 0 to 5 here.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT" ' Befehl +1
                Case 1
                    Return "BIT" ' Befehl -1
                Case 2
                    Return "REAL" 'MIN
                Case 3
                    Return "REAL" 'Schrittweite
                Case 4
                    Return "REAL" 'MAX
                Case 5
                    Return "BIT" 'Intervall
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Cases 0 to 4 return 2, and the interval input and any other index return 0.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2 ' Befehl +1
                Case 1
                    Return 2 ' Befehl -1
                Case 2
                    Return 2 'MIN
                Case 3
                    Return 2 'Schrittweite
                Case 4
                    Return 2 'MAX
                Case 5
                    Return 0 'Intervall
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index -1 returns the category name taken from Categories, which here is
    ''' "impulse_signal_gen". Unknown indexes return an empty string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.IN_Parameter_Description
        Get
            Select Case Index

                Case -1
                    Return Categories(CategorieType.impulse_signal_gen)
                Case 0
                    Return "plus"
                Case 1
                    Return "minus"
                Case 2
                    Return "Min. value"
                Case 3
                    Return "Step value"
                Case 4
                    Return "Max. value"
                Case 5
                    Return "Interval"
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
    ''' REAL at index 0 and INT at index 1, matching the 32-bit and 16-bit checks on m_Out slots 1
    ''' and 2 in FB_Execute. Any other index reports BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "REAL" 'Wert
                Case 1
                    Return "INT" 'Wert
                Case Else
                    Return "BIT"
            End Select

        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements Visam.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "value" 'Wert
                Case 1
                    Return "value" 'Wert
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Both value outputs return 1, and all other indexes return 0.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements Visam.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 1 'Wert REAL
                Case 1
                    Return 1 'Wert INT
                Case 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property Out_Parameter_Length() As Integer Implements Visam.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#Region "Default Properties"

    ''' <summary>
    ''' Stored and returned unchanged. FB_Execute does not read it.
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
            Return 1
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
    ''' Language 0 returns the German description, and every other ID, including 1, returns the
    ''' English one.
    ''' </summary>
    Public ReadOnly Property FB_Description() As String Implements Visam.IFB.FB_Description
        Get
            Select Case m_LanguageID

                Case 0
                    Return "Sollwertsteller"

                Case 1
                    Return "given value setup"
                Case Else
                    Return "given value setup"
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
            Return False
        End Get
    End Property

    Private m_MainForm As Object

    ''' <summary>
    ''' The Form argument is ignored. Get and Set only read and write the single m_MainForm field.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements Visam.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
#End Region

#Region "Implementierung Applikator (API)"

    ''' <summary>
    ''' Every process read and write in FB_Execute goes through this interface. It must be assigned
    ''' before the first execute in which a configured input is sampled; otherwise the resulting
    ''' exception ends up in FB_ErrorText.
    ''' </summary>
    Public Property VDF() As FB_Interfaces.Lannetec.IVDF Implements Visam.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As FB_Interfaces.Lannetec.IVOK Implements Visam.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As FB_Interfaces.Lannetec.IDEBUG Implements Visam.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As FB_Interfaces.Lannetec.IVISAMVB Implements Visam.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As FB_Interfaces.Lannetec.IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#End Region
#End Region
End Class
