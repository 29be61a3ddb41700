' Implements a polled block that keeps an on/off state, toggled by rising edges of one input bit
' and kept in step with a status input. While on, it turns a 32-bit colour and an intensity into
' scaled red, green and blue output words. While on, it can also let the user pick a colour: when
' the current picture number matches a configured one and the mouse lies inside a configured
' rectangle, bits in word 999/988 toggle a select mode and commit the colour read from word
' 999/987 back to the colour input. VDF has to be assigned before FB_Init, which reads group 999
' through it, and FB_Init has to copy the parameter bindings before FB_Execute is polled, because
' every read and write in FB_Execute goes through m_IN and m_Out. Fields carry all state from one
' poll to the next, and the descriptor properties list the parameters at zero-based indexes one
' below the m_IN and m_Out slots that FB_Execute uses.
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports FB_Interfaces.Lannetec

Public Class cFB
    Implements IFB

#Region "misc callaro stuff"
    ''' <summary>
    ''' Host service references, stored and returned by the properties at the end of the class;
    ''' FB_Init and FB_Execute reach VDF and CALROZO through those properties, never through these
    ''' fields directly.
    ''' </summary>
    Private m_VDF As IVDF
    Private m_DEBUG As IDEBUG
    Private m_CALROZO As IVOK
    Private m_VISAMVB As IVISAMVB

    ''' <summary>
    ''' Starting value returned by FB_Timeout until a caller stores another one.
    ''' </summary>
    Private m_Timeout As Integer = 1000

    ''' <summary>
    ''' Holds the text of the last exception caught in FB_Execute; FB_Execute never clears it, so
    ''' the text stays until a caller sets another value.
    ''' </summary>
    Public Property FB_ErrorText() As String Implements IFB.FB_ErrorText
		Set(ByVal value As String)
			p_ErrorString = value
		End Set
		Get
			Return p_ErrorString
		End Get
	End Property
	Private p_ErrorString As String = ""

    Public Sub New()
    End Sub

    Private m_Modus As Integer = 0
    Private m_Error As Integer
    Private m_Fehlerstring As String

   ''' <summary>
   ''' FB_Execute does its work only while this value differs from -1; the backing field starts at
   ''' 0, so a new instance runs until a caller stores -1.
   ''' </summary>
   Public Property FB_Paused() As Integer Implements IFB.FB_Paused        ' Paused: -1 nein , 100 yes -> soll in PDR gespeichert werden
		Set(ByVal value As Integer)
			p_FB_Paused = value
		End Set
		Get
			Return p_FB_Paused
		End Get
	End Property
	Private p_FB_Paused As Integer

    ''' <summary>
    ''' Returns False converted to Integer, which is 0.
    ''' </summary>
    Public ReadOnly Property FB_Threaded() As Integer Implements IFB.FB_Threaded    ' Warning! don't touch it, not used yet
        Get
            Return False
        End Get
    End Property

    Private m_BinNochDran As Boolean
    Private Helper As Boolean
    Private m_LanguageID As Integer

#End Region
    '=================================================================================================================
    '===================== Customer Stuff ============================================================================
    '=================================================================================================================
    ' Always implement following Interface functions:
    '
    '   FB_Init and FB_Close
    '   FB_Execute
    '   FB_LanguageDependingParameterNames
    '   FB_test
    '   In PDR functions which you need to read out parameters or states of the FB, so that any changes can be saved in PDR.
#Region "Init & Close"

	''' <summary>
	''' Local copies of the bindings passed to FB_Init; FB_Execute reads slots 1 to 10 of m_IN and
	''' writes slots 1 to 9 of m_Out, and the Anzahl of each slot decides whether a value is read or
	''' written and with what width.
	''' </summary>
	Private m_IN() As IFB.PV_Struct = New IFB.PV_Struct(255) {}                 '256 PDR-Belegungen am INPUT
	Private m_Out() As IFB.PV_Struct = New IFB.PV_Struct(255) {}                '256 PDR-Belegungen am OUTPUT
	Private m_Name As String = "CALLARO FB RGB_LED"     'Name des FBs 
	''' <summary>
	''' Counts reported by IN_Parameter_Length and Out_Parameter_Length; they match the ten input
	''' and nine output descriptors further down.
	''' </summary>
	Private m_IN_Parameter_Length As Integer = 10								'Anzahl Input-Parameter
	Private m_Out_Parameter_Length As Integer = 9								'Anzahl Output-Parameter

    ''' <summary>
    ''' Set only by FB_Init from group 999; while it is False, AktBildNr stays -1 in FB_Execute, so
    ''' the picture match and the whole colour-picking branch are never entered.
    ''' </summary>
    Private VOKVERS_OK As Boolean
    ''' <summary>
    ''' Remembers that S was already True on the previous poll, so only a False-to-True change
    ''' toggles Q.
    ''' </summary>
    Private m_Flank_high As Boolean
    ''' <summary>
    ''' Current on/off state, 0 or 1; every change is written to m_Out(1) and, inverted, to
    ''' m_Out(2).
    ''' </summary>
    Private Q As Integer
    ''' <summary>
    ''' Latches once status reads non-zero while Q is 1; only after this latch can a status of 0
    ''' switch Q off.
    ''' </summary>
    Private Feedback As Boolean
    ''' <summary>
    ''' Counterpart for Q = 0: latches once status reads 0, and only after that can a non-zero
    ''' status switch Q on.
    ''' </summary>
    Private OffFeedb As Boolean
    ''' <summary>
    ''' Colour and intensity last turned into channel values; any difference from PickerFarbe or
    ''' Intens triggers the recalculation, and -1 forces it.
    ''' </summary>
    Private SpeicherFarbe As Integer
    Private rot As Integer = 0
    Private gruen As Integer = 0
    Private blau As Integer = 0
    Private Intens As Int16 = 0
    Private SpeicherIntens As Int16
    ''' <summary>
    ''' Last colour taken from input 9, used to tell a new input value from one already applied.
    ''' </summary>
    Private Speicher_Dev_Farbe As Integer
    ''' <summary>
    ''' Colour actually output: loaded from input 9 when that input changes, or from word 999/987
    ''' while the mouse is in the rectangle and select mode is off; reset to 0 whenever Q is 0.
    ''' </summary>
    Private PickerFarbe As Integer
    ''' <summary>
    ''' Earliest moment for the next picture and mouse check when an interval is set; its default
    ''' lies before any GetNow result, so the first check is not delayed.
    ''' </summary>
    Private StartTime As Date
    ''' <summary>
    ''' Select mode, toggled by bit 16 of word 999/988; while True, word 999/987 is no longer copied
    ''' into PickerFarbe, and m_Out(9) shows 1.
    ''' </summary>
    Private PickerSelect As Boolean = False
    ''' <summary>
    ''' Text shown by ShowMSG_Info and ShowMSG_Error.
    ''' </summary>
    Private strMessageboxtext As String = ""

    ''' <summary>
    ''' Copies the bindings element by element into the fixed 256-entry arrays, so input arrays
    ''' longer than 256 entries throw here, and this method catches nothing.
    ''' </summary>
    Public Sub FB_Init(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByVal Bedingung As Integer) Implements IFB.FB_Init
        Dim i As Integer
        Dim j As Integer
        Dim PDR_GR As Integer
        Dim PDR_PV As Integer
        Dim PDR_NR As Integer
        Dim PDR_Wert As Integer
        Dim PDR_Max As Integer
        Dim PDR_Min As Integer
        Dim PDR_Res1 As Integer
        Dim PDR_Res2 As Integer

        For i = 0 To IN_P.Length - 1
            m_IN(i) = IN_P(i)
        Next
        For j = 0 To Out_P.Length - 1
            m_Out(j) = Out_P(j)
        Next
        ' Reads six integers from group 999, PV 991 to 996, through VDF; VDF must already be
        ' assigned or the first read fails.
        PDR_GR = 999 : PDR_PV = 991
        PDR_Wert = VDF.ReadInt(PDR_GR, PDR_PV)
        PDR_GR = 999 : PDR_PV = 992
        PDR_Max = VDF.ReadInt(PDR_GR, PDR_PV)
        PDR_GR = 999 : PDR_PV = 993
        PDR_Min = VDF.ReadInt(PDR_GR, PDR_PV)

        PDR_GR = 999 : PDR_PV = 994
        PDR_NR = VDF.ReadInt(PDR_GR, PDR_PV)

        PDR_GR = 999 : PDR_PV = 995
        PDR_Res1 = VDF.ReadInt(PDR_GR, PDR_PV)
        PDR_GR = 999 : PDR_PV = 996
        PDR_Res2 = VDF.ReadInt(PDR_GR, PDR_PV)

        ' VOKVERS_OK becomes True when PDR_Wert is at least 11 and any one of PDR_NR above 4,
        ' PDR_Max above 0 or PDR_Min above 0 holds: Wert 11, NR 3, Max 0, Min 2 gives True, while
        ' Wert 10 gives False whatever the others are. These lines only ever set it, so a later
        ' FB_Init cannot turn it back to False.
        If PDR_Wert >= 11 And PDR_NR > 4 Then VOKVERS_OK = True
        If PDR_Wert >= 11 And PDR_Max > 0 Then VOKVERS_OK = True
        If PDR_Wert >= 11 And PDR_Min > 0 Then VOKVERS_OK = True

    End Sub
    '-----------------------------------------------------------------------------------------------------------------
    Private Sub ShowMSG_Info()
        ' Shows the shared strMessageboxtext with the information icon, so that field has to be
        ' filled first.
        MsgBox(strMessageboxtext, vbInformation)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------
    Private Sub ShowMSG_Error()
        ' Same as ShowMSG_Info but with the critical icon.
        MsgBox(strMessageboxtext, vbCritical)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------
    Public Sub FB_Close() Implements IFB.FB_Close
    End Sub
    '-----------------------------------------------------------------------------------------------------------------
    Public Function FB_Reset() As Integer Implements IFB.FB_Reset
    End Function

