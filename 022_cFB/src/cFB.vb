' Function block that copies one integer value into a contiguous range of VDF integer addresses
' whenever that value changes. It can also take a compare value, a substitute value and a timed
' return to that substitute. The host supplies the VDF interface and the connection structs
' through FB_Init, then calls the parameterless FB_Execute, which reads inputs, decides whether a
' copy is due, writes the range and sets two done bits. State carried between calls lives in
' fields: the last seen input, the last written output and the impulse deadline. The time helpers
' give GetNow a millisecond part on WinCE for that deadline, and the remaining properties report
' metadata and parameter descriptions to the host.
Imports FB_Interfaces.Lannetec
Public Class cFB
    Implements FB_Interfaces.Lannetec.IFB

#Region "Parameterdeklarationen"
    'Interne Variable für die Schnittstelle zum VDF
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    'Interne Variable aus ElProMid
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
    Private p_ErrorString As String = ""                                          'Displayed error string
    'Intern:
    Private m_IN(255) As PV_Struct  'Eingangsparameterstruktur
    Private m_Out(255) As PV_Struct     'Ausgangsparameterstruktur
    Private m_Name As String = "CALLARO FB Copy_INT_Block"
    ''' <summary>
    ''' Reported through IN_Parameter_Length and Out_Parameter_Length; they match the four input and
    ''' five output slots FB_Execute reads.
    ''' </summary>
    Private m_IN_Parameter_Length As Integer = 4
    Private m_Out_Parameter_Length As Integer = 5
    ''' <summary>
    ''' Last input value seen by FB_Execute; a copy is only considered when the new input differs
    ''' from it, so a repeated value writes nothing. It starts at 0, so an input of 0 on the first
    ''' run counts as unchanged.
    ''' </summary>
    Private SpeicherWert As Integer
    ''' <summary>
    ''' Value written to the range on the last copy; also keeps the substitute value from being
    ''' written twice in a row.
    ''' </summary>
    Private Letzter_Ausgangswert As Integer
    ''' <summary>
    ''' FB_Execute declares a local of the same name, so the value it reads does not land in this
    ''' field.
    ''' </summary>
    Private NeuWert As Integer
    Private Inx As Integer
    Private Gleich As Boolean = False
    Private EingangNr, AusgangNr As Integer
    ''' <summary>
    ''' Substitute value from input 3, kept as a field so the impulse timeout can write it on a
    ''' later call.
    ''' </summary>
    Private UnEqWwert As Integer
    ''' <summary>
    ''' True while a timed impulse is pending; StartTime then holds its deadline, and the done bits
    ''' are left untouched until it expires.
    ''' </summary>
    Private ImpLaeuft As Boolean = False
    Private StartTime As Date
    ''' <summary>
    ''' Indexed by CategorieType values, so the order here must match the enum;
    ''' IN_Parameter_Description(-1) reads entry 2 this way.
    ''' </summary>
    Private Categories As String() = {"none", "logic", "data_management", "math_functions",
            "converter", "impulse_signal_gen", "management_ratios", "timer", "controlling",
            "handling_input_ass"}
    Private m_MainForm As Object

    Private Enum Conditions
        FB_No_condition = 0 'Don't execute this FB, unconditionally
        FB_Zyklisch = 1     'Execute this FB, every Loop in the application
        FB_VDF_BEDINGUNG = 2 'Execute this FB at every change i a VDF-Variable
        FB_Sekuendlich = 3       'Execute this FB, every second
        FB_Sekuendlich_10 = 4 'Execute this FB, every 10 seconds
        FB_Minütlich = 5      'Execute this FB, every minute
        FB_Minütlich_5 = 6    'Execute this FB, every 5 minutes
        FB_Minütlich_10 = 7   'Execute this FB, every 10 minutes
        FB_Minütlich_15 = 8   'Execute this FB, every 15 minutes
        FB_Stündlich = 9       'Execute this FB, every hour
        FB_Tageswechsel = 10    'Execute this FB, every day
        FB_TagesAbschluss = 11 'Execute this FB, every day
        FB_Wochenwechsel = 12  'Execute this FB, every week
        FB_Monatswechsel = 13 'Execute this FB, every month
        FB_Jahreswechsel = 14 'Execute this FB, every year

        FB_Bildwechsel = 30  'Execute this FB, if a screen change is detected
        FB_Startabgeschlossen = 31 'Execute this FB, if the application start isdone
        FB_Beenden = 32        'Execute this FB, on VISAM Program Close or on "VB-Thread Close Call
        FB_FehlerCALROZO = 33      'Execute this FB, every Loop in the application, until first failure in a Condition
        FB_Feldeingabe = 34   'Execute this FB, if an edit field is written
        FB_LayerÄnderung = 35 'Execute this FB, if the active screen layer has changed

        FB_LAST = 36
    End Enum

    Private Enum CategorieType
        none = 0            'no category
        logic = 1
        data_management = 2
        math_functions = 3
        converter = 4
        impulse_signal_gen = 5
        management_ratios = 6
        timer = 7
        controlling = 8
        handling_input_ass = 9
    End Enum

#End Region

    Public Property FB_Paused() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Paused
        Get

        End Get
        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property FB_Threaded() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Threaded
        Get
            'If 1, the Function block is running during the complete FB_Execute in a TASK
            'It is needed, if the FB gots "very long time to execute"
            'Important Restriction!!
            'NO VDF Action is possible in Threaded: Only VDF-READ is allowed while the Vba is running threaded
            'If you need WRITE Access to VDF, it´s possible to use TASK SUSPEND VBA <FB-No> ...

            'Do not use threading: Default - is threading enabled, this is the normal way
            'If 0, the complete FB_Execute will be executed WITHOUT any interruption
            'This is very important, if the FB changes 'arrays' or 'strings'. To avoid crashes, it
            'should be disabled
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the host's connection structs into the internal arrays element by element; Bedingung
    ''' is not stored. The arrays hold indices 0 to 255, so at most 256 entries per side fit.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByVal Bedingung As Integer) Implements FB_Interfaces.Lannetec.IFB.FB_Init
        For i As Integer = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For i As Integer = 0 To Out_P.Length - 1
            m_Out(i) = Out_P(i)
        Next
    End Sub

    Public Sub FB_Close() Implements FB_Interfaces.Lannetec.IFB.FB_Close

    End Sub

    Public Property FB_ErrorText() As String Implements FB_Interfaces.Lannetec.IFB.FB_ErrorText
        Get
            Return p_ErrorString
        End Get
        Set(ByVal value As String)
            p_ErrorString = value
        End Set
    End Property

    Public Function FB_Reset() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Reset

    End Function

    ''' <summary>
    ''' Reads the input value, resolves the target range from output slots 1 and 2, and decides from
    ''' the compare and substitute inputs whether a copy is due. It then writes the chosen value to
    ''' every step-th address in the range and updates the done bits. A missing value, from or to
    ''' connection ends the call without writing.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute
        Dim FromWert, wert As Int16
        Dim NeuWert As Object
        Dim FromBit As Int16
        Dim ToBit As Int16
        Dim step1 As Int16 = 1
        Dim DoChange As Boolean = False
        Dim indUnEq As Integer
        Dim ToWertSWord As Int16
        Dim DoWert As Boolean = False
        Dim ToBitSWord As Int16
        Dim schritt As Int16
        Dim Ablage As Int16
        Dim DestByte As Int16
        Dim SourceBit As Int16
        Dim isUnEqu As Boolean = False

        Try
            If FB_Paused = -1 Then Exit Function
            'read input values -----------------------------
            EingangNr = 1       'Eingangsvariable der Funktion
            ' A non-empty constant on the connection wins over a VDF address; with neither, the
            ' block does nothing this call.
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                NeuWert = CInt(m_IN(EingangNr).Konstante)      'Wert kommt aus der Konstante der Verbindung
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                NeuWert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            Else
                Exit Function
            End If
    'Ausgänge
            AusgangNr = 1       'Ausgang 1
            ' Output slots 1 and 2 are not written as values; their GR and PV give the start and
            ' end address of the range, GR acting as the group and PV as the position within a
            ' 256-entry group.
            If m_Out(AusgangNr).Anzahl > 15 Then
                FromBit = m_Out(AusgangNr).GR
                FromWert = m_Out(AusgangNr).PV
            Else
                Exit Function
            End If

            AusgangNr = 2       'Ausgang 2
            If m_Out(AusgangNr).Anzahl > 15 Then
                ToBitSWord = m_Out(AusgangNr).GR
                ToWertSWord = m_Out(AusgangNr).PV
            Else
                Exit Function
            End If
            ' The end group must not lie before the start group.
            If ToBitSWord < FromBit Then Exit Function      'out to address lower than in from address
            schritt = 0
            ' schritt is the distance in positions from start to end. Same group: the PV
            ' difference. Different groups: the positions left in the start group, plus 256 for
            ' each whole group between, plus the end PV. Example: from 3/250 to 5/10 gives 6 + 256
            ' + 10 = 272.
            If ToBitSWord = FromBit Then
                schritt = ToWertSWord - FromWert
            ElseIf ToBitSWord > FromBit Then
                Ablage = 256 - FromWert
                ToBit = ToWertSWord
                If ToBitSWord > FromBit + 1 Then
                    schritt = (ToBitSWord - FromBit - 1) * 256
                End If
                schritt = schritt + Ablage + ToBit
            End If
            ' Negative only when start and end share a group and the end PV is smaller than the
            ' start PV.
            If schritt < 0 Then Exit Function           'wrong relation in addresses

            ' Output slot 3 is read, not written: its VDF value is the address step. If it is
            ' unconnected or below 1, the step is 1, so every position is written.
            AusgangNr = 3
            If m_Out(AusgangNr).Anzahl > 15 Then
                step1 = VDF.ReadInt(m_Out(AusgangNr).GR, m_Out(AusgangNr).PV)
            End If
            If step1 < 1 Then step1 = 1

            ' Input 2 is the optional compare value; DoWert records whether it is connected.
            EingangNr = 2       'Eingangsvariable der Funktion
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                wert = CInt(m_IN(EingangNr).Konstante)      'Wert kommt aus der Konstante der Verbindung
                DoWert = True
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                wert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                DoWert = True
            End If
            ' Input 3 is the optional substitute value; isUnEqu records whether it is connected.
            EingangNr = 3       'Eingangsvariable der Funktion
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                UnEqWwert = CInt(m_IN(EingangNr).Konstante)      'Wert kommt aus der Konstante der Verbindung
                isUnEqu = True
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                UnEqWwert = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
                isUnEqu = True
            End If
            ' Input 4 is the impulse duration in milliseconds; it stays 0 when unconnected, which
            ' starts no impulse.
            EingangNr = 4       'Eingangsvariable der Funktion
            If Not m_IN(EingangNr).Konstante Is Nothing AndAlso m_IN(EingangNr).Konstante.Length > 0 Then
                indUnEq = CInt(m_IN(EingangNr).Konstante)      'Wert kommt aus der Konstante der Verbindung
            ElseIf m_IN(EingangNr).Anzahl > 15 Then
                indUnEq = VDF.ReadInt(m_IN(EingangNr).GR, m_IN(EingangNr).PV)
            End If
            ' With a compare value, a changed input equal to it is copied and may start an
            ' impulse. A changed input that differs copies the substitute instead, unless that was
            ' already the last output. Example: compare 5, substitute 0, inputs 5 then 7 write 5
            ' and then 0.
            If DoWert = True Then
                If NeuWert = wert Then
                    If NeuWert <> SpeicherWert Then
                        DoChange = True
                        Letzter_Ausgangswert = NeuWert
                        SpeicherWert = NeuWert
                        ' An impulse needs both a substitute value and a duration of at least 1
                        ' ms; the deadline is now plus that many milliseconds.
                        If isUnEqu And indUnEq >= 1 Then
                            StartTime = GetNow()
                            StartTime = StartTime.AddMilliseconds(indUnEq)
                            ImpLaeuft = True
                        End If
                    End If
                Else
                    If NeuWert <> SpeicherWert Then
                        If isUnEqu And Letzter_Ausgangswert <> UnEqWwert Then
                            Letzter_Ausgangswert = UnEqWwert
                            DoChange = True
                        End If
                        ' The input is stored even when nothing is written, so the same differing
                        ' value does not retrigger on the next call.
                        SpeicherWert = NeuWert
                    End If
                End If
            Else
                ' Without a compare value, each change of the input is copied as it is.
                If NeuWert <> SpeicherWert Then
                    Letzter_Ausgangswert = NeuWert
                    SpeicherWert = NeuWert
                    DoChange = True
                    If isUnEqu And indUnEq >= 1 Then
                        StartTime = GetNow()
                        StartTime = StartTime.AddMilliseconds(indUnEq)
                        ImpLaeuft = True
                    End If
                End If
            End If
            ' Checked on every call, not only on input changes. The substitute is written on the
            ' first call after the deadline passes, and the copy loop below then runs again with
            ' it.
            If ImpLaeuft Then
                If GetNow() > StartTime Then
                    ImpLaeuft = False
                    Letzter_Ausgangswert = UnEqWwert
                    DoChange = True
                End If
            End If

            ' Walks the range from the start address, advancing PV by the step and carrying into
            ' the next group past 255. Example: from 3/250 to 4/2 with step 1 writes 3/250 to
            ' 3/255 and then 4/0 to 4/2, nine writes for schritt 8.
            If DoChange Then
                DestByte = FromBit
                SourceBit = FromWert
                ' Inx also advances by step1, so the loop makes at most schritt / step1 + 1
                ' passes; the exit below ends it once the end address is reached.
                For Inx = 0 To schritt Step step1
                    If SourceBit > 255 Then
                        DestByte = DestByte + 1
                        SourceBit = SourceBit - 256
                    End If
                    ' Stops before addressing beyond group 255.
                    If DestByte > 255 OrElse SourceBit > 255 Then
                        Exit For

                    End If
                    If DestByte <= ToBitSWord Or SourceBit <= ToWertSWord Then
                        VDF.WriteInt(DestByte, SourceBit, Letzter_Ausgangswert, 0)
                    End If
                    ' Ends once both group and PV have reached the end address.
                    If DestByte >= ToBitSWord And SourceBit >= ToWertSWord Then
                        Exit For
                    End If
                    SourceBit = SourceBit + step1
                Next

                ' The done bits are set only after a copy that leaves no impulse pending. On the
                ' call that starts an impulse they stay unchanged, and they are set on the call
                ' that writes the substitute.
                If Not ImpLaeuft Then

                    ' Only written when the slot is a bit connection; the fifth argument is 1 for
                    ' the done output and 0 for the done neg. output.
                    If m_Out(4).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(4).GR, m_Out(4).PV, m_Out(4).Offset, 1, 1, 0)
                    End If
                    If m_Out(5).Anzahl = 1 Then
                        VDF.WriteBitB(m_Out(5).GR, m_Out(5).PV, m_Out(5).Offset, 1, 0, 0)
                        'Wenn an oder abgeschlossen ist, dann negiert abschalten
                    End If
                End If

            End If
            DoChange = False
        Catch ex As Exception
            ' The exception text becomes the error string exposed by FB_ErrorText; the function
            ' sets no explicit result.
            p_ErrorString = ex.ToString
        End Try
    End Function

    Public Function FB_Execute(ByRef IN_P() As PV_Struct, ByRef Out_P() As PV_Struct, ByRef Fehlerstring As String) As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Execute

    End Function

    'Execute
#Region "Zeiten ermitteln"
    Private MilliSeconds_offset As Integer
    ''' <summary>
    ''' Runs once per instance through the static flag and only does work on WinCE. It spins until
    ''' Now.Second changes, then records where TickCount stands in its 1000 ms cycle at that second
    ''' boundary, as the offset Milliseconds measures from.
    ''' </summary>
    Private Sub InitMilliSeconds()
        Static CSFlag As Boolean
        If CSFlag Then Exit Sub
        CSFlag = True

        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim sec_offset As Integer = 0
            Dim sec_now As Integer = 0

            sec_offset = Now.Second
            sec_now = sec_offset
            ' Busy-waits for up to one second on the first call.
            Do While (sec_now = sec_offset)
                sec_now = Now.Second
            Loop

            MilliSeconds_offset = Environment.TickCount Mod 1000
            ' TickCount turns negative after about 24.9 days of uptime, which makes Mod negative,
            ' so 1000 is added.
            If (MilliSeconds_offset < 0) Then
                MilliSeconds_offset = MilliSeconds_offset + 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns how far TickCount has moved past the recorded second boundary, in the range 0 to
    ''' 999.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim result As Integer
        Dim ms As Integer
        ms = Environment.TickCount Mod 1000

        If (ms < 0) Then
            ms = ms + 1000
        End If
        ' Milliseconds since the recorded second boundary, wrapping at 1000. Example: offset 300
        ' with ms 450 gives 150, and ms 100 gives 800. Ms equal to the offset gives 0.
        If (ms >= MilliSeconds_offset) Then
            result = ms - MilliSeconds_offset
        Else
            result = 1000 + ms - MilliSeconds_offset
        End If

        ' The clamps keep the result within 0 to 999 before GetNow adds it to the date.
        If result < 0 Then
            result = 0
        End If
        If (result > 999) Then
            result = 999
        End If
        Return result
    End Function

    ''' <summary>
    ''' Outside WinCE this is Date.Now. On WinCE it adds the value from Milliseconds to Date.Now.
    ''' The impulse deadline and its expiry check in FB_Execute both use this clock.
    ''' </summary>
    Public Function GetNow() As Date
        If Environment.OSVersion.Platform <> PlatformID.WinCE Then
            Return Date.Now
        End If
        InitMilliSeconds()
        Dim result As Date = Date.Now
        result = result.AddMilliseconds(Milliseconds)
        Return result
    End Function
#End Region

#Region "Build - Eigenschaften"
    ReadOnly Property FB_Vendor() As String Implements FB_Interfaces.Lannetec.IFB.FB_Vendor
        Get
            Return "Jan Muster"
        End Get
    End Property

    ReadOnly Property FB_Copyright() As String Implements FB_Interfaces.Lannetec.IFB.FB_Copyright
        Get
            Return "(c) 2018 Example Automation GmbH. www.fb-vendor.example"
        End Get
    End Property

    ReadOnly Property FB_Version() As String Implements FB_Interfaces.Lannetec.IFB.FB_Version
        Get
            Return "1.0.0.2"
        End Get
    End Property

    ReadOnly Property FB_DateCreated() As String Implements FB_Interfaces.Lannetec.IFB.FB_DateCreated
        Get
            Return "2018.03.06"
        End Get
    End Property

    ReadOnly Property FB_IsLicensed() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Sums the character codes of t and returns the rounded square root as text; an empty string
    ''' returns an empty string. Example: "AB" gives 65 + 66 = 131, square root about 11.45, result
    ''' "11".
    ''' </summary>
    Public Function FB_CRC(ByVal t As String) As String Implements FB_Interfaces.Lannetec.IFB.FB_CRC
        If t.Length = 0 Then Return ""
        Dim i As Integer
        Dim Summe As Integer

        For i = 0 To t.Length - 1
            Summe += Asc(t.Substring(i, 1))
        Next
        Return CInt(Math.Sqrt(Summe)).ToString
    End Function

    ReadOnly Property FB_RunningTime() As Long Implements FB_Interfaces.Lannetec.IFB.FB_RunningTime
        Get
            FB_RunningTime = m_FB_RunningTime
        End Get
    End Property
