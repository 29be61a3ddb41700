' Drives a request/response protocol over a serial port. DRANETRA_INIT configures and opens the
' port from the iVKKInit settings array. DRANETRA_Auftrag copies one job from the iVKKDat array
' into gAuftrag and MyArray, and GoForGold turns that job into an STX-framed ASCII hex telegram,
' sends it and polls for the station's reply. Replies collect in bBuffer through DatenEmpfangen,
' which both the polling loop and the port's DataReceived event call under EmpfangLock. Each
' outcome goes back through the HostCallBack object, as DRANETRA_AuftragFertig with MyArray or as
' DRANETRA_Fehler with a code. Reads with Datenbereich 0 register GR/PV blocks in aVDF, and later
' writes need that table to find their offset.
Imports Schnittstellen
Imports System.Threading
Imports OpenNETCF.IO.Serial

Public Class DRANETRA_Type
    Implements iDRANETRA_Type


    ''' <summary>
    ''' Created on COM1. DRANETRA_INIT renames it from iVKKInit(1) before opening it. WithEvents
    ''' ties its DataReceived and OnError events to the handlers at the end of the class.
    ''' </summary>
    Public WithEvents SerialPort As OpenNETCF.IO.Serial.Port = New OpenNETCF.IO.Serial.Port("COM1")

    ''' <summary>
    ''' One job as taken from iVKKDat by DRANETRA_Auftrag. Only gAuftrag holds one, and GoForGold
    ''' builds the telegram from its fields.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short '1-Scan->Kein Tlg./nur VDF Read, 2-Read Tlg. und VDF-An Rs.-Tlg.,3-Write Tlg.
    End Structure

    Private m_DRANETRA_Status As iDRANETRA_Status
    Private Const Version = "PSG-II 1.0"

    Private m_KanalNR As Short
    Private m_AuftragNR As Short
    ''' <summary>
    ''' Job data handed to every callback. It receives the caller's header at indices 0 to 29, and
    ''' the caller's whole array for writes. Write values are taken from index 30 on, and read
    ''' results are stored from index 30 on, up to index 300.
    ''' </summary>
    Dim MyArray(300) As Short 'Empfangsarray für Test

    ''' <summary>
    ''' Receive buffer of 1025 bytes, of which bAnzahl are valid. GoForGold sets bAnzahl to 0 before
    ''' each send, and DatenEmpfangen appends after it.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public bAnzahl As Integer
    ''' <summary>
    ''' Keeps the polling loop in GoForGold and the DataReceived handler from appending to bBuffer
    ''' at the same time.
    ''' </summary>
    Private ReadOnly EmpfangLock As New Object
    Dim SK_Status(255) As Short

    Private Timer1 As New System.Windows.Forms.Timer

    Private z1 As Integer

    Private Ergebnis As String
    ''' <summary>
    ''' Set to iVKKInit(4) + 1. GoForGold sends the telegram one more time than this value before
    ''' giving up.
    ''' </summary>
    Private Fehlertoleranz As Integer

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' The job currently being handled: DRANETRA_Auftrag writes it and GoForGold reads it.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure

    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    Dim AnzahlErwarte As Short

    ''' <summary>
    ''' Last-error word per station, indexed by Station. A "lasterror" job reads or clears it. A
    ''' station outside 0 to 255 makes GoForGold throw, which is then reported as code 10009.
    ''' </summary>
    Dim iLastError(255) As Integer

    Structure VDF_Auftrag
        Public GR As Integer
        Public PV As Integer
        Public Anzahl As Integer
        Public Offset As Integer
    End Structure
    ''' <summary>
    ''' Blocks registered by reads with Datenbereich 0. GR = -1 marks a free slot and also ends
    ''' every scan. Slots only hold -1 after DRANETRA_INIT; before that they hold 0. NewAuftrag
    ''' never fills index 1024, so that slot stays -1.
    ''' </summary>
    Dim aVDF(1024) As VDF_Auftrag

    ''' <summary>
    ''' Every job outcome calls methods on this object without a Nothing check, so it must be set
    ''' before the first job is sent.
    ''' </summary>
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            If (iVKKInit(19) And &H1) <> 0 Then DebugMode = True

            ' For example, iVKKInit(4) = 0 gives 1, which allows two sends per job.
            Fehlertoleranz = iVKKInit(4) + 1

            ' Port numbers outside 1 to 99 set status 1000 and return before the port is touched.
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If
            ' For example, iVKKInit(1) = 3 gives "COM3:". The port is closed first so that the
            ' settings below apply to a fresh Open.
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
            'Trap error if port is already open.
            If (SerialPort.IsOpen) Then SerialPort.Close()

            'Set up serial port
            Select Case iVKKInit(5)
                ' The code is the baud rate divided by ten, so 960 selects 9600 and 11520 selects
                ' 115200.
                Case 11
                    SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30
                    SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60
                    SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120
                    SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240
                    SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960
                    SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 1440
                    SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920
                    SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840
                    SerialPort.Settings.BaudRate = BaudRates.CBR_38400
                Case 5760
                    SerialPort.Settings.BaudRate = BaudRates.CBR_57600
                Case 11520
                    SerialPort.Settings.BaudRate = BaudRates.CBR_115200
                ' An unknown code sets status 10012 and returns. The port, closed above if it was
                ' open, is not reopened.
                Case Else
                    iVKKInit(0) = 0
                    iVKKInit(9) = 10012
                    Exit Sub
            End Select
            ' Bits of iVKKInit(6): &H4 turns parity on, with &H8 choosing odd over even; &H1
            ' selects 7 data bits; &H2 selects two stop bits. For example, 6 gives even parity, 8
            ' data bits and two stop bits.
            If (iVKKInit(6) And &H4) <> 0 Then
                If (iVKKInit(6) And &H8) <> 0 Then
                    SerialPort.Settings.Parity = Parity.Odd
                Else
                    SerialPort.Settings.Parity = Parity.Even
                End If
            Else
                SerialPort.Settings.Parity = Parity.None
            End If
            If (iVKKInit(6) And &H1) <> 0 Then
                SerialPort.Settings.ByteSize = 7
            Else
                SerialPort.Settings.ByteSize = 8
            End If
            If (iVKKInit(6) And &H2) <> 0 Then
                SerialPort.Settings.StopBits = StopBits.Two
            Else
                SerialPort.Settings.StopBits = StopBits.One
            End If

            SerialPort.DetailedSettings.RTSControl = RTSControlFlows.Enable
            SerialPort.InputLen = 0
            SerialPort.DetailedSettings.DiscardNulls = False
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0

            ' iVKKInit(9) is the status word returned to the caller. It is 0 here and becomes 1007
            ' when Open returns True or when any step throws.
            iVKKInit(9) = 0

            If SerialPort.Open() Then
                iVKKInit(9) = 1007
            End If

            ' Marks every aVDF slot free. This drops blocks registered before a re-init and gives
            ' NewAuftrag and GetPVAuftrag their -1 end marker.
            For t As Integer = 0 To UBound(aVDF)
                aVDF(t).GR = -1
                aVDF(t).PV = -1
            Next

        Catch
            iVKKInit(9) = 1007
        End Try
    End Sub

    Dim Aufrufe As Integer
    Dim Beschaeftigt As Boolean
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        Dim BytCount As Short
        ' Callbacks run inside GoForGold, so a job requested from a callback finds this flag still
        ' True and returns at once without doing anything.
        Static AuftragAktiv As Boolean

        If AuftragAktiv = True Then
            Exit Sub
        End If
        AuftragAktiv = True

        ' VB compares a Nothing string as equal to "", so the first job passes even before
        ' Ergebnis is assigned.
        If Not Timer1.Enabled And Ergebnis = "" Then

            m_AuftragNR = AuftragNR

            ' Fixed iVKKDat layout: 1 job type, 13 GR, 14 PV, 15 VarTyp, 22 station, 23
            ' Datenbereich, 24 Offset, 25 Anzahl. Index 29 is read below, so the array needs at
            ' least 30 elements.
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)


            ' Nothing is replaced by "" so that GoForGold's GlobalName.ToLower cannot throw.
            If sServerName Is Nothing Then
                sServerName = ""
            End If
            If sTopicName Is Nothing Then
                sTopicName = ""
            End If
            If sGlobalName Is Nothing Then
                sGlobalName = ""
            End If
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.Auftragstyp = iVKKDat(1)


            Select Case gAuftrag.Auftragstyp
                Case 2 'Read Tlgramm
                    ' A read only needs the caller's header copied back; the reply values fill
                    ' index 30 on.
                    For BytCount = 0 To 29 'Nur Telegramm wird zurückgegeben
                        MyArray(BytCount) = iVKKDat(BytCount)
                    Next
                Case 3 'Write Tlg
                    Dim start As Integer = 0
                    ' A write also copies the values to send from index 30 on, bounded by
                    ' whichever of the two arrays is shorter.
                    For BytCount = start To Math.Min(UBound(iVKKDat), UBound(MyArray))
                        MyArray(BytCount) = iVKKDat(BytCount)
                    Next
            End Select

            ' The job's own debug bit overrides the one set in DRANETRA_INIT.
            If (iVKKDat(29) And &H1) <> 0 Then DebugMode = True Else DebugMode = False
            ' Runs synchronously, so the callback has been made before this method returns.
            GoForGold()
        End If
        AuftragAktiv = False
    End Sub

    ''' <summary>
    ''' Closes the port if it is open; any exception from Close is ignored.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
            If SerialPort.IsOpen Then
                SerialPort.Close()
            End If
        Catch

        End Try
    End Sub

    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Builds, sends and retries one telegram for gAuftrag, then parses the reply into MyArray and
    ''' reports through the callback. It does not return until a reply is accepted, a reply is
    ''' rejected, all retries time out or an exception is caught.
    ''' </summary>
    Public Sub GoForGold()
        Dim dc As String
        Dim MyStr As String 'Read/Write String
        Dim MyStrAdding As String 'Adding String
        Dim BytCount As Integer ' For, Next Zähler
        Dim StartTime As Integer
        Dim Kennung As Integer
        Dim Timeout As Integer
        Dim TimeoutV As Boolean
        Dim strStation As String
        Dim PVTemp As Integer
        Dim Offsettem As Integer
        Dim TempErr As Short
        Dim TempStrAdd As String
        Dim strVStat As String
        Dim n As Integer
        Dim vAnzahl As Integer
        Dim Versuch As Integer
        Dim t As Short

        Aufrufe = Aufrufe + 1

        Timer1.Enabled = False
        ' Second guard, because GoForGold is Public and can be called apart from DRANETRA_Auftrag.
        ' Every exit path must clear Beschaeftigt, or all later jobs are ignored.
        If Beschaeftigt = True Then Exit Sub
        Beschaeftigt = True

        Dim TempByteArr(1024) As Byte
        Dim byTemp1 As Byte
        Dim byTemp2 As Byte
        Dim byTemp3 As Byte
        Dim byTemp4 As Byte


        Dim iTemp As Integer

        ' For example, station 10 gives "0A" and station 300 gives "2C", since only the last two
        ' hex digits are kept.
        strStation = Right("00" & Hex(gAuftrag.Station), 2)

        Try
            Select Case gAuftrag.GlobalName.ToLower
                ' Answered locally without any telegram: type 2 returns the stored word in
                ' MyArray(30), and any other type clears it.
                Case "lasterror"
                    If gAuftrag.Auftragstyp = 2 Then
                        MyArray(30) = iLastError(gAuftrag.Station)
                    Else
                        iLastError(gAuftrag.Station) = 0
                    End If
                    MyArray(25) = gAuftrag.Anzahl
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    Beschaeftigt = False
                    Exit Sub
                Case "status"
                    ' Status and version requests send the body "0*". Their reply is parsed below
                    ' as raw byte pairs, not as hex text.
                    MyStr = "0" & "*"
                Case "version"
                    MyStr = "0" & "*"
                Case Else
                    If gAuftrag.Auftragstyp = 2 Then
                        ' Read body: "1", then the offset as two hex digits, then a length code,
                        ' then an area code. For example, Offset 16, VarTyp 0, Anzahl 4 and
                        ' Datenbereich 3 give "1" "10" "07" "20" = "1100720".
                        MyStr = "1" & Right("00" & Hex(gAuftrag.Offset), 2)

                        If gAuftrag.Datenbereich = 0 Then
                            ' Area 0 uses the fixed code "0107" and records GR/PV/Offset/Anzahl,
                            ' so that a later write to a PV in this block can find its offset.
                            MyStr = MyStr & "0107"
                            NewAuftrag(gAuftrag.GR, gAuftrag.PV, gAuftrag.Offset, gAuftrag.Anzahl)
                        Else
                            ' Length code: for VarTyp 0 or 6 it is Anzahl * 2 - 1, so Anzahl 4
                            ' gives "07". Any VarTyp not listed appends nothing.
                            Select Case gAuftrag.VarTyp
                                Case 0, 6
                                    MyStr = MyStr & Right("0" & Hex(gAuftrag.Anzahl * 2 - 1), 2)
                                Case 1, 2, 3, 7
                                    MyStr = MyStr & "01"
                                Case 4, 5
                                    MyStr = MyStr & "03"
                            End Select

                            ' Area code: the last hex digit of Datenbereich - 1, followed by "0".
                            ' For example, Datenbereich 3 gives "20".
                            MyStr = MyStr & Right(Hex(gAuftrag.Datenbereich - 1), 1) & "0"
                        End If
                    End If

                    If gAuftrag.Auftragstyp = 3 Then
                        If gAuftrag.Datenbereich = 0 Then
                            PVTemp = gAuftrag.PV
                            ' The PV is written relative to the registered block. For example,
                            ' with a block starting at PV 100 and Offset 5, writing PV 103 gives
                            ' "2" "05" "01" "30".
                            If GetPVAuftrag(gAuftrag.GR, PVTemp, Offsettem) Then
                                iTemp = (gAuftrag.PV - PVTemp)

                                MyStr = "2" & Right("00" & Hex(Offsettem), 2)

                                MyStr = MyStr & "01"

                                MyStr = MyStr & Right(Hex(iTemp), 1) & "0"
                            Else
                                ' Caught below and reported with code 10009, so a write to area 0
                                ' only works after a read has registered the block.
                                Throw New InvalidOperationException("GR/PV block not registered by a read")
                            End If
                        Else

                            MyStr = "2" & Right("00" & Hex(gAuftrag.Offset), 2)

                            Select Case gAuftrag.VarTyp
                                Case 0, 6
                                    MyStr = MyStr & Right("0" & Hex(gAuftrag.Anzahl * 2 - 1), 2)
                                Case 1, 2, 3, 7
                                    MyStr = MyStr & "01"
                                Case 4, 5
                                    MyStr = MyStr & "03"
                            End Select


                            MyStr = MyStr & Right(Hex(gAuftrag.Datenbereich - 1), 1) & "0"
                        End If
                        ' Each value is sent as four hex digits, e.g. 10 as "000A" and -1 as
                        ' "FFFF".
                        For BytCount = 0 To gAuftrag.Anzahl - 1
                            MyStr = MyStr & Right("0000" & Hex(MyArray(30 + BytCount)), 4)
                        Next
                    End If
            End Select

            ' Frame: STX, station, body, checksum, CR. For example, station 1 with body "0*" sums
            ' the characters of "010*" to 187, giving checksum "45" and the frame STX "010*45" CR.
            MyStr = strStation & MyStr
            MyStrAdding = Checksum(MyStr)
            MyStr = Chr(2) & MyStr & MyStrAdding & Chr(13)
            If Not SerialPort.IsOpen Then
                SerialPort.Open()
            End If
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "->" & MyStr, -2, MyArray)
            End If
            ' One pass per send. The buffer is emptied before each send, so bytes left over from
            ' an earlier attempt cannot match the reply.
            Do
                bAnzahl = 0
                LeereBuffer()

                Seriell_Output(MyStr)

                ' The timeout counts changes of the clock's seconds value, checking about every
                ' millisecond. A write gives up after three changes (2 to 3 s) and any other job
                ' after four (3 to 4 s).
                StartTime = Second(Now)
                Timeout = 0
                If gAuftrag.Auftragstyp = 3 Then
                    Kennung = 2
                Else
                    Kennung = 3
                End If
                TimeoutV = False
                Do Until TimeoutV = True
                    Sleep(1)
                    If StartTime <> Second(Now) Then
                        Timeout = Timeout + 1
                        StartTime = Second(Now)
                        If Timeout > Kennung Then
                            TimeoutV = True
                        End If
                    End If
                    DatenEmpfangen()
                    ' A reply is accepted only as a whole: LF, the two station characters, a
                    ' status byte, data, two checksum characters and a final byte 3. While it is
                    ' incomplete, polling simply continues.
                    If bAnzahl > 3 Then
                        If bBuffer(0) = 10 Then

                            If Chr(bBuffer(1)) = Left(strStation, 1) And Chr(bBuffer(2)) = Right(strStation, 1) And bBuffer(bAnzahl - 1) = 3 Then
                                ' Status "0" means success. Any other status character is reported
                                ' as a remote error with code 10000, and no retry is made.
                                If bBuffer(3) = 48 Then
                                    strVStat = ""
                                    If DebugMode Then
                                        strVStat = "<- "
                                        For t = 1 To bAnzahl
                                            strVStat = strVStat & Chr(bBuffer(t - 1))
                                        Next
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, strVStat, -2, MyArray)
                                    End If

                                    ' telegramm without checksumm and \r
                                    strVStat = ""
                                    ' The checksum covers the station characters, the status and
                                    ' the data: bytes 1 to bAnzahl - 4.
                                    For n = 1 To bAnzahl - 4
                                        strVStat = strVStat & Chr(bBuffer(n))
                                    Next
                                    MyStrAdding = Chr(bBuffer(bAnzahl - 3)) & Chr(bBuffer(bAnzahl - 2))
                                    If MyStrAdding = Checksum(strVStat) Then
                                        If gAuftrag.Auftragstyp = 3 Then
                                            ' A rejected write is only reported. The job still
                                            ' falls through to DRANETRA_AuftragFertig below.
                                            If (Chr(bBuffer(4)) & Chr(bBuffer(5))) = "70" Then
                                            Else
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write Rejected from Remote", -2, MyArray)
                                            End If
                                        Else

                                            vAnzahl = 0
                                            Select Case gAuftrag.GlobalName.ToLower
                                                Case "status", "version"
                                                    ' Each pair of bytes is one big-endian value, so
                                                    ' bytes 1 and 2 give 258.
                                                    For n = 4 To bAnzahl - 4 Step 2
                                                        If vAnzahl > gAuftrag.Anzahl Then Exit For
                                                        If 30 + vAnzahl > UBound(MyArray) Then Exit For
                                                        byTemp1 = bBuffer(n)
                                                        byTemp2 = bBuffer(n + 1)
                                                        MyArray(30 + vAnzahl) = B2I(byTemp1, byTemp2)
                                                        vAnzahl = vAnzahl + 1
                                                    Next n
                                                Case Else
                                                    ' Each value is four ASCII hex characters, so "00FF"
                                                    ' gives 255.
                                                    For n = 4 To bAnzahl - 4 Step 4
                                                        If vAnzahl > gAuftrag.Anzahl Then Exit For
                                                        If 30 + vAnzahl > UBound(MyArray) Then Exit For
                                                        byTemp1 = bBuffer(n)
                                                        byTemp2 = bBuffer(n + 1)
                                                        byTemp3 = bBuffer(n + 2)
                                                        byTemp4 = bBuffer(n + 3)
                                                        MyArray(30 + vAnzahl) = Val("&H" & Chr(byTemp1) & Chr(byTemp2) & Chr(byTemp3) & Chr(byTemp4))
                                                        vAnzahl = vAnzahl + 1
                                                    Next n
                                            End Select

                                        End If

                                        ' Echoes the job's count, GR and PV into the fixed header
                                        ' slots before handing MyArray back.
                                        MyArray(25) = gAuftrag.Anzahl
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                        Ergebnis = ""

                                        Beschaeftigt = False
                                        Exit Sub
                                    Else
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Checksumm-Err =", 10000, MyArray)
                                        Beschaeftigt = False
                                        Exit Sub
                                    End If
                                Else
                                    ' The full reply text is also sent to the callback, but only
                                    ' in debug mode.
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Remote-Err=" & Chr(bBuffer(3)), 10000, MyArray)

                                    For t = 1 To bAnzahl
                                        dc = dc & Chr(bBuffer(t - 1))
                                    Next
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, dc, -2, MyArray)
                                    End If
                                    Beschaeftigt = False
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If


                Loop
                ' Versuch starts at 0, so a job is sent Fehlertoleranz + 1 times; Fehlertoleranz 1
                ' gives two sends.
                If Versuch >= Fehlertoleranz Then Exit Do
                Versuch = Versuch + 1
            Loop
            ' Every attempt timed out; this is reported with code 10005.
            Beschaeftigt = False
            Ergebnis = ""
            TempErr = 5
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TempStrAdd, 10000 + TempErr, MyArray)
        Catch ex As Exception
            ' Ergebnis is cleared again right away so DRANETRA_Auftrag accepts the next job after an
            ' exception.
            Ergebnis = ex.Message
            Beschaeftigt = False
            Ergebnis = ""
            TempErr = 9
            ' Any exception, including a bad station index or an unregistered write block, is
            ' reported with code 10009.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + TempErr, MyArray)
        End Try


    End Sub
    ''' <summary>
    ''' Reads Byte1 as the high byte and Byte2 as the low byte. On a little-endian machine the swap
    ''' makes BitConverter return the big-endian value, e.g. (1, 2) gives 258.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim iWert As Short
        Dim yBuffer(2) As Byte

        yBuffer(0) = Byte2
        yBuffer(1) = Byte1
        iWert = System.BitConverter.ToInt16(yBuffer, 0)

        Return iWert
    End Function
    ''' <summary>
    ''' The reverse of B2I's byte order as BitConverter returns it: on a little-endian machine
    ''' bWert1 gets the low byte and bWert2 the high byte.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

        Dim yBuffer(2) As Byte

        yBuffer = System.BitConverter.GetBytes(iWert)

        bWert1 = yBuffer(0)
        bWert2 = yBuffer(1)

    End Sub
    ''' <summary>
    ''' Scans up to the first free slot and returns if the same GR and PV are already stored;
    ''' otherwise it fills that free slot. When no slot below 1024 is free, the block is not stored.
    ''' </summary>
    Public Sub NewAuftrag(ByVal GR As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer)
        Dim GRcounter As Integer
        For GRcounter = 0 To 1024
            If aVDF(GRcounter).GR = -1 Then Exit For
            If aVDF(GRcounter).GR = GR And aVDF(GRcounter).PV = PV Then Exit Sub
        Next
        If GRcounter < 1024 Then
            aVDF(GRcounter).GR = GR
            aVDF(GRcounter).PV = PV
            aVDF(GRcounter).Offset = Offset
            aVDF(GRcounter).Anzahl = Anzahl
        End If
    End Sub
    ''' <summary>
    ''' Finds the first block with this GR whose range PV to PV + Anzahl, both ends included, holds
    ''' PV. It then rewrites PV to the block's start and sets Offset. For example, a block at PV 100
    ''' with Anzahl 4 matches PV 100 to 104. It returns False when the scan reaches a free slot
    ''' first.
    ''' </summary>
    Public Function GetPVAuftrag(ByVal GR As Integer, ByRef PV As Integer, ByRef Offset As Integer) As Boolean
        Dim GRcounter As Integer
        For GRcounter = 0 To 1024
            If aVDF(GRcounter).GR = GR Then

                If PV >= aVDF(GRcounter).PV And PV <= aVDF(GRcounter).PV + aVDF(GRcounter).Anzahl Then
                    Offset = aVDF(GRcounter).Offset
                    PV = aVDF(GRcounter).PV
                    GetPVAuftrag = True
                    Exit Function
                End If
            End If
            If aVDF(GRcounter).GR = -1 Then Exit For

        Next
    End Function

    ''' <summary>
    ''' Adds the character codes and returns the two's complement of the low byte as two hex digits,
    ''' so that the characters plus the checksum total a multiple of 256.
    ''' </summary>
    Public Function Checksum(ByVal Instring As String) As String
        On Error Resume Next
        Dim lChecksum As Long
        Dim BytCount As Integer
        Dim hlp As Integer
        lChecksum = 0

        For BytCount = 1 To Len(Instring)
            lChecksum = lChecksum + Asc(Mid(Instring, BytCount, 1))
        Next BytCount
        ' A low byte of 0 gives 256, whose hex "100" is cut to "00" by Right.
        hlp = 256 - (lChecksum And 255)
        Checksum = Right("00" & Hex(hlp), 2)
    End Function
    ''' <summary>
    ''' Pads to at least two hex digits, e.g. 10 gives "0A". Values above 255 give more digits and
    ''' are not cut.
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String
        On Error Resume Next
        Dim ReturnString As String
        ReturnString = Hex(b)
        If Len(ReturnString) < 2 Then ReturnString = "0" & ReturnString

        ByteToHex = ReturnString
    End Function
    Public Sub DatenEmpfangen()

        'Buffer nummer 1


        Dim inbuf As Byte
        Dim InBufCount As Integer
        Dim BytCount As Integer
        ' Exit Sub inside SyncLock still releases the lock.
        SyncLock EmpfangLock
        If Not SerialPort.IsOpen Then Exit Sub

        InBufCount = SerialPort.InBufferCount
        Dim TempInBuf() As Byte
        ReDim TempInBuf(0 To InBufCount - 1)
        ' The array returned by Input replaces the one just allocated, so its length, not
        ' InBufCount, decides how many bytes are copied.
        TempInBuf = SerialPort.Input

        If TempInBuf.Length > 0 Then
            If TempInBuf.Length > 1 Then
                bAnzahl = bAnzahl
            End If
            ' Only as many bytes as fit are copied; the rest are dropped. For example, with
            ' bAnzahl 1020 and 10 new bytes, 5 are kept.
            Dim Platz As Integer = Math.Max(Math.Min(TempInBuf.Length, bBuffer.Length - bAnzahl), 0)
            For BytCount = 0 To Platz - 1
                Try
                    inbuf = TempInBuf(BytCount)
                    bBuffer(bAnzahl + BytCount) = inbuf
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Next
            bAnzahl = bAnzahl + Platz
        End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Sends each character's code as one byte, which is enough for the ASCII frames GoForGold
    ''' builds. If the port is closed nothing is sent, and the caller then runs into its timeout.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)
        Dim klammer1 As Integer
        If Not SerialPort.IsOpen Then
            MsgBox("port not open")
            Exit Sub
        End If
        Dim buffer() As Byte
        ReDim buffer(0 To Len(Instring) - 1)
        For klammer1 = 1 To Len(Instring)
            buffer(klammer1 - 1) = Asc(Mid(Instring, klammer1, 1))
        Next klammer1
        SerialPort.Output = buffer

    End Sub
    ''' <summary>
    ''' Appends arriving bytes under the same lock as the polling loop in GoForGold.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived

        DatenEmpfangen()

    End Sub
    ''' <summary>
    ''' Port errors reach the host only in debug mode, with code 0. The 50 ms pause holds the thread
    ''' that raised the event.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        End If
        Sleep(50)
    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears the first 1024 of bBuffer's 1025 bytes; bAnzahl decides which bytes are valid.
    ''' </summary>
    Public Sub LeereBuffer()
        Array.Clear(bBuffer, 0, 1024)
    End Sub
End Class
