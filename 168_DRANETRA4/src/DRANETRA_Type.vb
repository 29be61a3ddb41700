' Drives a serial link to a programmable controller with ASCII command frames. DRANETRA_INIT opens
' and configures the port from an integer settings array, and DRANETRA_Auftrag takes one read or
' write job from an integer job array and runs it to completion in GoForGold. GoForGold builds the
' frame with ReadMW or WriteMW, sends it with Seriell_Output and polls bBuffer, which
' DatenEmpfangen fills from both the DataReceived event and the polling loop under a lock on
' bBuffer. Results and errors go back through the HostCallBack object, which must be set before a
' job runs, and MyArray carries job header and data words between these steps.
Option Explicit On

Imports System.Threading
Imports OpenNETCF.IO.Serial

''' <summary>
''' Host-facing channel driver: one instance owns one serial port and handles one job at a time.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

#Region "Declaration"
    ''' <summary>
    ''' Created for COM1 and renamed in DRANETRA_INIT before it is opened.
    ''' </summary>
    Public WithEvents SerialPort As New OpenNETCF.IO.Serial.Port("COM1")
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Shared job and result array of 301 words: indexes 0 to 29 hold the job header copied from
    ''' the host, and data words start at index 30.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    Private Const Version As String = "Matsushita/Panasonic FP 1.0"
    Private m_KanalNR As Short
    ''' <summary>
    ''' Receive buffer that both the event handler and the polling loop fill, and bAnzahl counts the
    ''' valid bytes in it; every access goes through SyncLock bBuffer.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public bAnzahl As Integer
    Private SK_Status(255) As Short
    Private Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer
    Private Ergebnis As String
    ''' <summary>
    ''' Retry limit taken from the init array; GoForGold sends a frame Fehlertoleranz + 1 times
    ''' before it reports a timeout.
    ''' </summary>
    Private Fehlertoleranz As Integer
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    Dim AnzahlErwarte As Short

    ''' <summary>
    ''' Job parameters copied from the host's job array by DRANETRA_Auftrag and read by GoForGold
    ''' through gAuftrag.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GR As Short 'parameter[0]
        Dim PV As Short 'parameter[1]
        Dim Offset As Short 'parameter[2] wD LowByte Alternativ Offset oder Strang
        Dim Anzahl As Short 'parameter[3] wD Anzahl oder Highbyte_Wert
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure

#End Region

    Public Sub New()
        ' The timer has no Enabled = True in this class; DRANETRA_Auftrag only checks that it is
        ' off.
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub

#Region "Properties"
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return Me.m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            Me.m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
#End Region