#End Region

#Region "Input_parameters_description"
    ''' <summary>
    ''' Every index reports INT, including indexes beyond those listed.
    ''' </summary>
    ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"            '1. Eingangsparameter: Integer
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 1 return 2, every other index returns 0.
    ''' </summary>
    ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return 2
                Case 1                      '2. Eingangsparameter ist optional
                    Return 2
                Case 2
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Description
        Get
            ' Index -1 returns the category name instead of a parameter text, looked up in
            ' Categories through the enum value.
            If Index = -1 Then Return Categories(CategorieType.data_management)
            Select Case Index
                Case 0
                    Return "value"
                Case 1
                    Return "compare value"
                Case 2
                    Return "unEqual out value"
                Case 3
                    Return "out time / mode"
                Case Else
                    Return "Value"
            End Select
        End Get
    End Property

    ReadOnly Property IN_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
#End Region

#Region "Output_parameters_description"
    ''' <summary>
    ''' Indexes 3 and 4 are the two bit outputs; every other index reports INT.
    ''' </summary>
    ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "INT"               '1. Ausgangsparameter: Integer
                Case 1
                    Return "INT"
                Case 2
                    Return "INT"
                Case 3
                    Return "BIT"
                Case 4
                    Return "BIT"
                Case Else
                    Return "INT"
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Description
        Get
            Select Case Index
                Case 0
                    Return "from address"               '1. Ausgangsparameter: Integer
                Case 1
                    Return "to address"
                Case 2
                    Return "step (adr.)"
                Case 3
                    Return "done"
                Case 4
                    Return "done neg."
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexes 0 and 1 return 2, every other index returns 0.
    ''' </summary>
    ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements FB_Interfaces.Lannetec.IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0                      '1. Ausgangsparameter ist optional
                    Return 2
                Case 1
                    Return 2
                Case 2
                    Return 0
                Case 3
                    Return 0
                Case 4
                    Return 0
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ReadOnly Property Out_Parameter_Length() As Integer Implements FB_Interfaces.Lannetec.IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
#End Region

