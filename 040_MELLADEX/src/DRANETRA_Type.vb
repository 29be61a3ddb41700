' Drives one channel of a text protocol, either over a TCP connection per station or over a serial
' port, and turns host jobs into STX/ETX-framed commands whose replies go back to the host.
' DRANETRA_INIT picks the mode and opens the port. Each DRANETRA_Auftrag call copies its
' parameters into gAuftrag and MyArray, answers counter names itself and otherwise runs GoForGold,
' which connects, sends and spins until Fertig is set or its timeout expires. Received bytes
' collect in bBuffer/bAnzahl through GetTCPBuffer or GetBuffer, called both on the job thread and
' on the polling thread that the first job starts. Analysiere_Buffer then turns ACK, NAK and
' framed replies into results, matching data frames against jobs registered in lAuftrag. Results
' and errors go out through the HostCallBack object, which must be set before the first call;
' DRANETRA_Beenden signals the polling and status threads to stop and closes the sockets and the
' port.
Imports System.IO.Ports
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
#Region "Eventverwaltung"
    ''' <summary>
    ''' Completion flag of the request in flight. GoForGold clears it right before sending and loops
    ''' until it turns True. Analysiere_Buffer sets it on an ACK or NAK byte, on a consumed reply
    ''' frame or when a scan runs too long, and GoForGold's own timeout sets it too. Because it is a
    ''' plain shared field, a reply parsed on the polling thread ends the wait on the job thread.
    ''' </summary>
    Private Fertig As Boolean = False
    ''' <summary>
    ''' True while a job runs; DRANETRA_Auftrag rejects overlapping calls while it is set.
    ''' </summary>
    Private BinNochDran As Boolean
    ''' <summary>
    ''' Host callback assigned through HostCallBack. Reports and most Catch blocks in this class
    ''' call it without a null check, so it has to be assigned before DRANETRA_INIT or any job.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