#Region "Public"
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 1 of element 19 turns on debug output, which DRANETRA_Auftrag later overrides
            ' per job from iVKKDat(29).
            If (iVKKInit(19) And 1) <> 0 Then DebugMode = True
            Fehlertoleranz = iVKKInit(4) + 1
            ' Element 9 returns the status to the host: 1000 for a port number outside 1..99,
            ' 10012 for an unknown baud code, 1007 when Open returns True or an exception occurs,
            ' otherwise 0.
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If
            ' A port number of 3 gives the device name "COM3:".
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"

            If SerialPort.IsOpen Then SerialPort.Close()
            ' The baud code is the baud rate divided by ten, e.g. 960 selects 9600 and 11520
            ' selects 115200; 11 selects 110.
            Select Case iVKKInit(5)
                Case 11 : SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30 : SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60 : SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120 : SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240 : SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960 : SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 1440 : SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920 : SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840 : SerialPort.Settings.BaudRate = BaudRates.CBR_38400
                Case 5760 : SerialPort.Settings.BaudRate = BaudRates.CBR_57600
                Case 11520 : SerialPort.Settings.BaudRate = BaudRates.CBR_115200
                Case Else
                    iVKKInit(0) = 0
                    iVKKInit(9) = 10012
                    Exit Sub
            End Select
            ' Bits of element 6: 4 enables parity, 8 then picks odd over even, 1 gives 7 data
            ' bits, 2 gives two stop bits; e.g. 6 means even parity, 8 data bits, two stop bits.
            If (iVKKInit(6) And 4) <> 0 Then
                If (iVKKInit(6) And 8) <> 0 Then
                    SerialPort.Settings.Parity = Parity.Odd
                Else
                    SerialPort.Settings.Parity = Parity.Even
                End If
            Else
                SerialPort.Settings.Parity = Parity.None
            End If
            If (iVKKInit(6) And 1) <> 0 Then SerialPort.Settings.ByteSize = 7 Else SerialPort.Settings.ByteSize = 8
            If (iVKKInit(6) And 2) <> 0 Then SerialPort.Settings.StopBits = StopBits.Two Else SerialPort.Settings.StopBits = StopBits.One
            SerialPort.DetailedSettings.RTSControl = RTSControlFlows.Enable
            SerialPort.InputLen = 0
            SerialPort.DetailedSettings.DiscardNulls = False
            ' A receive threshold of 1 lets DataReceived fire for each incoming byte.
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0


            iVKKInit(9) = 0
            If SerialPort.Open Then
                iVKKInit(9) = 1007
                Exit Sub
            End If
        Catch
            iVKKInit(9) = 1007
        End Try
    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' Static guard that drops a call arriving while another call is still inside this method.
        Static fLock As Boolean
        If fLock = True Then Exit Sub
        fLock = True
        ' A new job is accepted only while no job is pending; otherwise the call returns without
        ' reporting anything.
        If Not Timer1.Enabled And Ergebnis = "" Then
            Dim sTmp As Short

            m_AuftragNR = AuftragNR
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.Auftragstyp = iVKKDat(1)
            ' For a read (type 2) only the 30 header words are copied; for a write (type 3) the
            ' data words from index 30 on come along too, limited to the shorter array.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    For sTmp = 0 To 29
                        MyArray(sTmp) = iVKKDat(sTmp)
                    Next
                Case 3
                    For sTmp = 0 To CShort(Math.Min(UBound(iVKKDat), UBound(MyArray)))
                        MyArray(sTmp) = iVKKDat(sTmp)
                    Next
            End Select
            If (iVKKDat(29) And 1) <> 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If
            ' Runs the whole exchange synchronously, so this call returns only after the callback
            ' has reported success or an error.
            GoForGold()
        End If
        fLock = False
    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            If SerialPort.IsOpen Then SerialPort.Close()
        Catch
        End Try
    End Sub
#End Region