#End Region
    '-----------------------------------------------------------------------------------------------------------------
    '  INIT
    '-----------------------------------------------------------------------------------------------------------------
#Region "Private Parts: pure VB.NET"

    '-----------------------------------------------------------------------------------------------------------------
    '  Execute
    '-----------------------------------------------------------------------------------------------------------------
#Region "Execute"
    ''' <summary>
    ''' Per-poll values kept as fields, so a value read earlier survives polls in which its input is
    ''' not bound; EingangNR and Ausgang only select the slot for the next access.
    ''' </summary>
    Private S As Boolean = False
    Private nQ As Integer
    Private Res As Integer = 0
    Private SollBildNr As Integer = -1
    Private AktBildNr As Integer = -1
    Private EingangNR As Integer
    Private Ausgang As Integer
    Private Dev_Farbe As Integer
    Private Zeitwert As Integer = 0
    Private SystemSteuerwort As Integer
    ''' <summary>
    ''' Runs one poll: read S and status, keep Q in step with status, mirror status, and toggle Q on
    ''' a rising edge of S. While Q is 1 it also reads interval, colour and intensity and may run
    ''' the mouse picker; then it recomputes the channel outputs on any change and zeroes them while
    ''' Q is 0. Any exception ends the poll with its text in p_ErrorString, and since the function
    ''' has no Return it yields 0 on every path.
    ''' </summary>
    Public Function FB_Execute() As Integer Implements IFB.FB_Execute
        ' "public" Part for Polling for VDF-Changes within other programms or driver
        '
        ' called every FB_Cycletime:
        ' 1) Check if any functionrelevant VDF-Values have changed by other programm/driver
        '       if YES: set FB_onData = 2 -> user made changes, so do something with FB onData
        '
        ' ***    do something 
        Try
            If FB_Paused <> -1 Then

                EingangNR = 1
                ' S keeps its previous value when slot 1 is unbound (Anzahl 0), so an unbound S
                ' never toggles Q.
                If m_IN(EingangNR).Anzahl > 0 Then S = VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 1)   ' S

                EingangNR = 2
                If m_IN(EingangNR).Anzahl > 0 Then
                    ' Status is read with as many bits as slot 2's Anzahl, so any non-zero bit
                    ' counts as on.
                    Res = VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, m_IN(EingangNR).Anzahl)   ' status
                    ' After a switch-on, status may still read 0 for several polls; Q is kept
                    ' until status has first gone non-zero, and only a later drop to 0 turns Q
                    ' off.
                    If Feedback = False Then
                        If Q = 1 And Res > 0 Then Feedback = True
                    Else
                        ' Status dropping to zero after the latch means the device went off by
                        ' other means, so Q follows to 0: the Q bit is cleared, the Q neg bit set.
                        If Res = 0 And Q = 1 Then
                            Q = 0
                            Feedback = False

                            ' Reset Q feedback now (Rückmeldung, dass Zustand für Q verlassen wurde)
                            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0)
                            ' Set Q neg feedback now 
                            If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1)
                        End If
                    End If
                    ' Runs right after the block above, so when Q has just dropped with status 0,
                    ' OffFeedb arms in the same poll and the next non-zero status turns Q back on.
                    If Q = 0 Then
                        If OffFeedb = False Then
                            If Q = 0 And Res = 0 Then OffFeedb = True
                        Else
                            If Res > 0 And Q = 0 Then
                                Q = 1
                                OffFeedb = False

                                ' Set Q feedback now
                                If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1)
                                ' Reset Q neg feedback now 
                                If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0)
                            End If
                        End If
                    End If
                End If
                ' update status when in off mode (in wait for feedbak for goes high mode)
                If m_Out(3).Anzahl = 1 Then
                    ' m_Out(3) follows status as one bit on every poll, 1 for any non-zero value;
                    ' with slot 2 unbound, Res keeps its last value, 0 from the start.
                    If Res = 0 Then
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(3).GR, m_Out(3).PV, m_Out(3).Offset, 1, 1)
                    End If
                End If

                ' m_Flank_high is set on the first True poll and cleared on a False poll, so
                ' holding S True toggles Q only once.
                If S = True Then
                    If m_Flank_high = False Then
                        m_Flank_high = True
                        ' reset aut variable now
                        VDF.WriteInt(999, 988, 0)
                        ' toggle Q
                        If Q = 0 Then
                            ' set attempt to goes high on next flank up cycle
                            Q = 1
                            ' Cleared so that, after a later switch-off, status must first be seen
                            ' at 0 before a non-zero status can switch Q back on.
                            OffFeedb = False

                            ' Set Q feedback now
                            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 1)
                            ' Reset Q neg feedback now 
                            If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 0)
                        Else
                            ' reset attempt to goes high on next flank up
                            Q = 0
                            ' GetNow will already be past this StartTime at the next switch-on, so
                            ' the first check then runs at once; clearing Feedback means status
                            ' must rise again before a drop can switch Q off.
                            StartTime = GetNow()
                            Feedback = False

                            ' Reset Q feedback now (Rückmeldung, dass Zustand für Q verlassen wurde)
                            If m_Out(1).Anzahl = 1 Then VDF.WriteBitB(m_Out(1).GR, m_Out(1).PV, m_Out(1).Offset, 1, 0)
                            ' Set Q neg feedback now 
                            If m_Out(2).Anzahl = 1 Then VDF.WriteBitB(m_Out(2).GR, m_Out(2).PV, m_Out(2).Offset, 1, 1)
                        End If
                    End If

                Else
                    m_Flank_high = False
                End If

                ' Inputs 10, 9 and 8 each come from their Konstante through CInt when one is
                ' given; otherwise they are read from VDF only when Anzahl exceeds 15, 31 or 7. A
                ' non-numeric constant throws and ends the poll in the Catch.
                If Q = 1 Then
                    ' ok, get time
                    EingangNR = 10
                    If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                        Zeitwert = CInt(m_IN(EingangNR).Konstante)
                    Else
                        If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                            Zeitwert = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                        End If
                    End If

                    EingangNR = 9
                    If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                        Dev_Farbe = CInt(m_IN(EingangNR).Konstante)
                    Else
                        If m_IN(EingangNR).Anzahl > 31 Then                                                                 ' Variable
                            Dev_Farbe = VDF.ReadDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                        End If
                    End If
                    ' PickerFarbe takes the input colour while it is still 0 after a switch-on, or
                    ' when the input changed: input going from 255 to 65280 differs from
                    ' Speicher_Dev_Farbe 255, so PickerFarbe becomes 65280. An input colour of 0
                    ' or below leaves PickerFarbe as it is.
                    If PickerFarbe = 0 And Dev_Farbe > 0 Then PickerFarbe = Dev_Farbe
                    If Speicher_Dev_Farbe <> Dev_Farbe And Dev_Farbe > 0 Then
                        Speicher_Dev_Farbe = Dev_Farbe
                        PickerFarbe = Dev_Farbe
                    End If

                    EingangNR = 8
                    If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                        ' Intens is an Int16, so a constant outside that range makes this
                        ' conversion throw.
                        Intens = CInt(m_IN(EingangNR).Konstante)
                    Else
                        If m_IN(EingangNR).Anzahl > 7 Then                                                                 ' Variable
                            Intens = VDF.ReadBitB(m_IN(EingangNR).GR, m_IN(EingangNR).PV, m_IN(EingangNR).Offset, 8)
                        End If
                    End If
                    Ausgang = 8
                    If m_Out(Ausgang).Anzahl > 15 Then
                        ' Rewritten only when the value VDF holds differs, sparing a write on each
                        ' poll.
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> Intens Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Intens)
                    End If

                    ' With an interval of 0 or below, the picture and mouse check runs on every
                    ' poll. With 200 it runs once, sets StartTime 200 ms ahead, and skips polls
                    ' until GetNow passes that moment.
                    If Zeitwert <= 0 Or GetNow() > StartTime Then

                        If Zeitwert > 0 Then
                            StartTime = GetNow()
                            StartTime = StartTime.AddMilliseconds(Zeitwert)
                        End If
                        ' get Bildnummer
                        EingangNR = 3
                        ' Reset to -1 so an unbound input fails the 0 to 9999 range test and skips
                        ' the check.
                        SollBildNr = -1
                        If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                            SollBildNr = CInt(m_IN(EingangNR).Konstante)
                        Else
                            If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                                SollBildNr = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                            End If
                        End If
                        If SollBildNr >= 0 And SollBildNr <= 9999 Then
                            AktBildNr = -1 
                            If VOKVERS_OK Then AktBildNr = VDF.ReadInt(999, 990)       ' '999 990 Layernummer wirkliches Bild auch über CALROZO-Version
                            ' Word 999/990 must equal the wanted number; with VOKVERS_OK False,
                            ' AktBildNr stays -1 and never matches.
                            If AktBildNr >= 0 And AktBildNr = SollBildNr Then

                                ' alles vorhanden
                                ' echtes Bild in Dialog
                                Dim x1 As Integer
                                Dim x2 As Integer
                                Dim y1 As Integer
                                Dim y2 As Integer
                                Dim mx As Integer
                                Dim my As Integer
                                EingangNR = 4
                                ' Corners default to -1, so an unbound or negative top-left corner
                                ' skips the mouse test.
                                x1 = -1
                                If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                                    x1 = CInt(m_IN(EingangNR).Konstante)
                                Else
                                    If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                                        x1 = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                End If
                                EingangNR = 5
                                y1 = -1
                                If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                                    y1 = CInt(m_IN(EingangNR).Konstante)
                                Else
                                    If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                                        y1 = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                End If
                                EingangNR = 6
                                x2 = -1
                                If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                                    x2 = CInt(m_IN(EingangNR).Konstante)
                                Else
                                    If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                                        x2 = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                End If
                                EingangNR = 7
                                y2 = -1
                                If m_IN(EingangNR).Konstante IsNot Nothing AndAlso m_IN(EingangNR).Konstante.Length > 0 Then                           ' konstant
                                    y2 = CInt(m_IN(EingangNR).Konstante)
                                Else
                                    If m_IN(EingangNR).Anzahl > 15 Then                                                                 ' Variable
                                        y2 = VDF.ReadInt(m_IN(EingangNR).GR, m_IN(EingangNR).PV)
                                    End If
                                End If
                                ' The top-left corner must be non-negative, with x2 and y2
                                ' strictly greater; the position left in mx and my by
                                ' CALROZO.GetMousePos is compared inclusively on all edges.
                                If x1 >= 0 And y1 >= 0 Then
                                    If x2 > x1 And y2 > y1 Then
                                        CALROZO.GetMousePos(mx, my, 0)
                                        If mx >= x1 And mx <= x2 Then
                                            If my >= y1 And my <= y2 Then
                                                ' echte click Koordinaten
                                                If PickerSelect = False Then PickerFarbe = VDF.ReadInt(999, 987)
                                                ' While select mode is off, PickerFarbe follows word
                                                ' 999/987 on each check with the mouse inside. Word
                                                ' 999/988 is then tested bit by bit, and each
                                                ' handled bit zeroes the whole word so it is acted
                                                ' on only once.
                                                SystemSteuerwort = VDF.ReadInt(999, 988)
                                                ' Bit 16 is tested before bit 8 on the local copy,
                                                ' so with both set (24) and select mode on, the
                                                ' toggle turns it off and bit 8 then commits the
                                                ' colour in the same check.
                                                If SystemSteuerwort And 16 Then
                                                    VDF.WriteInt(999, 988, 0)
                                                    If PickerSelect = True Then
                                                        PickerSelect = False
                                                    Else
                                                        PickerSelect = True
                                                    End If
                                                End If
                                                ' Commits only with select mode off and input 9
                                                ' bound wider than 31 bits; Speicher_Dev_Farbe is
                                                ' updated too, so the next read of input 9 is not
                                                ' taken as a new colour.
                                                If SystemSteuerwort And 8 Then
                                                    VDF.WriteInt(999, 988, 0)
                                                    If PickerSelect = False Then
                                                        EingangNR = 9
                                                        If m_IN(EingangNR).Anzahl > 31 Then                                                                 ' Variable
                                                            Dev_Farbe = PickerFarbe
                                                            VDF.WriteDint(m_IN(EingangNR).GR, m_IN(EingangNR).PV, Dev_Farbe)
                                                            Speicher_Dev_Farbe = Dev_Farbe
                                                        End If
                                                    End If

                                                End If
                                            Else
                                                ' Outside the rectangle only a set bit 16 leads to
                                                ' zeroing the word, so a stale toggle request cannot
                                                ' fire once the mouse re-enters, while a word with
                                                ' only bit 8 set is kept.
                                                SystemSteuerwort = VDF.ReadInt(999, 988)
                                                If SystemSteuerwort And 16 Then VDF.WriteInt(999, 988, 0)
                                            End If
                                        Else
                                            SystemSteuerwort = VDF.ReadInt(999, 988)
                                            If SystemSteuerwort And 16 Then VDF.WriteInt(999, 988, 0)
                                        End If
                                    End If
                                End If
                            Else
                                ' A picture mismatch consumes bit 16 the same way as a mouse
                                ' outside the rectangle.
                                SystemSteuerwort = VDF.ReadInt(999, 988)
                                If SystemSteuerwort And 16 Then VDF.WriteInt(999, 988, 0)
                            End If
                        End If
                    End If

                End If
                ' Runs only when colour or intensity changed since the last run, or when
                ' SpeicherFarbe was forced to -1 while off.
                If PickerFarbe <> SpeicherFarbe Or Intens <> SpeicherIntens Then
                    Ausgang = 4
                    ' The colour output is written only when slot 4 is exactly 32 bits wide.
                    If m_Out(Ausgang).Anzahl = 32 Then                                                                 ' Variable
                        VDF.WriteDint(m_Out(Ausgang).GR, m_Out(Ausgang).PV, PickerFarbe)
                    End If
                    SpeicherFarbe = PickerFarbe
                    SpeicherIntens = Intens

                    Dim btary(3) As Byte
                    ' GetBytes returns the bytes in host order, lowest first on a little-endian
                    ' host, so red is the lowest byte, green the next and blue the third, and the
                    ' top byte is dropped: &H00FF8040 gives red 64, green 128, blue 255.
                    btary = System.BitConverter.GetBytes(PickerFarbe)
                    rot = btary(0)
                    gruen = btary(1)
                    blau = btary(2)
                    ' Intensities 1 to 254 multiply each channel, clamped at 32767: with Intens
                    ' 100 the example gives 6400, 12800 and 25500, and with 200 blue would be
                    ' 51000, clamped to 32767. Intens of 0 or below, or of 255 and above, leaves
                    ' the raw bytes.
                    If Intens > 0 And Intens < 255 Then
                        rot = rot * Intens
                        If rot > 32767 Then rot = 32767
                        gruen = gruen * Intens
                        If gruen > 32767 Then gruen = 32767
                        blau = blau * Intens
                        If blau > 32767 Then blau = 32767
                    End If
                    Ausgang = 5
                    If m_Out(Ausgang).Anzahl > 15 Then
                        ' Each channel word is written only for slots wider than 15 bits, and only
                        ' when VDF holds a different value.
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> rot Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, rot)
                    End If
                    Ausgang = 6
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> gruen Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, gruen)
                    End If
                    Ausgang = 7
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> blau Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, blau)
                    End If
                End If
                Ausgang = 9
                ' m_Out(9) mirrors select mode as one bit on every poll.
                If m_Out(Ausgang).Anzahl > 0 Then
                    If PickerSelect = False Then
                        VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 0)
                    Else
                        VDF.WriteBitB(m_Out(Ausgang).GR, m_Out(Ausgang).PV, m_Out(Ausgang).Offset, 1, 1)
                    End If
                End If
                ' While off, the colour output, all channels and the intensity go to 0.
                ' PickerFarbe becomes 0 so the next switch-on reloads it from input 9, and
                ' SpeicherFarbe becomes -1, so the recalculation step, which runs before this
                ' block, fires again on each off poll and rewrites zeros. When Q returns to 1, the
                ' first pass rebuilds the channels from the new colour.
                If Q = 0 Then
                    rot = 0
                    gruen = 0
                    blau = 0
                    SpeicherFarbe = -1
                    PickerFarbe = 0
                    Ausgang = 4
                    If m_Out(Ausgang).Anzahl = 32 Then                                                                 ' Variable
                        VDF.WriteDint(m_Out(Ausgang).GR, m_Out(Ausgang).PV, 0)
                    End If
                    Ausgang = 5
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> rot Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, rot)
                    End If
                    Ausgang = 6
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> gruen Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, gruen)
                    End If
                    Ausgang = 7
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> blau Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, blau)
                    End If
                    Intens = 0
                    Ausgang = 8
                    If m_Out(Ausgang).Anzahl > 15 Then
                        If VDF.ReadInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV) <> Intens Then VDF.WriteInt(m_Out(Ausgang).GR, m_Out(Ausgang).PV, Intens)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Only the text is kept; fields changed earlier in the poll stay as they were left,
            ' and the next poll starts from them.
            p_ErrorString = ex.ToString
        End Try
    End Function
    '-----------------------------------------------------------------------------------------------------------------
    ' this function is not used here
    Public Function FB_Execute(ByRef IN_P() As IFB.PV_Struct, ByRef Out_P() As IFB.PV_Struct, ByRef Fehlerstring As String) As Integer Implements IFB.FB_Execute
    End Function
#End Region

    '-----------------------------------------------------------------------------------------------------------------
    '  time service
    '-----------------------------------------------------------------------------------------------------------------
#Region "Time service"

    ''' <summary>
    ''' Millisecond phase taken by InitMilliSeconds on WinCE; Milliseconds subtracts it from the
    ''' tick count, and elsewhere it stays 0.
    ''' </summary>
    Private MilliSeconds_offset As Integer

    ''' <summary>
    ''' Categories lists the same names as strings in the same order, so a member's value indexes
    ''' its name; IN_Parameter_Description returns entry 8 for index -1.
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

    Private Categories() As String = {"none", "logic", "data_management", "math_functions", "converter", "impulse_signal_gen", "management_ratios", "timer", "control", "handling_input_ass"}

    ''' <summary>
    ''' Values run from 0 up to FB_Jahreswechsel at 14; FB_Bildwechsel then restarts at 30, so the
    ''' members after it are 31 to 36, with FB_LAST at 36.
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

    '-----------------------------------------------------------------------------------------------------------------
    ' helper function
    Private Sub InitMilliSeconds()
        ' Sometimes System.Environment.TickCount is not reliable on WinCE.  In addition the digits beyond
        ' the seconds don't always start at 0 when TickCount = 0.  To be backward compatible we will force
        ' TickCount to be  where we want so that we are back compatible.
        ' This method has some minor risks, but we will accept them.
        Static m_blnInitMilliSeconds As Boolean

        ' A Static local in an instance method lives per instance, and it is set before the
        ' platform test, so the work, including the wait below, happens at most once per instance.
        If m_blnInitMilliSeconds Then Exit Sub
        m_blnInitMilliSeconds = True

        If Environment.OSVersion.Platform <> PlatformID.WinCE Then Exit Sub

        Dim intSecondsStart As Integer
        Dim intSecondsNow As Integer

        ' Busy-waits until Now.Second changes so that the offset is taken right at a second
        ' boundary; this can block the caller for up to a second.
        intSecondsStart = Now.Second
        intSecondsNow = intSecondsStart

        'Wait for the next second to arrive
        Do While intSecondsNow = intSecondsStart
            intSecondsNow = Now.Second
        Loop

        'Set base point
        MilliSeconds_offset = Environment.TickCount Mod 1000
        'Fix the value if it is negative and the remainder operator produces a negative value
        If MilliSeconds_offset < 0 Then
            MilliSeconds_offset += 1000
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------------
    ' helper function
    Private Function Milliseconds() As Integer
        ' Sometimes System.Environment.TickCount is not reliable on WinCE.  In addition the digits beyond
        ' the seconds don't always start at 0 when TickCount = 0.  To be backward compatible we will force
        ' TickCount to be  where we want so that we are back compatible.

        Dim rv As Integer
        Dim tickMs As Integer

        ' Mod keeps the sign of TickCount, which turns negative once it wraps: -1250 gives -250,
        ' moved to 750 below.
        tickMs = Environment.TickCount Mod 1000

        'Fix the value if it is negative and the remainder operator produces a negative value
        If tickMs < 0 Then
            tickMs += 1000
        End If

        ' Gives the milliseconds since the second boundary seen by InitMilliSeconds, wrapped to
        ' 0..999: offset 300 with tick part 250 gives 1000 + 250 - 300 = 950, and tick part 450
        ' gives 150.
        If tickMs >= MilliSeconds_offset Then
            rv = tickMs - MilliSeconds_offset
        Else
            rv = 1000 + tickMs - MilliSeconds_offset
        End If

        ' A remainder equal to the offset gives 0.
        If rv < 0 Then rv = 0
        ' Clamps keep the result within 0..999.
        If rv > 999 Then rv = 999
        Return rv

    End Function
    '-----------------------------------------------------------------------------------------------------------------
    ' Time to use in FB
    Public Function GetNow() As Date
        ' Sometimes System.Environment.TickCount is not reliable on WinCE.  In addition the digits beyond First seconds don't always start at 0 when TickCount = 0 (EVC++ vs .net Compact Framework).
        ' This method has some minor risks, but we will accept them.

        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' On WinCE the tick-based milliseconds are added to Date.Now, and InitMilliSeconds
            ' runs first so the offset exists; on other platforms Date.Now is returned unchanged.
            ' FB_Execute times its check interval with this value.
            InitMilliSeconds()
            Dim dtNow As Date
            dtNow = Date.Now
            dtNow = dtNow.AddMilliseconds(Milliseconds)
            Return dtNow
        Else
            Return Date.Now
        End If

    End Function
#End Region

    '-----------------------------------------------------------------------------------------------------------------
    '  CRC
    '-----------------------------------------------------------------------------------------------------------------
#Region "CRC"
    '
    '  following function must be implemented for integrity tests reasons 
    '
    Public Function FB_CRC(ByVal t As String) As String Implements IFB.FB_CRC
        ' Sums the Asc codes of all characters, then returns the square root rounded by CInt, as
        ' text; an empty string returns an empty string. "AB" gives 65 + 66 = 131, root about
        ' 11.45, so "11".
        Dim i As Integer
        Dim iCRC As Integer
        If t.Length = 0 Then Return ""
        For i = 0 To t.Length - 1
            iCRC += Asc(t.Substring(i, 1))
        Next
        iCRC = CInt(Math.Sqrt(iCRC))
        Return iCRC.ToString()
    End Function
#End Region

#End Region
    '=================================================================================================================
    '=================================================================================================================
    '=================================================================================================================
#Region "Any Fix fields functionparameters"
#Region "Keine Änderung nötig"
    '-----------------------------------------------------------------------------------------------------------------
    '  FUNCTION DESCRIPTIONS
    '-----------------------------------------------------------------------------------------------------------------
#Region "function descriptions"
    Private m_FB_RunningTime As Long
    ''' <summary>
    ''' FB_NR starts at -1 until a caller assigns a number; FB_RunningTime returns m_FB_RunningTime
    ''' as stored.
    ''' </summary>
    Private m_FB_NR As Integer = -1
    Public ReadOnly Property FB_Vendor() As String Implements IFB.FB_Vendor
        Get
            Return "Max Beispiel"
        End Get
    End Property
    ' Name des FB_Autors (für Copyright):
    '   %1 = aktuelles Jahr
    '   %2 = Firmenname, CallaRoEditor unterstützt Kürzel #Firmenname#
    Public ReadOnly Property FB_Copyright() As String Implements IFB.FB_Copyright
        Get
            Return "(c) 2019 LANNETEC GmbH, www.lannetec.example"
        End Get
    End Property
    Public ReadOnly Property FB_Version() As String Implements IFB.FB_Version
        Get
            Return "1.0.0.5"
        End Get
    End Property
    Public ReadOnly Property FB_DateCreated() As String Implements IFB.FB_DateCreated
        Get
            Return "2019.09.30"
        End Get
    End Property
    ' Licensierter FB / Ungelicensierter FB
    'Nutzungsmöglichkeit:
    '0 = noch nicht kompiliert    (aktuell noch nicht benötigt)
    '1 = Lizenz wird geprüft      (wird noch überarbeitet)
    '2 = keine Lizenzprüfung      (Licenser)
    Public ReadOnly Property FB_IsLicensed() As Integer Implements IFB.FB_IsLicensed
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property FB_RunningTime() As Long Implements IFB.FB_RunningTime
        Get
            Return m_FB_RunningTime
        End Get
    End Property
    ''' <summary>
    ''' Descriptor index i describes the binding FB_Execute reads from m_IN(i + 1): 0 is S, 1 the
    ''' status bits, 2 to 6 picture number and rectangle, 7 intensity, 8 colour and 9 the interval.
    ''' Unknown indexes report BIT.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Type(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BYTE"
                Case 2
                    Return "INT"
                Case 3
                    Return "INT"
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"
                Case 6
                    Return "INT"
                Case 7
                    Return "BYTE"
                Case 8
                    Return "DINT"
                Case 9
                    Return "INT"
                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Only S at index 0 is ReadWhenIDLE; every other index, out-of-range ones included, is Normal.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.IN_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return Parameter_Options.ReadWhenIDLE
                Case Else
                    Return Parameter_Options.Normal
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index -1 returns Categories(8), which is "control"; indexes outside -1..9 return an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property IN_Parameter_Description(ByVal Index As Integer) As String Implements IFB.IN_Parameter_Description
        Get
            Select Case Index
                Case -1
                    Return Categories(8)
                Case 0
                    Return "S"
                Case 1
                    Return "status"
                Case 2
                    Return "c_pic. no."
                Case 3
                    Return "c_X1"
                Case 4
                    Return "c_Y1"
                Case 5
                    Return "c_X2"
                Case 6
                    Return "c_Y2"
                Case 7
                    Return "intensity"
                Case 8
                    Return "dev.color"
                Case 9
                    Return "interval ms"
                Case Else : Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property IN_Parameter_Length() As Integer Implements IFB.IN_Parameter_Length
        Get
            Return m_IN_Parameter_Length
        End Get
    End Property
    ''' <summary>
    ''' Follows the same index order as Out_Parameter_Description; indexes outside 0..9 report BIT.
    ''' </summary>
    Public ReadOnly Property Out_Parameter_Type(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Type
        Get
            Select Case Index
                Case 0
                    Return "BIT"
                Case 1
                    Return "BIT"
                Case 2
                    Return "BIT"
                Case 3
                    Return "DINT"                           ' for develop color
                Case 4
                    Return "INT"
                Case 5
                    Return "INT"
                Case 6
                    Return "INT"
                Case 7
                    Return "INT"
                Case 8
                    Return "DINT"
                Case 9
                    Return "BIT"

                Case Else
                    Return "BIT"
            End Select
        End Get
    End Property

	''' <summary>
	''' Output index i names m_Out(i + 1) in FB_Execute: 0 to 2 are the Q, negated Q and status
	''' bits, 3 the colour word, 4 to 6 the channels, 7 intensity and 8 the select bit.
	''' </summary>
	Public ReadOnly Property Out_Parameter_Description(ByVal Index As Integer) As String Implements IFB.Out_Parameter_Description
		Get
			Select Case Index
				Case 0
                    Return "Q"
                Case 1
                    Return "Q neg."
                Case 2
                    Return "status"
                Case 3
                    Return "color"
                Case 4
                    Return "red"
                Case 5
                    Return "green"
                Case 6
                    Return "blue"
                Case 7
                    Return "intensity"
                Case 8
                    Return "selected"

                Case Else
                    Return "-"
			End Select
		End Get
	End Property
    ''' <summary>
    ''' Q at index 0 is hidden from the user and Q neg. at index 1 is read-only; every other index
    ''' is Normal.
    ''' </summary>
    Public ReadOnly Property OUT_Parameter_Optional(ByVal Index As Integer) As Integer Implements IFB.OUT_Parameter_Optional
        Get
            Select Case Index
                Case 0
                    Return Parameter_Options.HideFromUser

                Case 1
                    Return Parameter_Options.ReadOnly_

                Case 2,3,4,5,6,7,8
                    Return Parameter_Options.Normal

                Case Else
                    Return Parameter_Options.Normal
            End Select
        End Get
    End Property
    Public ReadOnly Property Out_Parameter_Length() As Integer Implements IFB.Out_Parameter_Length
        Get
            Return m_Out_Parameter_Length
        End Get
    End Property
    Private m_Condition As Integer
    ''' <summary>
    ''' Stored and returned unchanged.
    ''' </summary>
    Public Property FB_Condition() As Integer Implements IFB.FB_Condition
        Get

            Return m_Condition
        End Get
        Set(ByVal Value As Integer)
            m_Condition = Value
        End Set
    End Property
    ' Bedingung, die vorhergehen muss z.B. Im Trigger muss eine Bildwechsel drin sein, ausser Bedingung hinzufügen der Parametereinstellung mit  FB_Condition
    Public ReadOnly Property FB_ConditionMust() As Integer Implements IFB.FB_ConditionMust
        Get
            Return -1
        End Get
    End Property
    Public Property FB_LanguageID() As Integer Implements IFB.FB_LanguageID
        Get
            Return m_LanguageID
        End Get
        Set(ByVal Value As Integer)
            m_LanguageID = Value
        End Set
    End Property
    Public ReadOnly Property FB_Description() As String Implements IFB.FB_Description
        Get
            ' Every language ID returns the same text.
            Select Case m_LanguageID
                Case 0
                    Return "RGB LED"
                Case 1
                    Return "RGB LED"
                Case Else
                    Return "RGB LED"

            End Select
        End Get
    End Property
    ''' <summary>
    ''' Starts with the name held in m_Name; a caller may replace it.
    ''' </summary>
    Public Property FB_Name() As String Implements IFB.FB_Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    ' FB Nummer
    Public Property FB_NR() As Integer Implements IFB.FB_NR
        Get
            Return m_FB_NR
        End Get
        Set(ByVal Value As Integer)
            m_FB_NR = Value
        End Set
    End Property
    Public Property FB_Timeout() As Integer Implements IFB.FB_Timeout
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property
#End Region
    '-----------------------------------------------------------------------------------------------------------------
    '  EXTENSIONS
    '-----------------------------------------------------------------------------------------------------------------
#Region "Extensions"
    ''' <summary>
    ''' Fixed capability flags: available on CE and Win32, no 64-bit requirement and no GUI.
    ''' </summary>
    Public ReadOnly Property FB_Available_in_CE() As Boolean Implements IFB.FB_Available_in_CE
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_Available_in_Win32() As Boolean Implements IFB.FB_Available_in_Win32
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property FB_64BitNeeded() As Boolean Implements IFB.FB_64BitNeeded
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property FB_GUI() As Boolean Implements IFB.FB_GUI
        Get
            Return False
        End Get
    End Property
    ' MainForm an FB weitergeben ( z.B. um das Handle der MainForm an eine DLL weiterzugeben. 
    ' Um dort z.B. invoke setfocus auf die CALLARO Hauptform auszuführen)
    Private m_MainForm As Object
    ''' <summary>
    ''' Get and set both use the single m_MainForm field, whatever Form argument is passed.
    ''' </summary>
    Public Property FB_MainForm(ByVal Form As Object) As Object Implements IFB.FB_MainForm
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As Object)
            m_MainForm = Value
        End Set
    End Property
#End Region
    '-----------------------------------------------------------------------------------------------------------------
    '  Zugriffe
    '-----------------------------------------------------------------------------------------------------------------
#Region "Zugriffe VDF DEBUG CALROZO VISAMVB"
    ''' <summary>
    ''' FB_Init and FB_Execute both call through this property, so it must be set first: a missing
    ''' VDF throws out of FB_Init, while in FB_Execute the exception is caught and recorded.
    ''' </summary>
    Public Property VDF() As IVDF Implements IFB.VDF
        Get
            Return m_VDF
        End Get
        Set(ByVal Value As IVDF)
            m_VDF = Value
        End Set
    End Property
    ''' <summary>
    ''' FB_Execute calls it only for GetMousePos, and only after the picture matches and the
    ''' rectangle is valid.
    ''' </summary>
    Public Property CALROZO() As IVOK Implements IFB.CALROZO
        Get
            Return m_CALROZO
        End Get
        Set(ByVal Value As IVOK)
            m_CALROZO = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored and returned as set.
    ''' </summary>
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

#End Region
#End Region
#End Region
End Class