#End Region
    ''' <summary>
    ''' Set by a COUNTER write of 999; while it is set, COUNTER reads return m_Kcounter without
    ''' incrementing it. Any other COUNTER write clears it.
    ''' </summary>
    Private CounterOff As Boolean = False
    ''' <summary>
    ''' Error count raised by ConnectionError each time it finds pStatus False, capped at 30000; the
    ''' ERRORCOUNTER name reads it back or overwrites it.
    ''' </summary>
    Private p_errorcounter As Int32
    Private FlagErrorStatusAktiv As Boolean
    ''' <summary>
    ''' Counts ACK bytes seen by Analysiere_Buffer while jCounterOff is False. JOBCOUNTER reads
    ''' report it and reset it to 0 once it exceeds 30000; JOBCOUNTER writes set it. It starts at
    ''' -1, so the first ACK brings it to 0.
    ''' </summary>
    Private m_Acounter As Int32 = -1
    ''' <summary>
    ''' Counter shared by CHANNELCOUNTER and COUNTER. Reads add one unless the matching off flag is
    ''' set and wrap to 0 above 30000; writes store the value. Starting at -1 makes the first read
    ''' report 0.
    ''' </summary>
    Private m_Kcounter As Int32 = -1
    ''' <summary>
    ''' Freezes m_Acounter after a JOBCOUNTER write of 999; any other JOBCOUNTER write clears it.
    ''' </summary>
    Private jCounterOff As Boolean = False
    ''' <summary>
    ''' Freezes m_Kcounter for CHANNELCOUNTER reads after a CHANNELCOUNTER write of 999. COUNTER
    ''' uses CounterOff instead, so each name can freeze the shared counter on its own.
    ''' </summary>
    Private cCounterOff As Boolean = False
    Public FehlerStation(256) As FehlerStationType
    ''' <summary>
    ''' True once the device has answered with an ACK, a NAK, an error frame, a version reply or a
    ''' decoded event. The STATUS job and connection failures set it False, and ConnectionError
    ''' turns False into a reported link failure with value 0.
    ''' </summary>
    Private pStatus As Boolean = False          ' Status vom Host
    ''' <summary>
    ''' Keeps at most one Thread_ConnectionError probe running. The STATUS job sets it before
    ''' starting the thread, and the thread clears it when it is done.
    ''' </summary>
    Private Event_Status_Enabled As Boolean = False
    ''' <summary>
    ''' GR and PV of the last STATUS job, used as the target of link-state reports from
    ''' ConnectionError and of version replies. Both stay -1 until a STATUS job runs, and
    ''' Analysiere_Buffer reports a version reply only once both are set.
    ''' </summary>
    Private StatusGR As Int32 = -1, Statuspv As Int32 = -1
    ''' <summary>
    ''' Thread running Thread_ConnectionError for the current STATUS probe; a new one is created for
    ''' each probe.
    ''' </summary>
    Private Event_Status As Thread

    ' Speicher der die Auftraege enthaelt
    Private MyArray(300) As Int16
    ' Wird zum Senden und Empfangen des Auftrags uebergeben
    Private m_AuftragNR As Int16

    Private Const Version As String = "LUXMATE BMS 1.2.38"
    ''' <summary>
    ''' Channel number passed back in every callback, set by DRANETRA_INIT.
    ''' </summary>
    Private m_KanalNR As Int16

    ''' <summary>
    ''' One job's parameters, filled by DRANETRA_Auftrag from iVKKDat: Auftragstyp (1), GR (13), PV (14),
    ''' VarTyp (15), Station (22), Datenbereich (23), Offset (24), Anzahl (25), Wert (30).
    ''' Auftragstyp 2 reads and 3 writes.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Int16
        Public PV As Int16
        Public Offset As Int16
        Public Anzahl As Int16
        Public VarTyp As Int16
        ''' <summary>
        ''' CheckGlobalName registers a job only when this is 0–2, 5 or 7. The STATUS job maps it to
        ''' the probe wait: 0 gives 0.5 s, 1 gives 1 s, 2 gives 5 s and anything else 10 s.
        ''' </summary>
        Public AuffrischModus As Int16
        Public Datenbereich As Int16
        Public Station As Int16
        Public VarZeit As Int16
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public SendeString As String
        Public Auftragstyp As Int16
        ''' <summary>
        ''' Last received content for this entry. For RECEIVE it holds the whole buffer as text and
        ''' is compared on each parse, so unchanged data is not reported twice.
        ''' </summary>
        Public Inhalt As String
        ''' <summary>
        ''' Job value from iVKKDat(30). GoForGold compares a plain write of 0 against the stored
        ''' entry's Wert: if the registered job had 1, the write is answered without sending.
        ''' </summary>
        Public Wert As Int32
    End Structure

    Public Structure FehlerStationType
        Public Status As Int32
        Public Anzahl As Int32
        Public fGR As Int32
        Public fPV As Int32
        Public fAnz As Int32
    End Structure

    ''' <summary>
    ''' Per-station TCP state kept in SK. Status 0 means a fresh TcpClient must be made, 1 means
    ''' created but not connected, and 2 means connected; sends and reads act only on 2.
    ''' </summary>
    Public Structure Socket_struct
        Public SK As TcpClient
        Public Status As Int16
        ''' <summary>
        ''' Target IP address. It is assigned only while empty, so the first address computed for a
        ''' station sticks for the life of this instance.
        ''' </summary>
        Public Adresse As String
    End Structure

    ''' <summary>
    ''' Stream of the station's socket. It is fetched again from SK(Station) before every send and
    ''' read, so it always follows the current job's station.
    ''' </summary>
    Private stream As NetworkStream
    ''' <summary>
    ''' Indexed by gAuftrag.Station, so station numbers must lie in 0–256.
    ''' </summary>
    Dim SK(256) As Socket_struct
    Public WithEvents SerialPort As New SerialPort
    ''' <summary>
    ''' Receive accumulator shared by both threads. GetTCPBuffer and GetBuffer append at bAnzahl and
    ''' drop bytes that don't fit. Analysiere_Buffer zeroes the bytes it consumes and then either
    ''' clears the array or packs the remaining nonzero bytes to the front.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public TCPBuffer(1024) As Byte
    Public SERBuffer(1024) As Byte
    Public TCPbAnzahl As Int32
    Public SerbAnzahl As Int32

    Public ReturnbytesTCP As Int32 = 0
    Public bAnzahl As Int32     ' Anzahl Zeichen im Empfangsbuffer

    ''' <summary>
    ''' True for TCP mode and False for serial. DRANETRA_INIT sets it from iVKKInit(7), and every
    ''' send and read checks it to pick the transport.
    ''' </summary>
    Private m_Modus As Boolean = False
    Private SK_Status(255) As Int16


    Public WithEvents Timer1 As New System.Windows.Forms.Timer


    Dim z1 As Int32
    Dim Ergebnis As String

    ''' <summary>
    ''' Holds iVKKInit(4) + 1. In GoForGold it sets both the length of one attempt (3 +
    ''' Fehlertoleranz second ticks) and the number of attempts made before a timeout is reported.
    ''' </summary>
    Dim Fehlertoleranz As Int32

    Dim gsServerName As String              ' aktuell bearbeiteter Server
    Dim gsTopicName As String               ' aktuell bearbeiteter Topic
    Dim gsGlobalName As String              ' aktuell bearbeiteter GlobalName

    ''' <summary>
    ''' Jobs registered by CheckGlobalName, keyed by GlobalName exactly as given (the default
    ''' Hashtable key comparison is case-sensitive), each holding a copy of its job. The first
    ''' registration of a name wins. Analysiere_Buffer builds candidate keys from incoming frames
    ''' and uses the stored GR, PV, Anzahl and VarTyp to report them. A name is therefore answered
    ''' only if the device's reply text can be turned back into it.
    ''' </summary>
    Private lAuftrag As New Hashtable

    ''' <summary>
    ''' Job being processed. Besides the request fields, its Station selects the socket used by
    ''' every send, read and reconnect, even when those run on the polling or status thread.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure       ' aktueller Auftrag
    Dim RefNR As Int16
    Dim GlbAnzahl As Int16
    Dim DebugMode As Boolean
    Dim AnzahlErwarte As Int16
    Dim EVENT_THREAD As Thread
    ''' <summary>
    ''' Stop flag for the polling loop and the status probe. DRANETRA_Beenden sets it, and
    ''' DRANETRA_Auftrag clears it when it starts the polling thread.
    ''' </summary>
    Dim EVENT_THREAD_beenden As Boolean = False
    ' Protokollvariablen
    Const STX As Byte = &H2
    ''' <summary>
    ''' Commands and data replies travel as STX, text, ETX. The device acknowledges with the single
    ''' bytes ACK or NAK, which Analysiere_Buffer picks out anywhere in the buffer.
    ''' </summary>
    Const ETX As Byte = &H3
    Const EOT As Byte = &H4
    Const ENQ As Byte = &H5
    Const ACK As Byte = &H6
    Const NAK As Byte = &H15

    ''' <summary>
    ''' Re-entry flags for Analysiere_Buffer, GetTCPBuffer and GetBuffer. Each is tested and set
    ''' inside SyncLock on Analysiere_Buffer_Lock, so when the polling thread and the job thread
    ''' collide, the second caller returns at once and leaves the bytes for the next pass. All three
    ''' flags share this one lock object.
    ''' </summary>
    Private Analysiere_Buffer_Verriegelung As Boolean
    Private ReadOnly Analysiere_Buffer_Lock As New Object
    Private GetTCPBuffer_Verriegelung As Boolean
    Private GetSeriellBuffer_Verriegelung As Boolean
    ''' <summary>
    ''' Number of 10 ms sleeps Thread_ConnectionError waits before judging the link. The STATUS job
    ''' sets 50, 100, 500 or 1000, which is 0.5, 1, 5 or 10 s.
    ''' </summary>
    Dim Threadconnection_Waittime As Int32


    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version

        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Prepares the channel and returns a result code in iVKKInit(9). The code is 0 for success,
    ''' 1000 for a port number outside 1–99, 10012 for an unsupported baud code (which also clears
    ''' iVKKInit(0)), and 1007 when the port could not be opened. In TCP mode nothing is opened
    ''' here; GoForGold connects to each station on demand.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try

            m_KanalNR = KanalNR

            If (iVKKInit(19) And &H1) Then
                DebugMode = True
            End If
            ' Example: iVKKInit(4) = 2 gives 3, so GoForGold tries three times with 6 second ticks
            ' per attempt.
            Fehlertoleranz = iVKKInit(4) + 1


            ' TCP mode reports success immediately; the port number and the baud code are not read
            ' in this mode.
            If iVKKInit(7) = 1 Then ' Modus auf TCP/IP
                m_Modus = True
                iVKKInit(9) = 0

            Else

                m_Modus = False
                ' Example: iVKKInit(1) = 3 opens COM3.
                If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                    iVKKInit(9) = 1000 ' ungueltiger Fehlercode
                    Exit Sub
                End If

                SerialPort.PortName = "COM" & iVKKInit(1).ToString
                ' A repeated INIT reuses the same SerialPort object, so an open port is closed and
                ' given 500 ms before its settings change.
                If SerialPort.IsOpen = True Then SerialPort.Close()
                Sleep(500)
                ' The baud code is the rate divided by ten, so 960 selects 9600 and 11520 selects
                ' 115200. Any other code leaves the port unopened.
                Select Case iVKKInit(5)
                    Case 11
                        SerialPort.BaudRate = 110
                    Case 30
                        SerialPort.BaudRate = 300
                    Case 60
                        SerialPort.BaudRate = 600
                    Case 120
                        SerialPort.BaudRate = 1200
                    Case 240
                        SerialPort.BaudRate = 2400
                    Case 960
                        SerialPort.BaudRate = 9600
                    Case 1440
                        SerialPort.BaudRate = 14400
                    Case 1920
                        SerialPort.BaudRate = 19200
                    Case 3840
                        SerialPort.BaudRate = 38400
                    Case 5760
                        SerialPort.BaudRate = 57600
                    Case 11520
                        SerialPort.BaudRate = 115200
                    Case Else
                        iVKKInit(0) = 0 ' setze Kanal deaktiviert,
                        iVKKInit(9) = 10012 ' ungueltige Baudrate, Kanal nicht freigegeben
                        Exit Sub
                End Select

                ' Framing is fixed at 7 data bits, even parity, one stop bit and no handshake;
                ' only the port and the rate can be configured.
                SerialPort.Parity = Parity.Even
                SerialPort.DataBits = 7
                SerialPort.StopBits = StopBits.One
                SerialPort.Handshake = Handshake.None
                SerialPort.WriteBufferSize = 640
                SerialPort.ReadBufferSize = 640
                SerialPort.DiscardNull = False

                ' Preset so the code stays 1007 when Open throws; the Catch only adds a report.
                iVKKInit(9) = 1007 ' Schnittstelle nicht vorhanden
                SerialPort.Open()
                If Not SerialPort.IsOpen Then
                    iVKKInit(9) = 1007 ' Schnittstelle nicht vorhanden
                Else
                    iVKKInit(9) = 0
                    ' RTS and DTR are raised only after a successful open.
                    SerialPort.RtsEnable = True
                    SerialPort.DtrEnable = True

                End If
            End If
        Catch ex As Exception
            ' Failures here are reported with code -2, the code this class uses for most log and
            ' error texts.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_INIT:" & ex.ToString, -2, MyArray)
            Dim s As String = ""
            s = ex.ToString
            s = s & " "
        End Try
    End Sub

    ''' <summary>
    ''' Body of the polling thread. After a 2 s start delay it reads input every 80 ms until
    ''' DRANETRA_Beenden sets EVENT_THREAD_beenden. Exceptions inside an iteration are swallowed so
    ''' polling continues.
    ''' </summary>
    Public Sub Event_Bearbeiten()
        Try
            Thread.Sleep(2000)
            Do While EVENT_THREAD_beenden = False
                Try
                    Thread.Sleep(80)

                    ' The mode is read again on every pass, so the loop follows whichever
                    ' transport m_Modus currently selects.
                    If m_Modus Then
                        ' TCP/IP Modus
                        GetTCPBuffer()
                    Else
                        ' Seriell Modus
                        GetBuffer()
                    End If

                    ' GetBuffer returns without parsing when no new serial bytes arrived, and
                    ' GetTCPBuffer parses only after a read. This call therefore handles bytes
                    ' left over from an earlier pass, such as a frame still waiting for its ETX.
                    If bAnzahl > 0 Then Analysiere_Buffer()
                Catch ex As Exception

                    Dim s As String

                    s = ex.ToString

                    s = s
                End Try
            Loop
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Event_bearbeiten:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for one host job. It rejects overlapping calls through BinNochDran, copies the
    ''' job into gAuftrag and MyArray, and starts the polling thread on first use. CHANNELCOUNTER
    ''' and JOBCOUNTER are answered locally; everything else goes to GoForGold, which blocks until
    ''' the device answers or times out. Results arrive through DRANETRA_AuftragFertig with
    ''' AuftragNR.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Dim i16 As Int16
        Static iSek As Int32
        Static iWarteCount As Int32
        Static bInUse As Boolean
        Try

            ' While a job is still marked busy, a new call sleeps 10 ms and is dropped without any
            ' report. iWarteCount rises once for each change of the clock's seconds value seen
            ' during such drops. At 10 the busy flag is taken as stale: "reaktiviert" is reported,
            ' the receive buffer is cleared and the job runs. The count is reset only here, so it
            ' builds up across separate busy periods.
            If BinNochDran Then
                If iSek <> DateAndTime.Second(DateAndTime.Now) Then
                    iSek = DateAndTime.Second(DateAndTime.Now)
                    iWarteCount += 1
                End If
                If iWarteCount < 10 Then
                    Sleep(10)
                    Exit Sub
                End If
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "reaktiviert", -2, MyArray)
                iWarteCount = 0
                LeereBuffer()
            End If
            BinNochDran = True

            ' Job number used by this job's reports, and by the event reports Analysiere_Buffer
            ' makes until the next job replaces it.
            m_AuftragNR = AuftragNR

            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            ' ServerName is trimmed because GoForGold parses it as a dotted IP address. A missing
            ' GlobalName becomes empty so the later ToUpper and Length calls work.
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            If IsNothing(sGlobalName) Then
                sGlobalName = ""
            End If
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.SendeString = ""
            gAuftrag.Wert = iVKKDat(30)

            gAuftrag.Auftragstyp = iVKKDat(1)

            ' MyArray is the block handed to every callback: index 1 holds the job type, 13 and 14
            ' hold GR and PV, 25 holds the number of values, and the values start at 30. Reads
            ' copy only indices 0–29, so MyArray(30) onward still holds whatever the previous
            ' report left. Writes copy all of iVKKDat, which must not be longer than 301 elements.
            ' Other job types copy nothing.
            Select Case gAuftrag.Auftragstyp
                Case 2 ' Lesen
                    For i16 = 0 To 29
                        MyArray(i16) = iVKKDat(i16)
                    Next
                Case 3 ' Schreiben
                    If sGlobalName = "" Then
                    End If
                    For i16 = 0 To UBound(iVKKDat)
                        MyArray(i16) = iVKKDat(i16)
                    Next
            End Select

            ' Bit 0 of iVKKDat(29) switches debug output per job and overrides the setting from
            ' DRANETRA_INIT.
            If (iVKKDat(29) And &H1) > 0 Then
                DebugMode = True
            Else

                DebugMode = False
            End If
            If bInUse Then
            Else
                bInUse = True
                If gAuftrag.ServerName = "127.0.0.1" Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Version & " -> Localhost", -2, MyArray)
                Else
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Version & " -> Threading active", -2, MyArray)
                    EVENT_THREAD_beenden = False
                    EVENT_THREAD = New Thread(AddressOf Event_Bearbeiten)
                    EVENT_THREAD.Start()
                End If
            End If

            Static iCount As Int32 = 0
            iCount += 1
            If iCount > 20000 Then iCount = 0

            ' CHANNELCOUNTER and JOBCOUNTER are answered here without touching the device; every
            ' other name, including the other pseudo-names, goes to GoForGold.
            Select Case gAuftrag.GlobalName.ToUpper
                Case "CHANNELCOUNTER"
                    ' Report shape shared by the counter answers: job type 2, one value in
                    ' MyArray(30), and GR and PV echoed.
                    MyArray(1) = 2
                    MyArray(25) = 1
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    If gAuftrag.Auftragstyp = 3 Then
                        ' Writes set the counter directly, and 999 also freezes it. Example: after
                        ' writing 5 the next read reports 6; after writing 999 every read reports
                        ' 999.
                        If MyArray(30) = 999 Then
                            cCounterOff = True
                        Else
                            cCounterOff = False
                        End If
                        m_Kcounter = MyArray(30)
                    Else
                        If cCounterOff = False Then
                            m_Kcounter += 1
                        End If
                        ' The counter wraps only on reads: from 30000 the next read reports 0.
                        If m_Kcounter > 30000 Then m_Kcounter = 0
                        MyArray(30) = m_Kcounter
                    End If
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    Sleep(1)
                Case "JOBCOUNTER"
                    MyArray(1) = 2
                    MyArray(25) = 1
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    ' JOBCOUNTER reads do not count themselves. m_Acounter advances on ACKs in
                    ' Analysiere_Buffer, so a read reports how many acknowledgements have arrived.
                    If gAuftrag.Auftragstyp = 3 Then
                        If MyArray(30) = 999 Then
                            jCounterOff = True
                        Else
                            jCounterOff = False
                        End If
                        m_Acounter = MyArray(30)
                    Else
                        If m_Acounter > 30000 Then m_Acounter = 0
                        MyArray(30) = m_Acounter
                    End If
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    Sleep(1)
                Case Else

                    GoForGold()
            End Select

            ' Cleared only after GoForGold returns. ConnectionError and the version reply in
            ' Analysiere_Buffer also clear it, which can let a waiting caller through earlier.
            BinNochDran = False
        Catch ex As Exception
            BinNochDran = False
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_Auftrag:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the channel. It raises the stop flag, waits 120 ms so the polling loop's 80 ms sleep
    ''' can end, then closes every station socket and the serial port. It does not wait for the
    ''' threads to finish and does not touch iVKKInit.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Dim i As Int32
        Try
            EVENT_THREAD_beenden = True
            Sleep(120)
            ' Covers all 257 entries of SK. Errors from one socket are swallowed so the others
            ' still close.
            For i = 0 To 256
                If IsNothing(SK(i).SK) = False Then
                    Try
                        SK(i).SK.Close()
                    Catch ex As Exception
                    End Try
                    Try
                        SK(i).SK = Nothing
                    Catch ex As Exception
                    End Try
                End If
            Next
            If SerialPort.IsOpen Then
                SerialPort.Close()
                Sleep(500)
            End If

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_Beenden:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Registers a job under its GlobalName the first time that name is seen, so Analysiere_Buffer
    ''' can look it up later. Empty names and AuffrischModus values outside 0–2, 5 and 7 are not
    ''' registered. The structure is stored by value, so later changes to gAuftrag leave the entry
    ''' unchanged.
    ''' </summary>
    Sub CheckGlobalName(ByVal gauftrag As Auftrag_Structure)
        Try
            If gauftrag.GlobalName.Length = 0 Then Exit Sub
            Select Case gauftrag.AuffrischModus
                Case 0 To 2, 5, 7
                Case Else
                    Exit Sub
            End Select
            Dim newlAuftrag = True

            If lAuftrag.Count > 0 Then
                If lAuftrag.ContainsKey(gauftrag.GlobalName) Then
                    newlAuftrag = False
                End If
            End If

            If newlAuftrag = True Then lAuftrag.Add(gauftrag.GlobalName, gauftrag)
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR CheckGlobalName:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored copy for GlobalName, or a default structure (GlobalName Nothing, numbers
    ''' 0) when the name is not registered.
    ''' </summary>
    Private Function GetAuftrag(ByVal GlobalName As String) As Auftrag_Structure
        Try
            Dim myAuftrag As New Auftrag_Structure
            If lAuftrag.Count > 0 Then
                If lAuftrag.ContainsKey(GlobalName) Then myAuftrag = CType(lAuftrag.Item(GlobalName), Auftrag_Structure)
            End If
            Return myAuftrag
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR GetAuftrag:" & ex.ToString, -2, MyArray)
        End Try
    End Function

    ''' <summary>
    ''' Carries out one job against the device. In TCP mode it first makes sure the station's socket
    ''' is connected. It then checks a series of pseudo-names (VarTyp 6 writes, empty or REFRESH,
    ''' COUNTER, STATUS, ERRORCOUNTER, FREE:, RECEIVE, RECEIVELENGTH) that are answered locally or
    ''' sent without waiting. Any other name becomes a framed read or write command, after which the
    ''' method loops until Analysiere_Buffer sets Fertig or the timeout logic gives up.
    ''' </summary>
    Public Sub GoForGold()
        Timer1.Enabled = False
        Dim s As String
        Dim i As Int32
        Dim iCounter As Int32
        Dim iZeit As Int32
        Dim iErrorCount As Int32 = 0
        Dim iSend As Int32
        Dim iFehler As Int16
        Dim ServerName As String
        Try

            ServerName = ""

            Dim port As Int32 = 6850
            Dim messagebuffer() As Byte = New [Byte](10240) {}
            If m_Modus Then

                Try
                    ' Status 0 means there is no usable socket, so any old client is closed and
                    ' replaced by a new one. NoDelay turns off Nagle buffering so the short frames
                    ' go out at once.
                    If SK(gAuftrag.Station).Status = 0 Then

                        If IsNothing(SK(gAuftrag.Station).SK) = False Then
                            Try
                                SK(gAuftrag.Station).SK.Close()
                            Catch ex As Exception
                            End Try
                            Try
                                SK(gAuftrag.Station).SK = Nothing
                            Catch ex As Exception

                            End Try
                        End If
                        SK(gAuftrag.Station).SK = New TcpClient
                        SK(gAuftrag.Station).Status = 1
                        SK(gAuftrag.Station).SK.NoDelay = True

                    End If

                    If (SK(gAuftrag.Station).Status = 1) Then
                        If gAuftrag.Station = 0 Then
                            ' erster Host
                            ServerName = gAuftrag.ServerName
                        Else
                            Dim Position As Int16
                            Dim myL As String
                            Dim myR As String
                            Dim myS As Int16
                            ' Each InStr starts one character after the previous dot, so Position
                            ' ends on the third dot.
                            Position = CType(InStr(1, gAuftrag.ServerName, ".", CompareMethod.Binary), Int16)
                            If Position > 0 Then
                                Position = CType(InStr(Position + 1, gAuftrag.ServerName, ".", CompareMethod.Binary), Int16)
                                If Position > 0 Then
                                    Position = CType(InStr(Position + 1, gAuftrag.ServerName, ".", CompareMethod.Binary), Int16)
                                    If (Position > 0) Then
                                        myL = Left(gAuftrag.ServerName, Position)
                                        myR = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - Position)
                                        myS = CType(myR, Int32)
                                        ServerName = myL & (myS + gAuftrag.Station).ToString
                                    End If
                                End If
                            End If
                        End If

                        If SK(gAuftrag.Station).Adresse = "" Then
                            SK(gAuftrag.Station).Adresse = ServerName
                        End If
                        ' versuche Connect
                        Try
                            ' Connect blocks the job thread until it succeeds or fails. On success
                            ' the socket gets 1 s send and receive timeouts, except on Windows CE.
                            SK(gAuftrag.Station).SK.Connect(System.Net.IPAddress.Parse(SK(gAuftrag.Station).Adresse), 6850)
                            SK(gAuftrag.Station).Status = 2
                            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                                'pocket pc
                            Else
                                SK(gAuftrag.Station).SK.ReceiveTimeout = 1000
                                SK(gAuftrag.Station).SK.SendTimeout = 1000
                            End If
                            iFehler = 14
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & SK(gAuftrag.Station).Adresse, 0, MyArray)
                            End If

                        Catch ex As Exception
                            ' A failed connect reports only through ConnectionError, under job
                            ' number 0, and returns without DRANETRA_AuftragFertig for m_AuftragNR.
                            iFehler = 15
                            ' Status 0 makes the next job create a fresh client.
                            SK(gAuftrag.Station).Status = 0
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & ServerName, 10000 + iFehler, MyArray)
                            ' Status schreiben

                            pStatus = False
                            ' Error schreiben
                            ConnectionError()

                            Exit Sub
                        End Try

                    End If
                Catch ex As Exception

                    ' Any other failure here also marks the station for reconnection, but the
                    ' method carries on. The send below is then skipped because the station is not
                    ' in status 2, and the wait runs into the timeout.
                    pStatus = False
                    SK(gAuftrag.Station).Status = 0
                    ConnectionError()
                End Try
            Else
                ' SERIAL mode
                If SerialPort.IsOpen = False Then
                    ' In serial mode a closed port is reopened here. If Open throws, the method's
                    ' Catch reports code 10009 and calls ConnectionError.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "GFG open Port ", -2, MyArray)
                    SerialPort.Open()
                End If

            End If
            ' sonderfall manuelle Beeinflussung
            If (gAuftrag.VarTyp = 6) And (gAuftrag.Auftragstyp = 3) Then
                ' A VarTyp 6 write packs two characters into each value from MyArray(30) on, high
                ' byte first, and drops bytes up to 29. Example: value &H4142 gives AB. The frame
                ' is sent and the job is reported done at once; any ACK is handled later by the
                ' polling thread.
                Dim rr As String = ""

                Dim i16 As Int16
                Dim aa As Byte()

                For i = 0 To gAuftrag.Anzahl - 1
                    i16 = MyArray(30 + (i))
                    aa = BitConverter.GetBytes(i16)
                    If aa(1) > 29 Then rr = rr & Chr(aa(1))
                    If aa(0) > 29 Then rr = rr & Chr(aa(0))
                Next

                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Manuell W-> " & rr, -2, MyArray)
                End If
                gAuftrag.SendeString = rr
                ' Trim removes spaces at both ends before framing, while SendeString keeps the
                ' untrimmed text.
                rr = Chr(STX) & rr.Trim & Chr(ETX)

                If m_Modus Then
                    SendTCPString(rr)
                Else
                    SendSerial(rr)
                End If


                ' Reports job type 3 with the written count so the host sees the write as
                ' finished.
                MyArray(1) = 3
                MyArray(25) = gAuftrag.Anzahl
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""

                Exit Sub
            End If
            ' Test auf GlobalName leer oder Refresh
            If IsNothing(gAuftrag.GlobalName) Then gAuftrag.GlobalName = ""
            ' Empty names and REFRESH send nothing. They report no values and only drain input
            ' that has already arrived.
            If gAuftrag.GlobalName.Length = 0 Or gAuftrag.GlobalName.ToUpper = "REFRESH" Then
                MyArray(1) = 2
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If
                If bAnzahl > 0 Then Analysiere_Buffer()
                Exit Sub
            End If
            ' Test Global = COUNTER
            If gAuftrag.GlobalName.ToUpper = "COUNTER" Then
                ' Behaves like CHANNELCOUNTER in DRANETRA_Auftrag and uses the same counter
                ' m_Kcounter, but is frozen through CounterOff.
                MyArray(1) = 2
                MyArray(25) = 1
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                If gAuftrag.Auftragstyp = 3 Then
                    If MyArray(30) = 999 Then
                        CounterOff = True
                    Else
                        CounterOff = False
                    End If
                    m_Kcounter = MyArray(30)
                Else
                    If CounterOff = False Then
                        m_Kcounter += 1
                    End If
                    If m_Kcounter > 30000 Then m_Kcounter = 0
                    MyArray(30) = m_Kcounter
                End If

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                Exit Sub
            End If

            ' Test Global = STATUS
            If gAuftrag.GlobalName.ToUpper = "STATUS" Then
                ' STATUS starts a link probe: pStatus is cleared, a version request is sent, and
                ' Thread_ConnectionError checks pStatus after the wait chosen below. If
                ' Analysiere_Buffer recognizes a version answer in between, pStatus is set and 1
                ' is reported at StatusGR/Statuspv. Otherwise ConnectionError reports 0 and counts
                ' an error. A new probe starts only after the previous one has finished.
                StatusGR = gAuftrag.GR
                Statuspv = gAuftrag.PV

                Select Case gAuftrag.AuffrischModus
                    Case 0
                        Threadconnection_Waittime = 50
                    Case 1
                        Threadconnection_Waittime = 100
                    Case 2
                        Threadconnection_Waittime = 500
                    Case Else
                        Threadconnection_Waittime = 1000
                End Select

                If Event_Status_Enabled = False Then
                    pStatus = False

                    ' Aktiviere den Status Verbindungs-Test-Event
                    Event_Status_Enabled = True
                    Dim st As String
                    st = Chr(STX) & "VERSION?" & Chr(ETX)
                    ' SEND Abfrage Status
                    If m_Modus Then
                        SendTCPString(st)
                    Else
                        SendSerial(st)
                    End If
                    st = ""

                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Status Timer aktiviert", -2, MyArray)
                    Event_Status = New Thread(AddressOf Thread_ConnectionError)
                    Event_Status.Priority = ThreadPriority.Normal
                    Event_Status.Start()
                End If

                ' The STATUS job itself is reported done at once with no values; the link value
                ' arrives separately under job number 0.
                MyArray(1) = 2
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If

                If bAnzahl > 0 Then Analysiere_Buffer()
                Exit Sub
            End If
            ' Test Global = ErrorCounter
            If gAuftrag.GlobalName.ToUpper = "ERRORCOUNTER" Then
                ' For ERRORCOUNTER, a write replaces p_errorcounter and reports no value, and a
                ' read reports it. The very first read on this instance instead adopts the value
                ' in MyArray(30) as the counter; for a read, that is whatever the previous report
                ' left there.
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                If gAuftrag.Auftragstyp = 3 Then
                    MyArray(25) = 0
                    p_errorcounter = MyArray(30)
                Else
                    ' init der errorcounter wird nur einmal ausgegeben
                    Static ErrorFirstTime As Boolean = False
                    If ErrorFirstTime = False Then
                        ErrorFirstTime = True
                        p_errorcounter = MyArray(30)
                    End If
                    MyArray(25) = 1
                    MyArray(30) = p_errorcounter
                End If
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If
                If bAnzahl > 0 Then Analysiere_Buffer()
                Exit Sub
            End If
            ' FREE: names pass text straight to the device. The host is first told the job is done
            ' with no values. For a write with a nonzero value, the text after FREE: is then sent
            ' upper-cased between STX and ETX, followed by a second report with job type 4 and
            ' value 0. Example: free:abc written with 1 sends STX ABC ETX.
            If (Left(gAuftrag.GlobalName.ToUpper, 5) = "FREE:") Then
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If

                If bAnzahl > 0 Then Analysiere_Buffer()
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                ' Typ
                If gAuftrag.Auftragstyp = 3 Then
                    If MyArray(30) Then
                        s = Right(gAuftrag.GlobalName.ToUpper, gAuftrag.GlobalName.Length - 5)
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W(Free)-> " & s, -2, MyArray)
                        End If
                        s = Chr(STX) & s & Chr(ETX)
                        If m_Modus Then
                            SendTCPString(s)
                        Else
                            SendSerial(s)
                        End If

                        s = ""
                        MyArray(1) = 4
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(30) = 0
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    End If
                End If
                Exit Sub
            End If

            ' RECEIVE only registers the job. From then on, Analysiere_Buffer reports the raw
            ' received bytes to its GR and PV whenever the buffer content changes.
            If gAuftrag.GlobalName.ToUpper = "RECEIVE" Then
                CheckGlobalName(gAuftrag)
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If
                If bAnzahl > 0 Then Analysiere_Buffer()
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Exit Sub
            End If

            ' RECEIVELENGTH registers the job so Analysiere_Buffer reports the byte count on every
            ' parse. A write clears the receive buffer first and so reports 0; a read reports the
            ' current count.
            If gAuftrag.GlobalName.ToUpper = "RECEIVELENGTH" Then
                CheckGlobalName(gAuftrag)
                If gAuftrag.Auftragstyp = 3 Then
                    LeereBuffer()
                    MyArray(25) = 0
                Else
                    MyArray(25) = 1
                End If
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                MyArray(30) = bAnzahl
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                If m_Modus = True Then ' TCP/IP Modus'
                    GetTCPBuffer()
                Else ' Seriell Modus'
                    GetBuffer()
                    If bAnzahl > 0 Then Analysiere_Buffer()
                    ' On a serial write with RECEIVE registered, the RECEIVE target is sent Anzahl
                    ' values of 8224, which is &H2020, two spaces per value, blanking what the
                    ' host shows there.
                    If lAuftrag.ContainsKey("RECEIVE") And gAuftrag.Auftragstyp = 3 Then
                        Dim recAuftrag As Auftrag_Structure
                        recAuftrag = CType(lAuftrag("RECEIVE"), Auftrag_Structure)
                        recAuftrag.Inhalt = "" ' Buffer loeschen
                        MyArray(1) = 2
                        MyArray(25) = recAuftrag.Anzahl
                        MyArray(13) = recAuftrag.GR
                        MyArray(14) = recAuftrag.PV
                        For i = 0 To recAuftrag.Anzahl - 1
                            MyArray(30 + (i)) = 8224 ' Charakters
                        Next
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    End If

                End If

                Exit Sub
            End If

            If m_Modus Then
                ' TCP/IP Modus
            End If
            ' For an ordinary name, the job is registered and the command text is built from the
            ' upper-cased name.
            CheckGlobalName(gAuftrag)

            Dim GlobalName As String = gAuftrag.GlobalName.ToUpper
            ' Datenendezeichen
            Dim bDatenende As Boolean = False
            ' T0W marks commands written without the ! terminator. Any name containing FADE, OFF,
            ' PROGS, PRG, TLA, D+ or D- qualifies, as does every write of a DP or DM name.
            Dim T0W As Boolean = False

            T0W = False
            If InStr(1, GlobalName, "FADE") > 0 Then T0W = True
            If InStr(1, GlobalName, "OFF") > 0 Then T0W = True
            If InStr(1, GlobalName, "PROGS") > 0 Then T0W = True
            If InStr(1, GlobalName, "PRG") > 0 Then T0W = True
            If InStr(1, GlobalName, "TLA") > 0 Then T0W = True
            If InStr(1, GlobalName, "D+") > 0 Then T0W = True
            If InStr(1, GlobalName, "D-") > 0 Then T0W = True

            Dim posDM As Int32
            Dim posDP As Int32
            ' On a DP/DM write the value is not appended. A value of 0 replaces everything from DP
            ' or DM onward with DS; example: X1DP5 written with 0 becomes X1DS. Reads of such
            ' names are sent unchanged.
            posDP = InStr(1, GlobalName, "DP")
            posDM = InStr(1, GlobalName, "DM")

            If posDP > 0 Or posDM > 0 Then
                If gAuftrag.Auftragstyp = 3 Then
                    T0W = True
                    Dim a As Int16 = MyArray(30)
                    If a = 0 Then
                        If posDM > 0 Then GlobalName = Left(GlobalName, posDM - 1) & "DS"
                        If posDP > 0 Then GlobalName = Left(GlobalName, posDP - 1) & "DS"
                    End If

                    bDatenende = True
                End If

            Else
                ' Names ending in S or W carry a value: writes append MyArray(30) in decimal, and
                ' reads drop the letter. Example: G1S written with 12 sends G1S12!, and a read
                ' sends G1?. After an S is stripped on a read, a W that is now at the end is
                ' stripped as well.
                If Right(GlobalName, 1) = "S" Then
                    If gAuftrag.Auftragstyp = 3 Then
                        GlobalName = GlobalName & MyArray(30).ToString
                    Else
                        GlobalName = Left(GlobalName, GlobalName.Length - 1)
                    End If

                    bDatenende = True
                End If
                If Right(GlobalName, 1) = "W" Then
                    If gAuftrag.Auftragstyp = 3 Then
                        GlobalName = GlobalName & MyArray(30).ToString
                    Else
                        GlobalName = Left(GlobalName, GlobalName.Length - 1)
                    End If

                    bDatenende = True
                End If
            End If

            ' A plain write of value 0 is answered without sending when the entry registered under
            ' this name has Wert 1. Since CheckGlobalName ran just above, that entry is the first
            ' job ever registered with this name.
            If bDatenende = False And gAuftrag.Auftragstyp = 3 Then
                If gAuftrag.Wert = 0 Then
                    If lAuftrag.Count > 0 Then
                        Dim myAuftrag As New Auftrag_Structure
                        myAuftrag.GlobalName = ""
                        If lAuftrag.ContainsKey(gAuftrag.GlobalName) Then myAuftrag = CType(lAuftrag.Item(gAuftrag.GlobalName), Auftrag_Structure)
                        If myAuftrag.GlobalName <> "" Then
                            '  test AuffrischModus von myAuftrag
                            If myAuftrag.Wert = 1 Then
                                MyArray(25) = 0
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Ergebnis = ""
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            gAuftrag.SendeString = GlobalName


            Dim sendeString As String = ""

            ' Reads become STX name ? ETX. Writes become STX name ! ETX, or STX name ETX for T0W
            ' names. Other job types leave the text empty, so nothing is sent and the loop below
            ' only waits for the timeout.
            If gAuftrag.Auftragstyp = 2 Then
                sendeString = Chr(STX) & GlobalName & "?" & Chr(ETX)
            End If

            If gAuftrag.Auftragstyp = 3 Then
                If T0W Then
                    sendeString = Chr(STX) & GlobalName & Chr(ETX)
                Else
                    sendeString = Chr(STX) & GlobalName & "!" & Chr(ETX)
                End If

            End If

            If DebugMode Then

                Dim SS As String = ""
                For i = 1 To GlobalName.Length
                    SS = SS & Mid(GlobalName, i, 1)
                Next
                If gAuftrag.Auftragstyp = 2 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]-> " & SS, -2, MyArray)
                If gAuftrag.Auftragstyp = 3 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]-> " & SS, -2, MyArray)
            End If

            ' Input already waiting is parsed before sending. A stale ACK or NAK found here sets
            ' Fertig, but the reset after Retry discards it, so it cannot end the new request.
            If m_Modus Then
                GetTCPBuffer()
            Else
                GetBuffer()
            End If