#Region "private"
    Private Sub Timer1_Event(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Public Sub GoForGold()
        ' Call counter that is only incremented here.
        Static Aufrufe As Integer
        Aufrufe += 1
        Timer1.Enabled = False
        Dim Error_Code As Short
        Dim Error_Msg As String
        ' Static re-entry guard; every exit path below resets it, including the Catch, so a later
        ' job can run.
        Static mutex As Boolean
        If mutex = True Then Exit Sub
        mutex = True
        Dim bArray(1024) As Byte
        Dim k As Integer

        Try
            With gAuftrag

                Dim inString As String
                Dim i As Short
                Dim LeseString, LeseString2 As String
                Dim MinLaenge As Integer
                Dim Re_Try As Integer
                Dim Abbruch As Boolean
                Dim Wartezeit As Single

                If Not SerialPort.IsOpen Then SerialPort.Open()

                Select Case gAuftrag.Auftragstyp
                    Case 2
                        ' For a read, the reply must hold at least 4 characters per word plus 9
                        ' framing characters, e.g. 2 words need 17 bytes.
                        inString = ReadMW(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)
                        'zahl senden + 4 bei reg, + 1bei merker, +4bei ea
                        'empfangen plus 5 (b0, aufl stellen, checksum ,...)
                        MinLaenge = (gAuftrag.Anzahl * 4) + 9
                    Case 3
                        inString = WriteMW(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, MyArray)
                        ' A write reply is accepted once 9 bytes have arrived.
                        MinLaenge = 9
                End Select
                If DebugMode Then
                    If gAuftrag.Auftragstyp = 3 Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "->" & inString, -2, MyArray)
                    End If
                End If

                Do

                    SyncLock bBuffer
                        ' Clearing the buffer before each send means index 3 cannot still hold a
                        ' marker from an earlier reply.
                        bAnzahl = 0
                        LeereBuffer()
                    End SyncLock
                    Seriell_Output(inString)
                    Dim TimingSekunde As Integer = Now.Second
                    Dim Splitsec As Integer = 0

                    Dim SplitMs As Integer = 0
                    Dim Start As Single = CSng(Microsoft.VisualBasic.Timer)
                    Dim StartTicks As Integer = System.Environment.TickCount


                    If gAuftrag.Auftragstyp = 3 Then
                        Wartezeit = 0.2
                    Else
                        ' The allowance grows by 0.01 per expected word, e.g. 10 words gives 0.4.
                        Wartezeit = 0.3 + AnzahlErwarte * 0.01
                    End If
                    ' CInt rounds, so both cases give 2; the loop counts changes of Now.Second, so
                    ' a single attempt waits between about one and two seconds.
                    SplitMs = CInt(Wartezeit + 2)
                    While Splitsec < SplitMs And Abbruch = False
                        If TimingSekunde <> Now.Second Then
                            Splitsec += 1
                            TimingSekunde = Now.Second
                        End If
                        ' Polls the port here as well as in the DataReceived handler, so the loop
                        ' progresses even if events arrive late.
                        DatenEmpfangen()

                        If bAnzahl > 2 Then 'b3 drin 
                            If bAnzahl > 4 Then
                                ' A reply with byte 33 at index 3 is an error reply; the two
                                ' characters after it go to the host as the controller's error
                                ' code with code 10000, and the job ends without retrying.
                                If bBuffer(3) = 33 Then 'error
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SPSError : " & Chr(bBuffer(4)) & Chr(bBuffer(5)), 10000, MyArray)
                                    If gAuftrag.Auftragstyp = 3 Then
                                        For i = 1 To bAnzahl
                                            LeseString2 = LeseString2 & Chr(bBuffer(i - 1))
                                        Next
                                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, LeseString2, -2, MyArray)
                                    End If
                                    mutex = False
                                    Exit Sub
                                End If
                            End If
                            If bAnzahl >= MinLaenge Then
                                ' Byte 36 at index 3 marks a normal reply; for a write this alone
                                ' completes the job, with no checksum check.
                                If bBuffer(3) = 36 Then 'b3$ Text machen, länge noch prüfen AnzahlErwarte?
                                    If gAuftrag.Auftragstyp = 3 Then
                                        MyArray(25) = gAuftrag.Anzahl
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        Ergebnis = ""
                                        mutex = False
                                        Exit Sub
                                    Else
                                        LeseString = ""
                                        For i = 1 To bAnzahl
                                            LeseString = LeseString & Chr(bBuffer(i - 1))
                                        Next
                                        If DebugMode Then
                                            If gAuftrag.Auftragstyp = 3 Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, LeseString, -2, MyArray)
                                            End If
                                        End If
                                        ' The last three characters are the two BCC digits and the
                                        ' carriage return; the BCC is recomputed over everything
                                        ' before them. A bad checksum keeps the loop waiting for
                                        ' more bytes.
                                        If BCC(Mid(LeseString, 1, Len(LeseString) - 3)) = Mid(LeseString, Len(LeseString) - 2, 2) Then 'checksumme
                                            ' Each word is four hex characters from position 7
                                            ' with its byte pairs swapped, e.g. "3412" becomes
                                            ' &h1234; at most 271 words fit after index 30.
                                            For k = 0 To Math.Min(gAuftrag.Anzahl - 1, UBound(MyArray) - 30)
                                                MyArray(30 + k) = CShort(Val("&h" & Mid(LeseString, 9 + (k * 4), 2) & Mid(LeseString, 7 + (k * 4), 2)))
                                            Next
                                            ' Count, GR and PV are written back into the header so
                                            ' the host can match the result to its request.
                                            MyArray(25) = gAuftrag.Anzahl
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                            Ergebnis = "" 'nur zum testen
                                            mutex = False
                                            Exit Sub
                                        End If
                                    End If

                                End If
                            End If

                        Else
                            Thread.Sleep(1)
                        End If
                    End While

                    ' Re_Try starts at 0, so with Fehlertoleranz 1 the frame is sent twice before
                    ' the timeout below.
                    If Re_Try >= Fehlertoleranz Then
                        Exit Do
                    End If
                    Re_Try += 1
                Loop
                mutex = False
                Ergebnis = ""
                ' A timeout goes to the host as code 10005; an exception below goes as 10009.
                Error_Code = 5 'Time out
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Error_Msg, CShort(10000 + Error_Code), MyArray)

            End With
        Catch Ex As Exception
            Ergebnis = Ex.Message
            mutex = False
            Ergebnis = ""
            Error_Code = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ex.Message, CShort(10000 + Error_Code), MyArray)
        End Try
    End Sub