#Region "Sonstige Eigenschaften"
    Property FB_Condition() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Condition
        Get
            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 whatever FB_Condition holds.
    ''' </summary>
    ReadOnly Property FB_ConditionMust() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property

    Property FB_LanguageID() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property

    ReadOnly Property FB_Description() As String Implements FB_Interfaces.Lannetec.IFB.FB_Description
        Get
            ' Language 0 differs from the others only in capitalisation.
            Select Case m_LanguageID
                Case 0
                    Return "Copy INT-Block"
                Case 1
                    Return "Copy INT-block"
                Case Else
                    Return "Copy INT-block"
            End Select

        End Get
    End Property

    Property FB_Name() As String Implements FB_Interfaces.Lannetec.IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set

    End Property


    Property FB_NR() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property


    Property FB_Timeout() As Integer Implements FB_Interfaces.Lannetec.IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    ReadOnly Property FB_Available_in_CE() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_Available_in_Win32() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property

    ReadOnly Property FB_64BitNeeded() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property

    ReadOnly Property FB_GUI() As Boolean Implements FB_Interfaces.Lannetec.IFB.FB_GUI
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The Form argument is ignored; get and set share the single stored object.
    ''' </summary>
    Property FB_MainForm(ByVal Form As Object) As Object Implements FB_Interfaces.Lannetec.IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
#End Region

#Region "Zur Realisierung von VISAM Aufgaben (VXXX Schnittstellen)"
    ''' <summary>
    ''' FB_Execute reads and writes only through this interface, so the host must set it before
    ''' calling FB_Execute for anything to be read or written.
    ''' </summary>
    Public Property VDF() As IVDF Implements FB_Interfaces.Lannetec.IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property

    Public Property CALROZO() As IVOK Implements FB_Interfaces.Lannetec.IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property

    Public Property DEBUG() As IDEBUG Implements FB_Interfaces.Lannetec.IFB.DEBUG
        Get
            Return m_DEBUG
        End Get
        Set(ByVal Value As IDEBUG)
            m_DEBUG = Value
        End Set
    End Property

    Public Property VISAMVB() As IVISAMVB Implements FB_Interfaces.Lannetec.IFB.VISAMVB
        Get
            Return m_VISAMVB
        End Get
        Set(ByVal Value As IVISAMVB)
            m_VISAMVB = Value
        End Set
    End Property
#End Region

End Class