Retry:
            ' The timeout counts changes of the clock's seconds value rather than elapsed
            ' milliseconds, so the first tick can come almost at once. One attempt ends when iSend
            ' reaches 3 + Fehlertoleranz, and after Fehlertoleranz attempts the timeout is
            ' reported. Example: Fehlertoleranz 1 gives a single attempt of 4 ticks.
            iZeit = System.DateTime.Now.Second
            iCounter = iZeit
            iSend = 0   ' iSend wird bei START Telegramm aufgebaut und bei erfolgreicher Quittung wieder geloescht,
            ' falls iSend nach Timeout > 0 ist, war das letzte send nicht erfolgreich

            ' Das Timeout regelt sich automatisch durch den Abbruch "Fertig"
            Fertig = False

            If m_Modus Then
                SendTCPString(sendeString)
            Else
                SendSerial(sendeString)
            End If
            ' Fertig is set by Analysiere_Buffer, run either from the reads in this loop or from
            ' the polling thread; each pass sleeps 1 ms.
            Do While Not Fertig

                Sleep(1)
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If
                ' TimeOut Counter
                iCounter = System.DateTime.Now.Second ' aktuelle Sekunde holen
                If iZeit <> iCounter Then
                    ' eine Sekunde ist rum
                    iZeit = iCounter
                    iSend += 1
                    If iSend >= 3 + Fehlertoleranz Then
                        ' Ganz zu Ende
                        Fertig = True

                        iErrorCount += 1

                        ' setze error counter, wenn noch zu retry, dann kein error counter
                        If iErrorCount < Fehlertoleranz Then
                            ' A retry resends the same command and restarts the tick count.
                            GoTo Retry
                        Else

                            ' On final failure the error is reported and the job is closed with no
                            ' values. ConnectionError then reports the link state and may reset
                            ' the transport.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR TIMEOUT " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " " & GlobalName, &H2760, MyArray)
                            Fertig = True
                            MyArray(25) = 0
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            ' Fehler 
                            ConnectionError()

                            Exit Sub
                        End If
                    End If

                End If
            Loop

            ' Reached once Fertig is set. The job is reported again with no values, after any
            ' report Analysiere_Buffer already made with data.
            MyArray(25) = 0
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Ergebnis = ""

        Catch ex As Exception
            ' Unexpected failures report code 10009 with the message, mark the station for
            ' reconnection and report the link state through ConnectionError.
            Ergebnis = ex.Message
            iFehler = 9

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "gfG: " & z1.ToString & " " & Ergebnis, 10000 + iFehler, MyArray)
            Try
                SK(gAuftrag.Station).Status = 0

            Catch ex2 As Exception

            End Try
            ConnectionError()
            pStatus = False
        End Try

    End Sub


    ''' <summary>
    ''' Builds an Int16 with Byte1 as the high byte and Byte2 as the low byte, since BitConverter
    ''' reads index 0 as the low byte on little-endian hardware. Example: B2I(&amp;H12, &amp;H34) =
    ''' &amp;H1234. A high byte of &amp;H80 or more gives a negative value. Analysiere_Buffer clamps
    ''' its Int32 arguments to 0–255 before passing them.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim Intbytes(2) As Byte
        Dim Result As Int16

        Intbytes(0) = Byte2            ' LSB
        IntBytes(1) = Byte1            ' MSB
        result = BitConverter.ToInt16(Intbytes, 0)   ' aus 2 Byte ein Int machen
        Return Result

    End Function

    ''' <summary>
    ''' Splits iWert into its two bytes. bWert1 receives index 0 of BitConverter.GetBytes, which is
    ''' the low byte on little-endian hardware. Example: &amp;H1234 gives bWert1 = &amp;H34 and
    ''' bWert2 = &amp;H12.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim a(2) As Byte
        a = BitConverter.GetBytes(iWert)
        bWert1 = a(0)   ' LSB ?
        bWert2 = a(1)   ' MSB
    End Sub


    ''' <summary>
    ''' Returns two-digit hex text, adding a leading zero for values below 16 (10 gives 0A); larger
    ''' values keep all their digits.
    ''' </summary>
    Function ByteToHex(ByVal b As Int32) As String
        On Error Resume Next
        Dim s As String
        s = Hex(b)

        If Len(s) < 2 Then s = "0" & s
        Return s
    End Function

    ''' <summary>
    ''' Blocks the calling thread; used for the fixed waits around port handling and sends.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub

    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Parses whatever is in bBuffer up to bAnzahl, on whichever thread calls it. First it forwards
    ''' raw data to RECEIVE and RECEIVELENGTH jobs. Next it treats single ACK or NAK bytes as
    ''' answers to the current job. Then it decodes each STX…ETX frame as a device error, a version
    ''' reply or an event matched to a registered job. Consumed bytes are zeroed. Afterwards the
    ''' buffer is cleared if an event was decoded; otherwise the remaining bytes are packed to the
    ''' front so an incomplete frame survives to the next call.
    ''' </summary>
    Public Sub Analysiere_Buffer()

        If bAnzahl = 0 Then
            Exit Sub
        End If
        ' Only the test-and-set of the flag happens inside the lock; the parse itself runs outside
        ' it. A caller that finds the flag set leaves at once, and its data waits for the next
        ' pass.
        SyncLock Analysiere_Buffer_Lock
            If Analysiere_Buffer_Verriegelung Then Exit Sub
            Analysiere_Buffer_Verriegelung = True
        End SyncLock

        Dim Second As Int32
        Second = DateAndTime.Second(DateAndTime.Now)
        Dim iCount As Int32
        Dim i As Int32
        Dim j As Int32
        Dim z1 As Int32
        Dim iZiel As Int32
        Dim eventfound As Boolean
        Dim FreieAufträge As Auftrag_Structure
        Dim devindex As Int32
        Try

            eventfound = False
            Dim Anzahl As Int32 = bAnzahl


            If Anzahl > 0 Then
                ' The readers cap bAnzahl at the array length, so reaching it means the buffer
                ' filled without yielding a usable frame; everything is discarded.
                If Anzahl >= bBuffer.Length Then
                    LeereBuffer()
                    Analysiere_Buffer_Verriegelung = False
                    Exit Sub
                End If
                ' With RECEIVELENGTH registered, every parse reports the current byte count to
                ' that job's GR and PV, under the current job number.
                If lAuftrag.ContainsKey("RECEIVELENGTH") Then
                    FreieAufträge = CType(lAuftrag("RECEIVELENGTH"), Auftrag_Structure)


                    ' set MyArray(25)

                    MyArray(1) = 2
                    MyArray(25) = 1
                    MyArray(13) = FreieAufträge.GR
                    MyArray(14) = FreieAufträge.PV
                    MyArray(30) = bAnzahl
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                End If

                ' RECEIVE gets the whole buffer as text, reported only when it differs from the
                ' content last sent. The updated copy is written back because the Hashtable holds
                ' the structure by value.
                If lAuftrag.ContainsKey("RECEIVE") Then
                    Dim tempstring2 As String
                    FreieAufträge = CType(lAuftrag("RECEIVE"), Auftrag_Structure)

                    tempstring2 = ""

                    For i = 0 To Anzahl - 1
                        tempstring2 = tempstring2 & Chr(bBuffer(i))
                    Next


                    If tempstring2 <> FreieAufträge.Inhalt Then

                        FreieAufträge.Inhalt = tempstring2
                        lAuftrag("RECEIVE") = FreieAufträge

                        ' alle Aufträge zurückmelden

                        MyArray(1) = 2
                        MyArray(25) = FreieAufträge.Anzahl
                        MyArray(13) = FreieAufträge.GR
                        MyArray(14) = FreieAufträge.PV
                        ' Two bytes make one value. For VarTyp 6 the first byte is the high byte,
                        ' matching how VarTyp 6 writes pack characters; otherwise the first byte
                        ' is the low byte. Example: bytes A then B give &H4142 for VarTyp 6 and
                        ' &H4241 otherwise.
                        For j = 0 To (FreieAufträge.Anzahl * 2) - 1 Step 2

                            ' zuerst high byte dann lowbyte
                            If FreieAufträge.VarTyp = 6 Then
                                MyArray(30 + (j \ 2)) = B2I(bBuffer(j), bBuffer(j + 1))
                            Else
                                MyArray(30 + (j \ 2)) = B2I(bBuffer(j + 1), bBuffer(j))
                            End If
                        Next
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    End If

                End If


            End If
            ' Safety limit: if the seconds value changes more than five times during this scan,
            ' the request is treated as finished and the buffer is cleared.
            For i = 0 To Anzahl - 1
                If Second <> DateAndTime.Second(DateAndTime.Now) Then

                    iCount += 1
                    Second = DateAndTime.Second(DateAndTime.Now)

                    If iCount > 5 Then
                        Fertig = True
                        LeereBuffer()
                        Analysiere_Buffer_Verriegelung = False
                        Exit Sub
                    End If
                End If

                ' An ACK byte anywhere in the buffer completes the current job. Reads report no
                ' values; writes report job type 3 with one value for names ending in W or S and
                ' Anzahl values otherwise. The byte is zeroed so the frame scan and the compaction
                ' skip it. The W/S test uses the name as the host sent it, so it is
                ' case-sensitive.
                If i < bBuffer.Length AndAlso bBuffer(i) = ACK Then
                    If jCounterOff = False Then m_Acounter += 1
                    Fertig = True
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    If DebugMode = True Then
                        Select Case gAuftrag.Auftragstyp
                            Case 2 ' Lesen
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R<- ACK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, -2, MyArray)
                            Case 3 ' Schreiben
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W<- ACK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, -2, MyArray)
                        End Select

                    End If
                    If gAuftrag.Auftragstyp = 3 Then
                        If Right(gAuftrag.GlobalName, 1) = "W" Or Right(gAuftrag.GlobalName, 1) = "S" Then
                            MyArray(25) = 1
                            MyArray(1) = 3
                        Else
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(1) = 3
                        End If
                    Else
                        MyArray(25) = 0
                    End If
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    pStatus = True
                    bBuffer(i) = 0
                End If


                ' A NAK byte completes the job the same way but does not advance the ACK counter;
                ' it still counts as a sign of life for pStatus.
                If i < bBuffer.Length AndAlso bBuffer(i) = NAK Then
                    Fertig = True
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    If DebugMode = True Then
                        Select Case gAuftrag.Auftragstyp
                            Case 2 ' Lesen
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R<- NAK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, -2, MyArray)
                            Case 3 ' Schreiben
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W<- NAK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, -2, MyArray)
                        End Select
                    End If

                    If gAuftrag.Auftragstyp = 3 Then
                        If Right(gAuftrag.GlobalName, 1) = "W" Or Right(gAuftrag.GlobalName, 1) = "S" Then
                            MyArray(25) = 1
                            MyArray(1) = 3
                        Else
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(1) = 3
                        End If
                    Else
                        MyArray(25) = 0
                    End If
                    pStatus = True
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                    Ergebnis = ""
                    bBuffer(i) = 0

                End If

            Next

            ' Frame scan: text between an STX and the next ETX is collected in tempS, skipping
            ' bytes that were zeroed earlier, and each ETX after a nonempty frame triggers its
            ' interpretation. It needs at least three bytes, the minimum for STX, one character
            ' and ETX.
            Dim STXposition As Int32 = -1
            Dim tempS As String = ""
            Dim ETXposition As Int32

            If Anzahl > 2 Then
                For j = 0 To Anzahl - 1
                    Select Case bBuffer(j)
                        Case 6
                            tempS = ""
                        Case 2
                            tempS = ""
                            STXposition = j
                            ETXposition = 0
                        Case 3
                            ETXposition = j
                            If STXposition > -1 AndAlso tempS.Length > 0 Then
                                ' Frames containing NAK are device error replies. The frame is
                                ' consumed, the request is finished and the code is turned into
                                ' text for the error report.
                                If InStr(1, tempS, "NAK") > 0 Then
                                    For z1 = STXposition To ETXposition
                                        bBuffer(z1) = 0 ' STX wird rausgefiltert
                                    Next
                                    Fertig = True
                                    eventfound = True
                                    Dim emsg As String = ""
                                    ' The one or two digits after "NAK" pick the message. Codes
                                    ' without a Case leave emsg empty. A non-digit makes the
                                    ' conversion throw; the method's Catch reports it and releases
                                    ' the busy flag.
                                    Dim nakPos As Int32 = InStr(1, tempS, "NAK") + 3
                                    Dim nakLen As Int32 = 1
                                    If Mid(tempS, nakPos + 1, 1) Like "#" Then nakLen = 2
                                    Select Case CType(Mid(tempS, nakPos, nakLen), Int32)
                                        Case 1
                                            emsg = ("Unknown Room")
                                        Case 2 ' BMs2 = (Anz+1), RAM8 = 2
                                            emsg = ("Unknown Group")
                                        Case 3
                                            emsg = ("Unknown Bus")
                                        Case 4
                                            emsg = ("Unknown TYP")
                                        Case 5
                                            emsg = ("Unknown TLR")
                                        Case 6
                                            emsg = ("Forbidden Data")
                                        Case 8
                                            emsg = ("Unknown Command")
                                        Case 10
                                            emsg = ("Sammelfehler")
                                        Case 11
                                            emsg = ("Name not exists")
                                        Case 12
                                            emsg = ("BUS-Kurzschluss")
                                        Case 13
                                            emsg = ("INIT ZUSTAND")
                                    End Select
                                    pStatus = True
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR:" & emsg & " " & tempS, -2, MyArray)
                                End If
                                ' Frames containing BMS are the version reply to the STATUS probe
                                ' and set pStatus. When a STATUS job is known, the value 1 is
                                ' reported under job number 0 and BinNochDran is released. This
                                ' test is separate from the NAK test, so a NAK frame without BMS
                                ' also runs through the lookup below.
                                If InStr(1, tempS, "BMS") > 0 Then
                                    pStatus = True
                                    If DebugMode = True Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Version=" & tempS, -2, MyArray)
                                    End If

                                    If StatusGR > -1 And Statuspv > -1 Then
                                        MyArray(1) = 2
                                        MyArray(25) = 1
                                        MyArray(13) = CType(StatusGR, Int16)
                                        MyArray(14) = CType(Statuspv, Int16)
                                        MyArray(30) = 1
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)

                                        Ergebnis = ""
                                        BinNochDran = False  ' erlaubt sicherheitsloescung ohne wartezeit
                                    End If
                                    For z1 = STXposition To ETXposition
                                        bBuffer(z1) = 0 ' STX wird rausgefiltert
                                    Next
                                    eventfound = True
                                Else
                                    ' durchsuche Hashtable

                                    If lAuftrag.Count > 0 Then
                                        Dim st As String
                                        st = ""

                                        ' Strips a device prefix TLR1…TLR32 from the text and
                                        ' keeps it in st, which prefixes every candidate key.
                                        ' Searching downward matters: TLR1 is contained in TLR12,
                                        ' so an upward search would cut the wrong prefix.
                                        For devindex = 32 To 1 Step -1
                                            Dim vergleichName As String
                                            vergleichName = "TLR" & devindex.ToString
                                            If InStr(1, tempS, vergleichName) > 0 Then
                                                tempS = Replace(tempS, vergleichName, "")
                                                st = vergleichName
                                                Exit For
                                            End If
                                        Next

                                        Dim myPos As Int32
                                        ' The first T splits the frame into an address part before
                                        ' it and a data part from it on. Frames without a T, or
                                        ' arriving while no job is registered, are neither
                                        ' consumed nor marked finished here, so they stay in the
                                        ' buffer.
                                        myPos = InStr(1, tempS, "T")

                                        If myPos > 0 Then
                                            Dim s1 As String
                                            Dim s2 As String
                                            Dim s3 As String
                                            Dim sseg As String
                                            Dim sok As String
                                            Dim sresult As String
                                            Dim sInhalt As String

                                            Dim pg As Int32
                                            Dim pb As Int32
                                            Dim pt As Int32
                                            Dim ps As Int32
                                            Dim pi As Int32
                                            Dim pd As Int32

                                            s1 = ""
                                            s2 = ""
                                            s3 = ""
                                            sseg = ""
                                            sok = ""
                                            sresult = ""

                                            pg = InStr(tempS, "G")
                                            pb = InStr(tempS, "B")
                                            pt = InStr(tempS, "T")
                                            ps = InStr(1, tempS, "S")
                                            pi = InStr(1, tempS, "I")
                                            pd = InStr(1, tempS, "D")

                                            sok = Left(tempS, (myPos - 1)) '  1 abziehen ganze Gruppe,

                                            ' Candidate keys from the address: s1 drops the
                                            ' segment from G up to B, and s2 keeps the text before
                                            ' B. Example: address 1G2B3 gives s1 = 1B3 and s2 =
                                            ' 1G2.
                                            If pb > 0 And pg > 0 Then s1 = Left(sok, (pg - 1)) & Right(sok, Len(sok) - pb + 1) ' GGGG+BBBB
                                            If pb > 0 Then s2 = Left(sok, (pb - 1)) '  GGG oder GGGG oder GGGGG per Rawdaten

                                            ' Without a B, s1 is the whole address including its G
                                            ' segment.
                                            If pb = 0 And pg > 0 And pt > 0 Then
                                                s1 = Left(sok, (pt - 1))
                                            End If

                                            ' BP/GA tabbing
                                            If pt > 0 And ps > 0 And ps > pt Then
                                                ' If S follows T and s1 is not yet a key, the T…S
                                                ' segment is appended to both candidates. With
                                                ' neither G nor B, s3 becomes the prefix plus
                                                ' everything before S.
                                                If lAuftrag.ContainsKey(st & s1) = False Then
                                                    s1 = s1 & Mid(tempS, pt, ps - pt)
                                                    s2 = s2 & Mid(tempS, pt, ps - pt)
                                                    If pg = 0 And pb = 0 Then
                                                        s3 = st & Left(tempS, ps - 1)   '  1 abziehen ganze Gruppe,

                                                    End If
                                                End If
                                            End If

                                            ' Four keys are tried: s1, s2, s1 plus W and s1 plus
                                            ' S. Later hits overwrite earlier ones, so the S form
                                            ' wins over W, W over s2, and s2 over s1. sresult is
                                            ' the prefix plus the text up to and including the
                                            ' first S; sInhalt is the data part starting at T.
                                            s1 = st & s1
                                            s2 = st & s2
                                            ' jetzt per BPAddresse suchen
                                            Sseg = s1 & "W"
                                            sok = s1 & "S"
                                            sresult = st & Left(tempS, ps)
                                            sInhalt = Right(tempS, tempS.Length - myPos + 1)

                                            ' ueber alle abfragen

                                            FreieAufträge.GlobalName = ""
                                            If lAuftrag.ContainsKey(s1) Then FreieAufträge = CType(lAuftrag.Item(s1), Auftrag_Structure)
                                            If lAuftrag.ContainsKey(s2) Then FreieAufträge = CType(lAuftrag.Item(s2), Auftrag_Structure)
                                            If lAuftrag.ContainsKey(Sseg) Then FreieAufträge = CType(lAuftrag.Item(Sseg), Auftrag_Structure)
                                            If lAuftrag.ContainsKey(sok) Then FreieAufträge = CType(lAuftrag.Item(sok), Auftrag_Structure)

                                            ' A hit among the four keys jumps past the s3 lookup;
                                            ' s3 is tried only when none of them matched.
                                            If s3.Length > 0 AndAlso FreieAufträge.GlobalName Is Nothing Then
                                                ' tu nix
                                            ElseIf FreieAufträge.GlobalName.Length >= 1 Then
                                                GoTo gefunden
                                            End If

                                            If lAuftrag.ContainsKey(s3) Then FreieAufträge = CType(lAuftrag.Item(s3), Auftrag_Structure)

gefunden:
                                            If FreieAufträge.GlobalName = "" Then
                                                ' So leicht geht das nicht
                                                ' pruefe die 10 unterschiedlichen Gruppen
                                                For i = 0 To 9
                                                    ' Fallback: every G0…G9 is removed from sresult and
                                                    ' the result is looked up. Example: 2G3T5S becomes
                                                    ' 2T5S.
                                                    sresult = Replace(sresult, "G" & i.ToString, "")
                                                Next
                                                If lAuftrag.ContainsKey(sresult) Then FreieAufträge = CType(lAuftrag.Item(sresult), Auftrag_Structure)

                                            End If

                                            If FreieAufträge.GlobalName = "" Then
                                                If pi > 0 AndAlso (pt > pi AndAlso pd > pt) Then
                                                    s1 = st & Left(tempS, pi - 1)
                                                    s2 = Mid(tempS, pt, pd - pt)
                                                    ' so leicht geht das auch nicht, hier muss eine String-Phrasehing rein

                                                    For Each skl As String In lAuftrag.Keys
                                                        If Left(skl, s1.Length) = s1 Then
                                                            If InStr(s1.Length, skl, s2) > 0 Then
                                                                FreieAufträge = CType(lAuftrag.Item(skl), Auftrag_Structure)
                                                                Exit For
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            ' The data part sInhalt is decoded in one of two
                                            ' layouts: a value between D and E, or a count and
                                            ' bytes positioned by S, W and E. The result is
                                            ' reported to the matched job's GR and PV with its
                                            ' Anzahl.
                                            If FreieAufträge.GlobalName <> "" Then

                                                If DebugMode = True Then

                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "E[" & FreieAufträge.GR.ToString & "/" & FreieAufträge.PV.ToString & "] " & tempS, -2, MyArray)

                                                End If
                                                FreieAufträge.Inhalt = sInhalt
                                                MyArray(1) = 2
                                                MyArray(25) = FreieAufträge.Anzahl
                                                MyArray(13) = FreieAufträge.GR
                                                MyArray(14) = FreieAufträge.PV

                                                Dim s As Int32
                                                Dim e As Int32
                                                Dim ss As Int32
                                                Dim sd As Int32
                                                Dim myfloat As Single
                                                Dim intbytes() As Byte
                                                Dim int32bytes() As Byte
                                                Dim iWert32 As Int32
                                                Dim hibaut As Int16
                                                Dim lobaut As Int16
                                                Dim zahl As Int32
                                                Dim SCHAR As Int32
                                                Dim ECHAR As Int32
                                                Dim sRest, TEMPX As String
                                                Dim tempdouble As Double
                                                Dim tempfloat As Single

                                                Dim lofsek As Int32

                                                lofsek = 0
                                                s = 0
                                                e = 0
                                                ss = 0
                                                sd = 0
                                                SCHAR = 0
                                                ECHAR = 0
                                                zahl = 0

                                                s = InStr(1, sInhalt, "S")
                                                e = InStr(1, sInhalt, "W")
                                                ss = InStr(e + 1, sInhalt, "E")   ' erster Buchstabe darf nicht der Selectbuchstabe "W'sein

                                                sd = InStr(1, sInhalt, "D")   ' 1. Abfrage, Return (bei Float Nommawert)
                                                ' D…E layout: the value is the text between D and
                                                ' the first E after W. With a dot or comma it is
                                                ' parsed as a Single and its 32 bits are split;
                                                ' otherwise it is parsed as an Int32. MyArray(30)
                                                ' takes the low 16 bits, and MyArray(31) the high 16
                                                ' bits when Anzahl > 1. Example: D70000E gives 4464
                                                ' and 1.
                                                If sd > 0 And ss > sd Then
                                                    ' Das ist das neue Format fuer Float, Integer, Datum/Zeit
                                                    sInhalt = Mid(sInhalt, sd + 1, ss - sd - 1)
                                                    ' Test Replace . oder , gegen Systemvariable OverrideDecimalSplitter

                                                    If InStr(1, sInhalt, ".") > 0 OrElse InStr(1, sInhalt, ",") > 0 Then
                                                        ' The current culture's decimal separator is found
                                                        ' by letting VB compare 3.14 with the texts 3.14 and
                                                        ' 3,14. The value's separator is then replaced to
                                                        ' match before Convert.ToSingle.
                                                        Dim t As Double
                                                        t = 3.14
                                                        Dim t2 As String
                                                        t2 = "3.14"
                                                        If t2 = t Then
                                                            ' Aha, es ist ein Punkt
                                                            sInhalt = sInhalt.Replace(",", ".")
                                                        Else
                                                            t2 = "3,14"
                                                            If t2 = t Then
                                                                ' Aha, es ist ein Komma
                                                                sInhalt = sInhalt.Replace(".", ",")
                                                            End If
                                                        End If
                                                        ' Annahme: Fliesskommawert

                                                        myfloat = Convert.ToSingle(sInhalt)

                                                        intbytes = New Byte(3) {} ' float handling

                                                        intbytes = BitConverter.GetBytes(myfloat)
                                                        lobaut = BitConverter.ToInt16(intbytes, 0)
                                                        hibaut = BitConverter.ToInt16(intbytes, 2)
                                                    Else
                                                        iWert32 = Convert.ToInt32(sInhalt)
                                                        int32bytes = New Byte(3) {}
                                                        int32bytes = BitConverter.GetBytes(iWert32)
                                                        lobaut = BitConverter.ToInt16(int32bytes, 0)
                                                        hibaut = BitConverter.ToInt16(int32bytes, 2)

                                                    End If


                                                    MyArray(30) = lobaut
                                                    If FreieAufträge.Anzahl > 1 Then MyArray(31) = hibaut

                                                    pStatus = True
                                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                    eventfound = True


                                                ElseIf (s > 0 And ss > 0 And e > 0) Then


                                                    ' S/W/E layout, example T12S100W200E30: the digits
                                                    ' after T up to S are a count (12); S…W is the first
                                                    ' byte (100, where x means 255, capped at 254); W…E
                                                    ' is the second byte (200); and the text after E is
                                                    ' the last part (30, at most two characters unless
                                                    ' Anzahl > 2). This gives MyArray(30) = 100*256 +
                                                    ' 200 = 25800 and MyArray(31) = 30*256 + 12 = 7692.
                                                    If s > 0 Then zahl = CType(Mid(sInhalt, 2, s - 2), Int32)   ' Anzahl
                                                    ' suche Datenanfang und Datenende
                                                    If e > 0 Then
                                                        ' beginn der Daten
                                                        If e > (s + 1) Then
                                                            ' es steht irgendwas da
                                                            TEMPX = Mid(sInhalt, s + 1, e - s - 1)
                                                            ' Test auf Nichtwertdaten
                                                            If TEMPX = "x" Then
                                                                SCHAR = 255   ' Hoechster NIchtwert
                                                            Else
                                                                SCHAR = CType(TEMPX, Int32)
                                                                ' auf Hoechstwerte prüfen

                                                                If SCHAR > 254 Then SCHAR = 254
                                                            End If

                                                        End If
                                                        If ss > 0 Then
                                                            TEMPX = Mid(sInhalt, e + 1, ss - e - 1)
                                                            ' Test auf Nichtwertdaten
                                                            If TEMPX = "x" Then
                                                                ECHAR = 255
                                                            Else
                                                                ' For jobs whose current name contains T11, the
                                                                ' second value is scaled as value*26 + 128, so 2
                                                                ' gives 180 and -1.5 gives 89. A float result
                                                                ' outside 0–255 leaves ECHAR at 0, while an integer
                                                                ' result is clamped to 0–255 further down. The test
                                                                ' looks at gAuftrag, the job in flight, not at the
                                                                ' matched entry.
                                                                If gAuftrag.GlobalName.IndexOf("T11") > -1 Then
                                                                    If TEMPX.Length > 0 And IsNumeric(TEMPX) Then
                                                                        If TEMPX.IndexOf(".") > -1 Or TEMPX.IndexOf(",") > -1 Then
                                                                            ' float
                                                                            tempdouble = 3.14
                                                                            If "3.14" = tempdouble Then
                                                                                TEMPX = TEMPX.Replace(",", ".")
                                                                            ElseIf "3,14" = tempdouble Then
                                                                                TEMPX = TEMPX.Replace(".", ",")
                                                                            End If
                                                                            tempfloat = Convert.ToSingle(TEMPX)
                                                                            tempfloat = (tempfloat * 26) + 128
                                                                            If tempfloat >= 0 And tempfloat <= 255 Then ECHAR = CType(tempfloat, Byte)
                                                                        Else
                                                                            ECHAR = (CType(TEMPX, Int32) * 26) + 128
                                                                        End If
                                                                    End If
                                                                ElseIf TEMPX.Length > 0 Then
                                                                    ECHAR = CType(TEMPX, Int32)
                                                                    If ECHAR = 255 Then ECHAR = 254
                                                                End If ' Abfrage auf T11 (Heizungregler mit Float)
                                                            End If
                                                            ' With more than two values the whole tail after E
                                                            ' is the last part; otherwise at most its first two
                                                            ' characters are used.
                                                            If FreieAufträge.Anzahl > 2 Then
                                                                lofsek = CType(Right(sInhalt, sInhalt.Length - ss), Int32)

                                                            Else
                                                                sRest = Right(sInhalt, sInhalt.Length - ss)
                                                                If sRest.Length > 2 Then sRest = Left(sRest, 2)
                                                                lofsek = CType(sRest, Int32)

                                                            End If
                                                        End If


                                                    End If

                                                    ' test letztes Zeichen S,W
                                                    If Right(FreieAufträge.GlobalName, 1) = "W" Then
                                                        ' Names ending in W carry only the W value, so the
                                                        ' high byte is cleared.
                                                        SCHAR = 0
                                                    End If

                                                    ' jetzt beide Intwerte auf 255 pruefen, 254 ist hoechstwert

                                                    If SCHAR < 0 Then SCHAR = 0
                                                    If SCHAR > 255 Then SCHAR = 255
                                                    If ECHAR < 0 Then ECHAR = 0
                                                    If ECHAR > 255 Then ECHAR = 255

                                                    ' SCHAR becomes the high byte and ECHAR the low byte
                                                    ' of the first value.
                                                    MyArray(30) = B2I(SCHAR, ECHAR)

                                                    ' The third value gets the tail after E clamped to
                                                    ' the Int16 range; the clamp to 0–255 below applies
                                                    ' only to the second value.
                                                    If FreieAufträge.Anzahl > 2 Then
                                                        If lofsek > 32767 Then lofsek = 32767
                                                        If lofsek < (-32768) Then lofsek = (-32768)
                                                        MyArray(32) = Convert.ToInt16(lofsek)
                                                    End If

                                                    If FreieAufträge.Anzahl > 1 Then
                                                        'pruefung datei
                                                        If lofsek < 0 Then lofsek = 0
                                                        If lofsek > 255 Then lofsek = 255
                                                        If zahl < 0 Then zahl = 0
                                                        If zahl > 255 Then
                                                            zahl = 255
                                                        End If
                                                        ' Second value: the last part becomes the high byte
                                                        ' and the count the low byte, both clamped to 0–255.
                                                        MyArray(31) = B2I(lofsek, zahl)
                                                    End If

                                                    pStatus = True
                                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                    eventfound = True
                                                End If
                                            Else
                                                ' Unmatched frames are only logged in debug mode,
                                                ' but they are still consumed and end the current
                                                ' wait like matched ones.
                                                If DebugMode Then
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "unbek.Event:" & tempS, -2, MyArray)
                                                End If
                                            End If
                                            For z1 = STXposition To ETXposition
                                                bBuffer(z1) = 0 ' STX wird rausgefiltert
                                            Next
                                            Fertig = True
                                        End If

                                    End If

                                End If
                            End If

                        ' Every other nonzero byte is frame text; zeroed bytes, already consumed,
                        ' are skipped.
                        Case Is > 0
                            tempS = tempS & Chr(bBuffer(j))
                    End Select
                Next

            End If

            ' suche Daten, falls vorhanden
            ' Achtung STX, ETX vorgestellt
            ' muss weg

            If DebugMode Then
                ' Debug trace of the reply when its ETX is the second-to-last byte. It leaves out
                ' the STX, the ETX and the byte after it, shows bytes below &H30 as bracketed
                ' decimals, and does not repeat an identical trace.
                If Anzahl > 2 Then

                    ' aber nur vor ETX


                    If bAnzahl < bBuffer.Length AndAlso bBuffer(Anzahl - 2) = ETX Then
                        Dim sss As String
                        sss = ""

                        Static OldString As String = ""

                        ' First, cut STX

                        For z1 = 1 To Anzahl - 3
                            If bBuffer(z1) < &H30 Then

                                sss = sss & "[" & bBuffer(z1) & "]"
                            Else

                                sss = sss & Chr(bBuffer(z1))
                            End If
                        Next

                        If OldString <> sss Then

                            OldString = sss
                            If gAuftrag.Auftragstyp = 2 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R<- " & sss, -2, MyArray)
                            If gAuftrag.Auftragstyp = 3 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W<- " & sss, -2, MyArray)
                        End If
                    End If

                End If
            End If

            ' After a decoded event the whole buffer is cleared, including anything that arrived
            ' behind it. Otherwise nonzero bytes are moved to the front in order: 0,0,A,0,B
            ' becomes A,B with bAnzahl 2.
            If eventfound Then
                Fertig = True
                LeereBuffer()
                pStatus = True

            Else
                For z1 = 0 To bAnzahl - 1
                    If bBuffer(z1) = 0 Then
                        iZiel = iZiel
                    Else
                        bBuffer(iZiel) = bBuffer(z1)
                        If z1 > iZiel Then bBuffer(z1) = 0

                        iZiel += 1

                    End If
                Next
                bAnzahl = iZiel

            End If


            Analysiere_Buffer_Verriegelung = False
        Catch ex As Exception
            Dim s As String
            s = ex.ToString
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Analyse Buffer:" & s, -2, MyArray)
            Analysiere_Buffer_Verriegelung = False
        End Try
        ' Released again after the Try so the flag is clear however the body ended.
        Analysiere_Buffer_Verriegelung = False
    End Sub

    ''' <summary>
    ''' Discards everything received so far, including any partial frame, and resets the count.
    ''' </summary>
    Public Sub LeereBuffer()
        Try
            Array.Clear(bBuffer, 0, 1024)
            bAnzahl = 0

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Clear Buffer:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Converts each character to one byte through Asc, which uses the current ANSI code page. A
    ''' character whose code does not fit in a byte throws; the error is reported and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function String2Bytes(ByVal Instring As String) As Byte()
        Try
            Dim i As Int32
            Dim StringLen As Int32
            Dim ByteTemp As Int32
            Dim ByteData() As Byte
            StringLen = Instring.Length
            ReDim ByteData(StringLen - 1)

            For i = 1 To StringLen
                ByteTemp = Asc(Mid(Instring, i, 1))
                ByteData(i - 1) = CType(ByteTemp, Byte)
            Next
            Return ByteData
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR String2Bytes:" & ex.ToString, -2, MyArray)
        End Try
    End Function

    ''' <summary>
    ''' Sends only when the current station is connected (status 2, client present, socket
    ''' connected); otherwise the text is dropped silently. The 10 ms pause follows every call,
    ''' whether or not anything was sent.
    ''' </summary>
    Sub SendTCPString(ByVal ss As String)
        Try
            If SK(gAuftrag.Station).Status <> 2 Then Exit Sub
            If SK(gAuftrag.Station).SK Is Nothing Then Exit Sub
            If SK(gAuftrag.Station).SK.Client.Connected = False Then Exit Sub
            stream = SK(gAuftrag.Station).SK.GetStream()
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                'pocket pc
            Else
                stream.ReadTimeout = 2000
                stream.WriteTimeout = 2000
            End If

            ' ss.Length bytes are written, since String2Bytes yields exactly one byte per
            ' character.
            stream.Write(String2Bytes(ss), 0, ss.Length)
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR SendTCPString:" & ex.ToString, -2, MyArray)
        End Try
        Sleep(10)
    End Sub

    ''' <summary>
    ''' SerialPort.Write(String) encodes with the port's Encoding, ASCII by default. Failures are
    ''' reported and otherwise ignored.
    ''' </summary>
    Sub SendSerial(ByVal ss As String)
        Try
            SerialPort.Write(ss)
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR SendSerialString:" & ex.ToString, -2, MyArray)
        End Try
    End Sub


    ''' <summary>
    ''' Reads one chunk from the current station's socket if data is waiting, appends what fits to
    ''' bBuffer and parses it. A socket that reports itself disconnected is closed and its station
    ''' marked for reconnection, so GoForGold builds a new client next time.
    ''' </summary>
    Sub GetTCPBuffer()
        Try
            If SK(gAuftrag.Station).Status <> 2 Then Exit Sub
            If SK(gAuftrag.Station).SK Is Nothing Then
                GetTCPBuffer_Verriegelung = False
                Exit Sub
            End If

            If SK(gAuftrag.Station).SK.Client.Connected = False Then
                SK(gAuftrag.Station).Status = 0
                SK(gAuftrag.Station).SK.Client.Close()
                Exit Sub
            End If
            ' Keeps the polling thread and the job thread from reading the same stream at once; a
            ' second caller returns without reading.
            SyncLock Analysiere_Buffer_Lock
                If GetTCPBuffer_Verriegelung = True Then Exit Sub
                GetTCPBuffer_Verriegelung = True
            End SyncLock
            If DebugMode Then
            End If
        Catch ex As Exception

        End Try
        Try

            stream = SK(gAuftrag.Station).SK.GetStream()
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                'pocket pc
            Else
                stream.ReadTimeout = 2000
                stream.WriteTimeout = 2000
            End If
            Dim i As Int32
            Dim bbb As Byte
            Dim ReturnbytesTCP As Int32

            If stream.DataAvailable() Then
                Dim TelegrammQuittung(1024) As Byte
                Dim antwortstring As String = ""

                Try
                    ' A failed read leaves the count at 0, so nothing is appended.
                    ReturnbytesTCP = stream.Read(TelegrammQuittung, 0, TelegrammQuittung.Length)
                Catch ex As Exception

                End Try

                For i = 0 To ReturnbytesTCP - 1

                    Try
                        ' globalen Empfangsbuffer fuettern

                        If bAnzahl + i < bBuffer.Length Then
                            bbb = TelegrammQuittung(i)
                            bBuffer(bAnzahl + i) = bbb
                        Else

                        End If

                    Catch ex As Exception
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error GetTCPBuffer " & ex.ToString, -2, MyArray)

                    End Try
                Next
                ' bAnzahl grows by the full count even when bytes were dropped. The cap at the
                ' array length then makes the next Analysiere_Buffer discard the buffer.
                bAnzahl += ReturnbytesTCP
                If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length
                ' The read flag is released before parsing, so another reader may append while
                ' this parse runs.
                GetTCPBuffer_Verriegelung = False
                Try
                    Analysiere_Buffer()
                Catch ex As Exception
                End Try

            End If


        Catch ex As Exception
            GetTCPBuffer_Verriegelung = False
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR GetTCPBuffer " & ex.ToString, -2, MyArray)
            End If
        End Try
        GetTCPBuffer_Verriegelung = False
        If DebugMode Then
        End If
    End Sub

    ''' <summary>
    ''' Serial counterpart of GetTCPBuffer: it takes every byte the port has pending, appends what
    ''' fits and parses. With nothing pending it returns without parsing.
    ''' </summary>
    Private Sub GetBuffer()
        SyncLock Analysiere_Buffer_Lock
            If GetSeriellBuffer_Verriegelung Then Exit Sub
            GetSeriellBuffer_Verriegelung = True
        End SyncLock
        Try
            Dim i As Int32
            If SerialPort.IsOpen = False Then
                GetSeriellBuffer_Verriegelung = False
                Exit Sub
            End If
            ' query number of bytes available
            Dim no_to_rec As Int32 = SerialPort.BytesToRead
            If no_to_rec = 0 Then
                GetSeriellBuffer_Verriegelung = False
                Exit Sub
            End If

            Dim SerialBytes(no_to_rec - 1) As Byte
            SerbAnzahl = SerialPort.Read(SerialBytes, 0, no_to_rec)
            If SerbAnzahl > 0 Then
                For i = 0 To SerbAnzahl - 1
                    Try
                        ' globalen Empfangsbuffer fuettern


                        If bAnzahl + i < bBuffer.Length Then
                            bBuffer(bAnzahl + i) = SerialBytes(i)
                        Else
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
                bAnzahl = bAnzahl + SerbAnzahl
                If bAnzahl > bBuffer.Length Then
                    bAnzahl = bBuffer.Length
                End If
            End If
            Analysiere_Buffer()
            GetSeriellBuffer_Verriegelung = False

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR GetBuffer:" & ex.ToString, -2, MyArray)
            GetSeriellBuffer_Verriegelung = False
        End Try

        GetSeriellBuffer_Verriegelung = False

    End Sub

    ''' <summary>
    ''' SerialPort raises this on one of its own threads. It is only logged in debug mode, followed
    ''' by a 50 ms pause.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
        End If
        Sleep(50)
    End Sub


    ''' <summary>
    ''' Status probe thread. It waits Threadconnection_Waittime × 10 ms, skipping the sleeps once
    ''' the stop flag is set, then lets ConnectionError report whatever state pStatus has reached.
    ''' Finally it allows the next STATUS job to start a new probe.
    ''' </summary>
    Public Sub Thread_ConnectionError()
        Try
            Dim i As Int32


            For i = 1 To Threadconnection_Waittime
                If EVENT_THREAD_beenden = False Then Thread.Sleep(10)
            Next
            If EVENT_THREAD_beenden = False Then ConnectionError()
            Event_Status_Enabled = False

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Thread_ConnectionError:" & ex.ToString, -2, MyArray)
        End Try

    End Sub

    ''' <summary>
    ''' Reports the link state to StatusGR/Statuspv under job number 0: 1 when pStatus is True, 0
    ''' otherwise. On 0 it also raises p_errorcounter and resets the transport. In TCP mode the
    ''' current station's socket is closed and marked for reconnection; in serial mode every 11th
    ''' failure clears the buffer and reopens the port after 1.5 s. It always clears BinNochDran.
    ''' </summary>
    Sub ConnectionError()
        Try
            MyArray(1) = 2
            MyArray(25) = 1
            ' Before any STATUS job has run these are -1, so the report goes to GR and PV -1.
            MyArray(13) = CType(StatusGR, Int16)
            MyArray(14) = CType(Statuspv, Int16)
            If pStatus = False Then
                ' error message
                MyArray(30) = 0
                p_errorcounter += 1
                If p_errorcounter > 30000 Then p_errorcounter = 30000
                If m_Modus Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error status, close and re-opening tcp stack", 0, MyArray)

                    ' Uses the station of the job in flight, also when called from the status
                    ' thread.
                    SK(gAuftrag.Station).Status = 0

                    Try
                        If IsNothing(SK(gAuftrag.Station).SK) = False Then
                            SK(gAuftrag.Station).SK.Close()
                            SK(gAuftrag.Station).SK.Client.Close()
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Static SerialCounter As Int32
                    SerialCounter += 1
                    ' SerialCounter counts failures across calls. When it passes 10 the port is
                    ' recycled and the count starts over, so the 11th, 22nd and later such
                    ' failures reopen it.
                    If SerialCounter > 10 Then
                        SerialCounter = 0
                        LeereBuffer()
                        Try
                            SerialPort.Close()
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error status, close and re-opening serial port ", 0, MyArray)
                            Sleep(1500)
                            SerialPort.Open()
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Else
                MyArray(30) = 1
            End If

            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Status =" & pStatus.ToString, 0, MyArray)

            End If

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)

            Ergebnis = ""

            BinNochDran = False  ' erlaubt sicherheitsloescung ohne wartezeit
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Thread_ConnectionError:" & ex.ToString, -2, MyArray)
            Ergebnis = ""
            BinNochDran = False  ' erlaubt sicherheitsloescung ohne wartezeit
        End Try
    End Sub


End Class