#End Region

#Region "Allgemeine Sub"
    ''' <summary>
    ''' BitConverter uses machine byte order; on a little-endian platform Byte1 is the high byte, so
    ''' B2I(&amp;h12, &amp;h34) returns &amp;h1234.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim iWert As Short
        Dim bArray(2) As Byte
        bArray(0) = Byte2
        bArray(1) = Byte1
        iWert = BitConverter.ToInt16(bArray, 0)
        Return iWert
    End Function

    ''' <summary>
    ''' On a little-endian platform bWert1 receives the low byte and bWert2 the high byte.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim bArray(2) As Byte
        bArray = BitConverter.GetBytes(iWert)
        bWert1 = bArray(0)
        bWert2 = bArray(1)
    End Sub

    ''' <summary>
    ''' Block check: XOR of all character codes as two uppercase hex digits, e.g. "AB" gives
    ''' &amp;h41 Xor &amp;h42 = "03". On Error Resume Next means an empty string gives no exception.
    ''' </summary>
    Public Function BCC(ByVal s As String) As String
        On Error Resume Next
        Dim i As Integer
        Dim P As Byte
        P = Asc(Left(s, 1))
        For i = 2 To Len(s)
            P = P Xor (Asc(Mid(s, i, 1)))
        Next
        BCC = Right("00" & Hex(P), 2)
    End Function


    ''' <summary>
    ''' Builds a write frame: header with the station in two hex digits, area code, first and last
    ''' address, the data words from feld(30) on, BCC and carriage return. An unknown area number
    ''' returns Nothing.
    ''' </summary>
    Function WriteMW(ByVal Station As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByRef feld() As Short) As String
        If Station = 0 Then Station = 1
        Dim i As Integer
        Dim Output1 As String
        Dim Kopf As String = "%" & Right("00" & Hex(Station), 2) & "#"
        Dim DWParameter, DWLast As String
        Dim Datenbereich As String
        Dim Wert As String

        Select Case DBNR
            Case 0 : Datenbereich = "WDD"
            Case 1 : Datenbereich = "WDF"
            Case 2 : Datenbereich = "WDL"
            Case 3 : Datenbereich = "WCCY"
            Case 4 : Datenbereich = "WCCX"
            Case 5 : Datenbereich = "WCCR"
            Case 6 : Datenbereich = "WCCL"
            Case Else : Exit Function
        End Select

        ' Addresses are padded to five digits, e.g. offset 150 with 2 words gives "00150" and
        ' "00151"; the WCC areas keep only four digits.
        DWParameter = Right("00000" & Trim(Str(Offset)), 5)
        DWLast = Right("00000" & Trim(Str(Offset + Anzahl - 1)), 5)
        If Left(Datenbereich, 3) = "WCC" Then
            DWParameter = Right(DWParameter, 4)
            DWLast = Right(DWLast, 4)
        End If

        Output1 = ""
        For i = 0 To Anzahl - 1
            Wert = (Right("0000" & Hex(feld(30 + i)), 4))
            ' Each word is sent low byte first, e.g. &h1234 becomes "3412", the same order
            ' GoForGold decodes on reads.
            Output1 = Output1 & Right(Wert, 2) & Left(Wert, 2)
        Next

        WriteMW = Kopf & Datenbereich & DWParameter & DWLast & Output1 & BCC(Kopf & Datenbereich & DWParameter & DWLast & Output1) & vbCr

    End Function

    ''' <summary>
    ''' Builds a read frame the same way as WriteMW without data, e.g. station 1, area 0, offset
    ''' 150, 2 words gives "%01#RDD0015000151" plus BCC and carriage return.
    ''' </summary>
    Function ReadMW(ByVal Station As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As String
        ' RDD00150 00002 <cr>
        If Station = 0 Then Station = 1
        Dim Kopf As String = "%" & Right("00" & Hex(Station), 2) & "#"
        Dim DWParameter, DWLast As String
        Dim Datenbereich As String

        Select Case DBNR
            Case 0 : Datenbereich = "RDD"
            Case 1 : Datenbereich = "RDF"
            Case 2 : Datenbereich = "RDL"
            Case 3 : Datenbereich = "RCCY"
            Case 4 : Datenbereich = "RCCX"
            Case 5 : Datenbereich = "RCCR"
            Case 6 : Datenbereich = "RCCL"
            Case Else : Exit Function
        End Select

        DWParameter = Right("00000" & Trim(Str(Offset)), 5)
        DWLast = Right("00000" & Trim(Str(Offset + Anzahl - 1)), 5)
        If Left(Datenbereich, 3) = "RCC" Then
            DWParameter = Right(DWParameter, 4)
            DWLast = Right(DWLast, 4)
        End If

        ReadMW = Kopf & Datenbereich & DWParameter & DWLast & BCC(Kopf & Datenbereich & DWParameter & DWLast) & vbCr

    End Function

    ''' <summary>
    ''' Pads to at least two hex digits, e.g. 10 gives "0A"; values over 255 give more digits.
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String
        On Error Resume Next
        Dim br As String
        br = Hex(b)
        If Len(br) < 2 Then br = "0" & br
        ByteToHex = br
    End Function


    ''' <summary>
    ''' Appends whatever the port has waiting to bBuffer; bytes beyond the buffer's capacity are
    ''' dropped, and bAnzahl grows only by what was copied.
    ''' </summary>
    Sub DatenEmpfangen()
        SyncLock bBuffer
        If SerialPort.IsOpen = False Then Exit Sub

        Dim inData As Byte()
        Dim k As Integer = SerialPort.InBufferCount()
        ReDim inData(k - 1)
        ' The array returned by Input replaces the one sized by ReDim.
        inData = SerialPort.Input()

        If inData.Length > 0 Then
            Dim Kopieren As Integer = Math.Min(inData.Length, Math.Max(bBuffer.Length - bAnzahl, 0))
            For j As Integer = 0 To Kopieren - 1
                Try
                    Dim RX_byte As Byte = inData(j)
                    bBuffer(bAnzahl + j) = RX_byte
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Next
            bAnzahl += Kopieren
        End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Each character's Asc code becomes one byte, so frames are expected to hold single-byte
    ''' characters only.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)
        If SerialPort.IsOpen = False Then
            MsgBox("port not open")
            Exit Sub
        End If
        Dim Outarray(Len(Instring) - 1) As Byte

        'die Variable Instring transformieren
        For l As Integer = 1 To Len(Instring)
            Outarray(l - 1) = Asc(Mid(Instring, l, 1))
        Next
        'letztendlich senden
        SerialPort.Output = Outarray

    End Sub

    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        DatenEmpfangen()
    End Sub

    ''' <summary>
    ''' In debug mode the port error goes to the host with code 0; the handler then pauses 50 ms.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        Call Sleep(50)
    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Zeroes bBuffer; callers reset bAnzahl themselves.
    ''' </summary>
    Sub LeereBuffer()
        Array.Clear(bBuffer, 0, 1024)
    End Sub
#End Region

End Class
