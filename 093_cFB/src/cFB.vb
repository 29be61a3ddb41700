' Implements a cycle-driven ramp function block for the IFB host: while a state bit input is set,
' each elapsed delay raises an output value by a step up to a maximum, and once the bit clears the
' value steps back down to a minimum. The host hands over the parameter slots through FB_Init and
' sets the VDF accessor, then calls the parameterless FB_Execute repeatedly. That method reads the
' inputs through VDF, keeps the ramp state in instance fields between calls, and writes a status
' bit plus REAL and INT copies of the value back through VDF. GetNow and its millisecond helpers
' give sub-second timing on WinCE, and DezFormat adapts constant texts to the decimal separator
' found in FB_Init. The descriptor properties report the type, label and optional code of each
' slot to the host.
#Region "Imports"

Imports FB_Interfaces.Lannetec
Imports System.Windows.Forms
Imports System.Drawing

#End Region

Public Class cFB
    Implements IFB

    ''' <summary>
    ''' Host services set through the VDF, DEBUG, CALROZO and VISAMVB properties; FB_Execute does
    ''' all its reads and writes through m_VDF, and a null here ends each cycle in its Catch with
    ''' the exception text kept in p_ErrorString.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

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
    ''' Parameter slots filled by FB_Init; FB_Execute uses m_IN(1) to m_IN(5) and m_Out(1) to
    ''' m_Out(3), so descriptor index n matches slot n+1 (index 0 State is m_IN(1), index 3 Delay is
    ''' m_IN(4)).
    ''' </summary>
    Private m_IN(255) As IFB.PV_Struct
    Private m_Out(255) As IFB.PV_Struct

    Private m_Name As String = "CALLARO FB Ramp switch"
    ''' <summary>
    ''' Counts reported through IN_Parameter_Length and Out_Parameter_Length; they match the five
    ''' input and three output descriptors.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 5
    Private m_Out_Parameter_Length As Integer = 3

    ''' <summary>
    ''' 1 when the current culture reads a point as the decimal separator, 0 otherwise; set in
    ''' FB_Init and read by DezFormat.
    ''' </summary>
    Private DezTrenZ As Int16 = 0

    Dim PFlanke As Boolean
    Dim PFlaBit As Boolean

    Dim MFlanke As Boolean
    Dim MFlaBit As Boolean

    ''' <summary>
    ''' Edge memory for the state bit: True once the rising edge has loaded PauseZeit and started
    ''' the first delay, cleared when the bit reads 0.
    ''' </summary>
    Dim IFlanke As Boolean

    ''' <summary>
    ''' Ramp value carried between cycles; while the state bit is set it is reloaded from the REAL
    ''' or INT output before stepping, so the ramp continues from what the output holds.
    ''' </summary>
    Dim AusgabeWert As Single

    ''' <summary>
    ''' Status written to the BIT output: set on every timed step while the state bit is on, cleared
    ''' only when the falling ramp sits at MinWert.
    ''' </summary>
    Dim Ausgangsstat As Boolean

    Dim IntervMinus As Boolean

    Dim strMessageboxtext As String = ""

    Dim p_ErrorString As String = ""
    ''' <summary>
    ''' Earliest time of the next step; starting as DateTime.MinValue, the first cycle always passes
    ''' the time check.
    ''' </summary>
    Dim StartTime As DateTime


    Dim MinWert As Single
    Dim MaxWert As Single

    Dim SchrittWert As Single

    ''' <summary>
    ''' Last read state of the bit input; it keeps its previous value when m_IN(1) has no size
    ''' (Anzahl not above 0).
    ''' </summary>
    Dim IntervTaste As Boolean

    ''' <summary>
    ''' Set by a step or a status change; the write block at the end of FB_Execute sends the outputs
    ''' only while it is True and then clears it.
    ''' </summary>
    Dim AUpdate As Boolean = False

    ''' <summary>
    ''' Delay in milliseconds between steps, loaded at the rising edge; any value below 1 is
    ''' replaced by 10.
    ''' </summary>
    Dim PauseZeit As Integer

    ''' <summary>
    ''' FB_ConditionMust returns FB_Zyklisch (1) from this list.
    ''' </summary>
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
        FB_LAST

    End Enum

    ''' <summary>
    ''' Order must match the Categories array, since IN_Parameter_Description index -1 looks up
    ''' Categories(CategorieType.control).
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
    ''' Exposes the text stored by the Catch in FB_Execute; the host can also overwrite it.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property


    '**********   IFB Member:   ****************

    ''' <summary>
    ''' property required by IFB interface
    ''' </summary>
    Public Property FB_Paused As Integer Implements IFB.FB_Paused
    Get

    End Get
    Set(ByVal value As Integer)

    End Set
    End Property

    ''' <summary>
    ''' FB_Threaded Readonly Property returns the thread support of the FB
    ''' </summary>
    ReadOnly Property FB_Threaded As Integer Implements IFB.FB_Threaded
    Get
        Return 0
    End Get
    End Property


    ''' <summary>
    ''' Initialisation of the Software-FB
    ''' </summary>
    Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, _
    ByVal Bedingung As Integer) Implements IFB.FB_Init

        Dim i As Integer

        ' Slots are assigned by position; each array passed in may hold at most 256 entries, the
        ' size of m_IN and m_Out, or the loop runs out of range.
        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next

        For i = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next

        ' CDbl parses with the current culture, so comparing the parse of "3.14" with the literal
        ' 3.14 tells whether a point is the decimal separator.
        Dim check As Double
        check = 3.14
        If CDbl("3.14") = check Then
            DezTrenZ = 1

        Else
            DezTrenZ = 0
        End If

    End Sub

    ''' <summary>
    ''' Called when closing the parameter or instance of the Software-FB
    ''' </summary>
    Sub FB_Close() Implements IFB.FB_Close


    End Sub


    Public Function FB_Reset() As Integer Implements IFB.FB_Reset


    End Function

    ''' <summary>
    ''' Tick-count remainder (0..999) taken right after Now.Second changes, i.e. the tick phase at a
    ''' whole second; set once by InitMilliSeconds, and only on WinCE.
    ''' </summary>
    Dim MilliSeconds_offset As Integer

    Private Sub InitMilliSeconds()
        ' Static local, kept per instance across calls, so the calibration below runs only on the
        ' first call; it hides the Helper field.
        Static Helper As Boolean

        If Helper Then Exit Sub
        Helper = True
        ' Off WinCE the offset stays 0. The loop busy-waits until the second changes, which can
        ' hold up the first call for up to one second.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            'Set offset
            Dim tSec As Integer = 0
            Dim ts2 As Integer = 0
            tSec = Now.Second
            ts2 = tSec
            Do While ts2 = tSec
                ts2 = Now.Second
            Loop
            ' TickCount goes negative after it wraps, and Mod keeps the sign, so 1000 is
            ' added to stay in 0..999.
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then
                MilliSeconds_offset += 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the milliseconds since the last whole second as estimated from the tick count: with
    ''' offset 400, a remainder of 900 gives 500, and a remainder of 150 gives 1000 + 150 - 400 =
    ''' 750.
    ''' </summary>
    Private Function Milliseconds() As Integer


        Dim res As Integer
        Dim tickMs As Integer
        tickMs = Environment.TickCount Mod 1000
        If tickMs < 0 Then
            tickMs += 1000
        End If
        If tickMs >= MilliSeconds_offset Then
            res = tickMs - MilliSeconds_offset
        Else
            res = 1000 + tickMs - MilliSeconds_offset
        End If
        If res < 0 Then
            res = 0
        End If
        ' A remainder equal to the offset gives 0. The clamp keeps the added milliseconds below
        ' one second.
        If res > 999 Then
            res = 999
        End If
        Milliseconds = res


    End Function

    ''' <summary>
    ''' On WinCE adds the tick-count estimate to Now so the delays in FB_Execute can resolve below
    ''' one second; elsewhere Now is returned unchanged. The first WinCE call also runs the
    ''' calibration.
    ''' </summary>
    Public Function GetNow() As DateTime

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            InitMilliSeconds()
            Dim dt As DateTime = Now
            dt = dt.AddMilliseconds(Milliseconds())
            Return dt
        Else
            Return Now
        End If

    End Function

    ''' <summary>
    ''' Turns the separator in a numeric text into the one found by FB_Init so CSng can parse it:
    ''' with DezTrenZ 1, "2,5" becomes "2.5"; with 0, "2.5" becomes "2,5". Texts with neither
    ''' character come back unchanged.
    ''' </summary>
    Public Function DezFormat(ByVal strEingang As String) As String

        If InStr(1, strEingang, ".") > 0 Or InStr(1, strEingang, ",") > 0 Then
            If DezTrenZ = 1 Then
                DezFormat = strEingang.Replace(",", ".")
            Else
                DezFormat = strEingang.Replace(".", ",")
            End If
        Else
            DezFormat = strEingang
        End If


    End Function

    ''' <summary>
    ''' This overload ignores its arguments and returns 0; the ramp runs in the parameterless
    ''' FB_Execute.
    ''' </summary>
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements _
    IFB.FB_Execute

        Return 0

    End Function

    ''' <summary>
    ''' One cycle: edge handling of the state bit, reading limits and the current value, a timed
    ''' step, then writing the outputs. Every path returns 0; any exception is caught and its text
    ''' kept for FB_ErrorText.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        Try

            If FB_Paused = -1 Then
                Exit Function
            End If

            Dim i As Object

            ' Skipped when slot 1 has no size, leaving IntervTaste and the timer as they were.
            If m_IN(1).Anzahl > 0 Then

                If VDF.ReadBitB(m_IN(1).GR, m_IN(1).PV, m_IN(1).Offset, 1) = 1 Then
                    IntervTaste = True

                    ' Only on the rising edge: the delay is read from slot 4 as constant text or,
                    ' when its size is above 15, as an INT, and the first step is held off by that
                    ' delay.
                    If IFlanke = False Then

                        Dim Index As Integer
                        Index = 4
                        i = Index
                        If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                            ' The constant text is converted implicitly to Integer; when neither
                            ' branch applies, PauseZeit keeps its earlier value.
                            PauseZeit = m_IN(i).Konstante

                        ElseIf m_IN(i).Anzahl > 15 Then
                            PauseZeit = VDF.ReadInt(m_IN(i).GR, m_IN(i).PV)
                        End If
                        If PauseZeit < 1 Then
                            PauseZeit = 10
                        End If

                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(PauseZeit)

                        IFlanke = True
                    End If
                Else
                    IFlanke = False
                    IntervTaste = False
                End If
            End If


            ' Limits and the current value are refreshed only while the bit is set; after release
            ' the ramp down uses the last values read. Each limit comes from its constant text via
            ' DezFormat or, for size 32, a REAL read, and otherwise keeps its old value.
            If IntervTaste Then


                Dim Index As Integer
                Index = 2
                i = Index

                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    Dim st As Object = m_IN(i).Konstante
                    MinWert = CSng(DezFormat(st))
                ElseIf m_IN(i).Anzahl = 32 Then
                    MinWert = VDF.ReadReal(m_IN(i).GR, m_IN(i).PV)
                End If

                Index = 3
                i = Index

                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    Dim st As Object = m_IN(i).Konstante
                    SchrittWert = CSng(DezFormat(st))
                ElseIf m_IN(i).Anzahl = 32 Then
                    SchrittWert = VDF.ReadReal(m_IN(i).GR, m_IN(i).PV)
                End If

                Index = 5
                i = Index

                If Not m_IN(i).Konstante Is Nothing AndAlso m_IN(i).Konstante.Length > 0 Then
                    Dim st As Object = m_IN(i).Konstante
                    MaxWert = CSng(DezFormat(st))
                ElseIf m_IN(i).Anzahl = 32 Then
                    MaxWert = VDF.ReadReal(m_IN(i).GR, m_IN(i).PV)
                End If

                ' The REAL output takes priority over the INT output as the source of the current
                ' value; with neither sized, the internal AusgabeWert carries on.
                If m_Out(2).Anzahl = 32 Then
                    AusgabeWert = VDF.ReadReal(m_Out(2).GR, m_Out(2).PV)
                ElseIf m_Out(3).Anzahl = 16 Then
                    AusgabeWert = VDF.ReadInt(m_Out(3).GR, m_Out(3).PV)
                End If


            End If

            ' At most one step per delay, and the timer is rearmed below, so the ramp moves
            ' SchrittWert per PauseZeit milliseconds.
            If GetNow() > StartTime Then

                If IntervTaste Then


                    Ausgangsstat = True


                    ' Example with min 0, step 2, max 5 starting at 0: 0 to 2, 2 to 4, then 4 is
                    ' not below 3 and not 5, so it becomes 5; later cycles see equality and change
                    ' nothing.
                    If AusgabeWert < (MaxWert - SchrittWert) Then
                        AusgabeWert = AusgabeWert + SchrittWert
                        AUpdate = True

                    ElseIf AusgabeWert = MaxWert Then

                    Else
                        AusgabeWert = MaxWert
                        AUpdate = True
                    End If

                Else

                    ' Mirror of the upward step: from 5 with min 0 and step 2, 5 to 3, 3 to 1,
                    ' then 1 is set to 0. Setting MinWert here does not itself set AUpdate; the
                    ' write comes through the status change below when Ausgangsstat was True.
                    If AusgabeWert > (MinWert + SchrittWert) Then
                        AusgabeWert = AusgabeWert - SchrittWert
                        AUpdate = True

                    ElseIf AusgabeWert = MinWert Then

                    Else
                        AusgabeWert = MinWert
                    End If

                    ' The status clears only once the value sits at MinWert, so the status bit
                    ' stays on through the whole ramp down.
                    If AusgabeWert = MinWert Then
                        If Ausgangsstat = True Then
                            Ausgangsstat = False
                            AUpdate = True
                        End If
                    End If

                End If

                ' Rearmed from the current time, not from the previous StartTime, so a late cycle
                ' shifts all later steps.
                If PauseZeit < 1 Then
                    PauseZeit = 10
                End If
                StartTime = GetNow()
                StartTime = StartTime.AddMilliseconds(PauseZeit)
            End If

            If AUpdate Then

                ' Each output is written only if its slot has the size of its type: 1 for the BIT,
                ' 32 for the REAL, 16 for the INT.
                If m_Out(1).Anzahl = 1 Then
                    AUpdate = True
                    If Ausgangsstat = False Then
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0, 0)
                    Else
                        VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1, 0)
                    End If
                End If

                If m_Out(2).Anzahl = 32 Then
                    VDF.WriteReal(m_Out(2).GR, m_Out(2).PV, AusgabeWert, 0)
                End If

                ' The INT output is written only when the value fits in 16 bits; CInt rounds
                ' halves to even, so 2.5 is written as 2 and 3.5 as 4.
                If m_Out(3).Anzahl = 16 And (AusgabeWert >= -32768 And AusgabeWert <= 32767) Then
                    VDF.WriteInt(m_Out(3).GR, m_Out(3).PV, CInt(AusgabeWert), 0)
                End If
                ' Cleared after writing so cycles without a change send nothing.
                AUpdate = False

            End If

        Catch ex As Exception
            p_ErrorString = ex.ToString
        End Try


    End Function

    ''' <summary>
    ''' CRC Berechnung für Übersetzungsdatei
    ''' </summary>
    Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC

        ' Empty text gives an empty result.
        If t.Length = 0 Then
            Return ""
        End If

        ' Sums the character codes and returns the rounded square root as text: "AB" gives 65 + 66
        ' = 131, whose root of about 11.45 becomes "11".
        Dim sum As Integer
        For i As Integer = 0 To t.Length - 1
            sum += Asc(t.Substring(i, 1))
        Next

        sum = CInt(Math.Sqrt(sum))
        Return sum.ToString()

    End Function

    ''' <summary>
    ''' Liefert die erfasste Laufzeit des Software-FB
    ''' </summary>
    ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime

        Get
            Return m_FB_RunningTime
        End Get
    End Property

    ''' <summary>
    ''' Types for index 0 to 4 match how FB_Execute reads m_IN(1) to m_IN(5): state bit, REAL
    ''' minimum, REAL step, INT delay, REAL maximum; index 5 and above report BIT.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String _
    Implements IFB.IN_Parameter_Type
        Get
            Select Case Index

                Case 0
                    Return "BIT"

                Case 1
                    Return "REAL"

                Case 2
                    Return "REAL"

                Case 3

                    Return "INT"

                Case 4

                    Return "REAL"

                Case 5
                    'VarIN
                    Return "BIT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer _
        Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 2
                Case 3
                    Return 2
                Case 4
                    Return 2
                Case 5
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String _
    Implements IFB.IN_Parameter_Description
        Get

            ' Index -1 yields the category name, here "control" through its enum position; 0 to 4
            ' label the slots m_IN(1) to m_IN(5).
            Select Case Index
                'Case -1 name of the Categorie
                Case -1
                    Return Categories(CategorieType.control)
                Case 0

                    Return "State"

                Case 1

                    Return "Min. value"
                Case 2

                    Return "Step value"
                Case 3

                    Return "Delay"
                Case 4

                    Return "Max. value"

                Case 5
                    Return ""

                Case Else
                    Return ""

            End Select
        End Get
    End Property
    ReadOnly Property IN_Parameter_Length() As Integer _
    Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property


    ''' <summary>
    ''' Index 0 to 2 describe m_Out(1) to m_Out(3): the status bit, the REAL value and the INT
    ''' value.
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String _
    Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "REAL"
                Case 2
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String _
    Implements IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "State"
                Case 1
                    Return "value"
                Case 2
                    Return "value"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer _
    Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1
                    Return 1
                Case 2
                    Return 1
                Case Else
                    Return 0
            End Select
        End Get
    End Property


    ReadOnly Property Out_Parameter_Length() As Integer _
     Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property


    Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return Conditions.FB_Zyklisch
        End Get
    End Property

    ''' <summary>
    ''' Liefert/Setzt die aktuelle Sprach-ID
    ''' </summary>
    Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property


    ''' <summary>
    ''' Liefert die aktuelle Sprache der Bezeichnung des Software-FB
    ''' </summary>
    ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get

            ' Language 0 gives the German title; 1 and any other ID end with the English one.
            Select Case m_LanguageID

                Case Is = 0
                    Return "Rampen Schalter"

                Case Is = 1
                    Return "Ramp switch"

            End Select

            Return "Ramp switch"
        End Get
    End Property


    Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property


    ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "J.Doe"
        End Get
    End Property
    ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2016 Example Controls GmbH, www.vendor.example"
        End Get
    End Property

    ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2016.04.08"
        End Get
    End Property

    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property


    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    Dim m_MainForm As Object

    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property


    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get

        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property

#Region "Categories"

    ''' <summary>
    ''' Names in the same order as CategorieType, so an enum member used as an index returns its own
    ''' name.
    ''' </summary>
    Private Categories() As String = _
                            New String() _
                            {"none", _
                             "logic", _
                             "data_management", _
                             "math_functions", _
                             "converter", _
                             "impulse_signal_gen", _
                             "management_ratios", _
                             "timer", _
                             "control", _
                             "handling_input_ass"}


#End Region

End Class
