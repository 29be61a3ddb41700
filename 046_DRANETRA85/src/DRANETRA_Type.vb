' Drives one communication channel to a remote device over either a serial port or TCP sockets. It
' builds binary read and write request frames that carry a table-driven 16-bit checksum, and
' collects each reply into one shared receive buffer. The host sets HostCallBack first, then calls
' DRANETRA_INIT to pick serial or TCP mode and set up the port, then calls DRANETRA_Auftrag once
' per job, which copies the job array into gAuftrag and MyArray and runs GoForGold on the caller's
' thread. GoForGold connects or opens the port, sends the frame, and polls GetBuffer or
' GetTCPBuffer until enough bytes arrive or about three seconds pass; it then decodes the reply
' into MyArray and reports through DRANETRA_AuftragFertig or DRANETRA_Fehler. Failures lead into
' ConnectionError, which resets the socket slot or reopens the serial port from time to time, and
' DRANETRA_Beenden closes everything.
Option Explicit On
Imports Schnittstellen
Imports VB = Microsoft.VisualBasic

''' <summary>
''' One instance serves one channel (m_KanalNR). Every job shares the single bBuffer/bAnzahl receive
''' buffer and the single MyArray, so jobs on an instance must not overlap, and BinNochDran in
''' DRANETRA_Auftrag is what keeps them apart.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    Private Fertig As Boolean = False

    ''' <summary>
    ''' Used only when m_Modus is False. WithEvents wires DataReceived and ErrorReceived to the
    ''' handlers below, and SerialPort raises those events on a thread other than the caller's.
    ''' </summary>
    Public WithEvents SerialPort As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Receive buffer for the current reply, with 1025 bytes (indexes 0 to 1024). GetBuffer and
    ''' GetTCPBuffer append at bAnzahl and drop bytes past the end, and LeereBuffer resets it before
    ''' each request.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public TCPBuffer(1024) As Byte
    Public SERBuffer(1024) As Byte
    Public TCPbAnzahl As Integer
    Public SerbAnzahl As Integer
    Public ReturnbytesTCP As Integer = 0
    ''' <summary>
    ''' Number of valid bytes in bBuffer, never above bBuffer.Length. GoForGold compares it with the
    ''' expected reply length rlen to decide when the reply is complete.
    ''' </summary>
    Public bAnzahl As Integer
    ''' <summary>
    ''' True while DRANETRA_Auftrag is running a job. It is cleared when the job ends, in the catch
    ''' of DRANETRA_Auftrag and by ConnectionError.
    ''' </summary>
    Private BinNochDran As Boolean

    ''' <summary>
    ''' Host callback used for every report in the class. It must be assigned through HostCallBack
    ''' before DRANETRA_INIT, because even the error branches call it.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private CounterOff As Boolean = False
    Private p_errorcounter As Integer
    Private FlagErrorStatusAktiv As Boolean
    Private m_counter As Integer
    Private m_Modus As Boolean = False  'false=seriell true =tcp
    Private SK_Status(255) As Int16


    Public WithEvents Timer1 As New System.Windows.Forms.Timer
    Private z1 As Integer
    Private Ergebnis As String


    ''' <summary>
    ''' Holds one job as DRANETRA_Auftrag copies it from the host's array. GoForGold reads Station,
    ''' GR, PV, VarTyp, Datenbereich, Offset, Anzahl, ServerName, TopicName and Auftragstyp from it.
    ''' </summary>
    Structure Auftrag_Structure
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim VarTyp As Int16
        Dim AuffrischModus As Int16
        Dim Datenbereich As Int16
        Dim Station As Int16
        Dim VarZeit As Int16
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim SendeString As String
        Dim Auftragstyp As Int16
        Dim Inhalt As String
        Dim Wert As Integer
    End Structure

    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure


    Structure Socket_struct
        Public SK As System.Net.Sockets.TcpClient
        Public Status As Int16   '0=mach Neu verbinden 1=connected
        Public Adresse As String
    End Structure

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    Private lAuftrag As Hashtable = New Hashtable
    ''' <summary>
    ''' The job currently being run. GoForGold and the buffer readers use its Station to index SK,
    ''' so Station must lie in 0 to 256.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Public FehlerStation(256) As FehlerStationType
    Private RefNR As Int16
    ''' <summary>
    ''' ConnectionError reports this value in MyArray(30) as 1 or 0. GoForGold sets it to False
    ''' before one ConnectionError call and after the other.
    ''' </summary>
    Private pStatus As Boolean = False
    Private GlbAnzahl As Int16
    Private DebugMode As Boolean
    Private AnzahlErwarte As Int16
    Private Event_Status_Enabled As Boolean = False
    Private Event_Status As System.Threading.Thread
    ''' <summary>
    ''' Both are -1 by default. ConnectionError copies them into MyArray(13)/(14) as the GR/PV of
    ''' its job-0 report.
    ''' </summary>
    Private StatusGR As Integer = -1
    Private Statuspv As Integer = -1
    ''' <summary>
    ''' Result array passed with every host report. In this class, (1) holds the job type, (13)/(14)
    ''' hold GR/PV, (25) holds the value count and (30) onward hold the data words. DRANETRA_Auftrag
    ''' fills it from the job, and GoForGold then overwrites these parts.
    ''' </summary>
    Private MyArray(300) As Int16
    Private EVENT_THREAD As System.Threading.Thread
    Private EVENT_THREAD_beenden As Boolean = False
    Private m_AuftragNR As Int16
    Private m_KanalNR As Int16
    Private stream As System.Net.Sockets.NetworkStream
    ''' <summary>
    ''' One socket slot per station number 0 to 256. Status goes from 0 to 1 when a new TcpClient is
    ''' created, from 1 to 2 after Connect succeeds, and back to 0 on a failure, so the next job
    ''' reconnects.
    ''' </summary>
    Private SK(256) As Socket_struct
    Private Const Version As String = "EATON EASYCOM 1.0"
    ''' <summary>
    ''' modbus_crc_16 reads this table at the running index to form the next high accumulator byte.
    ''' Together with aCRCLo it needs 256 entries so that any byte index is valid.
    ''' </summary>
    Private aCRCHi() As Byte = New Byte() {&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
                                          &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40}

    ''' <summary>
    ''' Companion table that gives the next low accumulator byte for the same index.
    ''' </summary>
    Private aCRCLo() As Byte = New Byte() {&H0, &HC0, &HC1, &H1, &HC3, &H3, &H2, &HC2, _
                                          &HC6, &H6, &H7, &HC7, &H5, &HC5, &HC4, &H4, _
                                          &HCC, &HC, &HD, &HCD, &HF, &HCF, &HCE, &HE, _
                                          &HA, &HCA, &HCB, &HB, &HC9, &H9, &H8, &HC8, _
                                          &HD8, &H18, &H19, &HD9, &H1B, &HDB, &HDA, &H1A, _
                                          &H1E, &HDE, &HDF, &H1F, &HDD, &H1D, &H1C, &HDC, _
                                          &H14, &HD4, &HD5, &H15, &HD7, &H17, &H16, &HD6, _
                                          &HD2, &H12, &H13, &HD3, &H11, &HD1, &HD0, &H10, _
                                          &HF0, &H30, &H31, &HF1, &H33, &HF3, &HF2, &H32, _
                                          &H36, &HF6, &HF7, &H37, &HF5, &H35, &H34, &HF4, _
                                          &H3C, &HFC, &HFD, &H3D, &HFF, &H3F, &H3E, &HFE, _
                                          &HFA, &H3A, &H3B, &HFB, &H39, &HF9, &HF8, &H38, _
                                          &H28, &HE8, &HE9, &H29, &HEB, &H2B, &H2A, &HEA, _
                                          &HEE, &H2E, &H2F, &HEF, &H2D, &HED, &HEC, &H2C, _
                                          &HE4, &H24, &H25, &HE5, &H27, &HE7, &HE6, &H26, _
                                          &H22, &HE2, &HE3, &H23, &HE1, &H21, &H20, &HE0, _
                                          &HA0, &H60, &H61, &HA1, &H63, &HA3, &HA2, &H62, _
                                          &H66, &HA6, &HA7, &H67, &HA5, &H65, &H64, &HA4, _
                                          &H6C, &HAC, &HAD, &H6D, &HAF, &H6F, &H6E, &HAE, _
                                          &HAA, &H6A, &H6B, &HAB, &H69, &HA9, &HA8, &H68, _
                                          &H78, &HB8, &HB9, &H79, &HBB, &H7B, &H7A, &HBA, _
                                          &HBE, &H7E, &H7F, &HBF, &H7D, &HBD, &HBC, &H7C, _
                                          &HB4, &H74, &H75, &HB5, &H77, &HB7, &HB6, &H76, _
                                          &H72, &HB2, &HB3, &H73, &HB1, &H71, &H70, &HB0, _
                                          &H50, &H90, &H91, &H51, &H93, &H53, &H52, &H92, _
                                          &H96, &H56, &H57, &H97, &H55, &H95, &H94, &H54, _
                                          &H9C, &H5C, &H5D, &H9D, &H5F, &H9F, &H9E, &H5E, _
                                          &H5A, &H9A, &H9B, &H5B, &H99, &H59, &H58, &H98, _
                                          &H88, &H48, &H49, &H89, &H4B, &H8B, &H8A, &H4A, _
                                          &H4E, &H8E, &H8F, &H4F, &H8D, &H4D, &H4C, &H8C, _
                                          &H44, &H84, &H85, &H45, &H87, &H47, &H46, &H86, _
                                          &H82, &H42, &H43, &H83, &H41, &H81, &H80, &H40}

    Private Fehlertoleranz As Integer
    ''' <summary>
    ''' Reentrancy flags. While a flag is set, a further call to GetBuffer or GetTCPBuffer returns
    ''' at once and adds nothing to bBuffer.
    ''' </summary>
    Private GetSeriellBuffer_Verriegelung As Boolean
    Private GetTCPBuffer_Verriegelung As Boolean
    Private Threadconnection_Waittime As Integer
    ''' <summary>
    ''' Runs the job in gAuftrag from start to finish on the caller's thread, in this order: connect
    ''' or open, drain and discard stale bytes, send, poll for the reply, decode, report. Success
    ''' and read errors end with AuftragFertig for m_AuftragNR. Write errors, a missing reply and a
    ''' closed port end with DRANETRA_Fehler alone. Connect failures and other exceptions end in
    ''' ConnectionError.
    ''' </summary>
    Public Sub GoForGold()
        Timer1.Enabled = False
        Dim hh As Int32 = 0
        Dim gname As String
        Dim NetID As Short
        Dim Fehlercounter As Int16
        Try
            gname = ""
            Dim Filename As String
            Dim Offset As Int16
            Dim temp As String
            Dim sendeCounter As Integer
            Dim indexTCP As Integer
            Dim t1 As Int32
            Dim t2 As Int32
            Dim timeaut As Integer
            Dim sanzahl As Integer
            Dim ssender() As Byte
            Dim erg As String
            Dim adz As String
            Dim anz As String
            Dim OffsetBuffer As Int16
            Dim ret() As Byte
            Dim rbuffer() As Byte
            Dim Adressname As String
            Dim i As Int16
            Dim iAnzahl As Int16
            Dim bpos As Int16
            Dim strArray(,) As Object
            Dim OffsetZiel As Int16
            Dim sendeBuff() As Byte
            Dim AnzahlCounter As Int16
            Dim hbyte1 As Byte
            Dim hbyte2 As Byte
            Dim FehlerCode As Int16
            Dim directory As String
            Dim rc As Boolean
            Dim L As Int64
            Dim rCounter As Int32
            Dim Filenr As Int32
            Dim iStationsnummer As Int32
            Dim connect_errorcounter As Int32
            Dim fehler As Boolean
            Dim sll1 As Int32
            Dim sll2 As Int32
            Dim lbuffer() As Byte
            Dim ips As Int16
            Dim buffstart As Int16
            Dim buffEnd As Int16
            Dim sEnd As Int16

            Const TCPprotokoll As Int16 = 5
            Const METARAUM_prot As Int16 = 6

            Dim port As Integer = 0
            Dim iWert As Int32
            ' TopicName carries the TCP port, and this conversion happens in serial mode too. The
            ' implicit string-to-Integer conversion throws on non-numeric text, which lands in the
            ' outer catch. An empty value or 0 falls back to 10001.
            If gAuftrag.TopicName <> "" Then port = gAuftrag.TopicName
            If port = 0 Then port = 10001

            Dim SendString(10240) As Byte
            ' TCP path: make sure the station's slot is connected before sending.
            If m_Modus Then

                Try
                    ' Status 0 means the old client, if any, is closed and dropped and a fresh one
                    ' is created. NoDelay turns off send coalescing so the short frames go out at
                    ' once.
                    If SK(gAuftrag.Station).Status = 0 Then
                        If Not IsNothing(SK(gAuftrag.Station).SK) Then
                            Try
                                SK(gAuftrag.Station).SK.Close()
                            Catch ex As Exception
                            End Try
                            Try
                                SK(gAuftrag.Station).SK = Nothing
                            Catch ex As Exception
                            End Try
                        End If
                        SK(gAuftrag.Station).SK = New System.Net.Sockets.TcpClient
                        SK(gAuftrag.Station).Status = 1
                        SK(gAuftrag.Station).SK.NoDelay = True
                    End If


                    If SK(gAuftrag.Station).Status = 1 Then

                        'hier nur bei FR1 verbinden
                        If gAuftrag.Station = 0 Then
                            ' Station 0 connects to ServerName exactly as given.
                            gname = gAuftrag.ServerName
                        Else
                            ' Other stations take ServerName up to and including its third dot and
                            ' append the text after that dot plus the station number. For example,
                            ' a trailing 10 with Station 3 becomes 13, because + binds tighter
                            ' than &. With fewer than three dots gname stays empty and
                            ' IPAddress.Parse below fails.
                            Dim btest As Int16
                            btest = InStr(1, gAuftrag.ServerName, ".")
                            If btest > 0 Then
                                btest = InStr(btest + 1, gAuftrag.ServerName, ".")
                                If btest > 0 Then
                                    btest = InStr(btest + 1, gAuftrag.ServerName, ".")
                                    If btest > 0 Then
                                        Dim left, right As String
                                        Dim ls As Int16
                                        left = Microsoft.VisualBasic.Left(gAuftrag.ServerName, btest)
                                        ls = Len(gAuftrag.ServerName) - btest
                                        right = Microsoft.VisualBasic.Right(gAuftrag.ServerName, ls)
                                        Dim hauf As Int16
                                        hauf = CInt(right)
                                        gname = left & hauf + gAuftrag.Station
                                    End If
                                End If
                            End If
                        End If

                        ' The address is stored only once per slot, and later jobs reuse it even
                        ' if ServerName changes.
                        If SK(gAuftrag.Station).Adresse = "" Then SK(gAuftrag.Station).Adresse = gname
                        Try
                            ' Connect blocks the caller until it succeeds or fails. Success moves
                            ' the slot to Status 2, which GetTCPBuffer requires before it reads
                            ' anything.
                            SK(gAuftrag.Station).SK.Connect(System.Net.IPAddress.Parse(SK(gAuftrag.Station).Adresse), port)
                            SK(gAuftrag.Station).Status = 2
                            Fehlercounter = 14
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & SK(gAuftrag.Station).Adresse, 0, MyArray)
                            End If

                        Catch ex As Exception
                            ' A failed connect resets the slot to 0 so the next job retries with a
                            ' new client. The failure is reported with code 10015, and then
                            ' ConnectionError sends the job-0 report and the job is abandoned.
                            Fehlercounter = 15
                            SK(gAuftrag.Station).Status = 0
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & gname, 10000 + Fehlercounter, MyArray)
                            pStatus = False
                            ConnectionError()
                            Exit Sub
                        End Try
                    End If
                Catch ex As Exception
                    ' Any other error while preparing the socket is handled the same way, but
                    ' without a separate Fehler message.
                    pStatus = False
                    SK(gAuftrag.Station).Status = 0
                    ConnectionError()
                    Exit Sub
                End Try

            Else
                ' Serial path: reopen the port if something closed it. An exception from Open goes
                ' to the outer catch.
                If SerialPort.IsOpen = False Then SerialPort.Open()

                If SerialPort.IsOpen = False Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR OPEN PORT " & SerialPort.PortName, 10000, MyArray)
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    MyArray(25) = 0
                    Ergebnis = ""
                    Exit Sub
                End If
            End If
            ' Pull in anything already waiting, then let LeereBuffer discard it, so stale bytes
            ' from an earlier reply are not taken as this job's answer.
            If m_Modus Then
                GetTCPBuffer()
            Else
                GetBuffer()
            End If
            LeereBuffer()

            ' rlen is the reply length the loop below waits for. It stays 7 unless the read branch
            ' changes it, so writes and unknown job types wait for 7 bytes.
            Dim rercount As Integer
            Dim rlen As Integer = 7
            Dim blen As Integer = 7
            ' Read request of 9 bytes: start byte 45h, length byte 7, two flag bytes of 0, the
            ' data area, two address/count bytes, then two checksum bytes.
            If gAuftrag.Auftragstyp = 2 Then
                Dim sendh(8) As Byte
                sendh(0) = &H45
                sendh(1) = &H7
                Dim crc_sw As Byte = 0
                sendh(2) = crc_sw
                crc_sw = 0
                sendh(3) = crc_sw
                Dim datenbereich As Byte = CByte(gAuftrag.Datenbereich)
                sendh(4) = datenbereich
                ' By default bytes 5 and 6 carry Anzahl, high byte then low byte on a
                ' little-endian machine, so Anzahl 5 gives 00h, 05h.
                Dim leseb() As Byte = BitConverter.GetBytes(gAuftrag.Anzahl)
                Dim A1 As Integer
                Select Case gAuftrag.Datenbereich
                    Case 0, 1
                        '16 Bit oJETCON RAMs
                        A1 = gAuftrag.Offset
                        ' Areas 0 and 1 send Offset clamped to 0 or 1 in byte 6 and 0 in byte 5,
                        ' because A1 is an Integer whose second byte is 0.
                        If A1 > 1 Then A1 = 1
                        If A1 < 0 Then A1 = 0
                        leseb = BitConverter.GetBytes(A1)
                    Case 2, &H8, &H9
                        '16 Bit IO

                        leseb(1) = 0
                        ' Areas 2, 8 and 9 send zero in both bytes.
                        leseb(0) = 0
                    Case 10
                        ' Area 10 sends Offset*2 in byte 5 and Anzahl in byte 6, so Offset 3 with
                        ' Anzahl 4 gives 06h, 04h. CByte throws above 255, which ends in the outer
                        ' catch.
                        leseb(1) = CByte(gAuftrag.Offset * 2)
                        leseb(0) = CByte(gAuftrag.Anzahl)
                    Case Else
                End Select

                sendh(5) = leseb(1)
                sendh(6) = leseb(0)
                Dim crclow() As Byte
                ReDim crclow(1)
                ' The checksum covers bytes 1 to 6 (offset 1, length 7), leaving out the start
                ' byte and the checksum slots. Byte 7 gets the high accumulator and byte 8 the low
                ' one.
                crclow = modbus_crc_16(1, sendh, sendh.Length - 2)
                sendh(sendh.Length - 2) = crclow(1)
                sendh(sendh.Length - 1) = crclow(0)
                rlen = 7
                ' Expected reply length: 6 framing bytes plus 2 per word for areas 8, 9 and 10
                ' (Anzahl 4 gives 14), 11 for area 27, and 7 otherwise, including area 2.
                Select Case gAuftrag.Datenbereich
                    Case 0, 1
                        '16 Bit RAM
                        rlen = 7

                    Case &H8, &H9, 10
                        rlen = 6 + gAuftrag.Anzahl * 2
                    Case 27
                        rlen = 11
                End Select

                ' Send on the station's stream. The rethrow passes socket errors to the outer
                ' catch, which marks the slot for reconnect.
                If m_Modus Then
                    Try
                        stream = SK(gAuftrag.Station).SK.GetStream
                        stream.Write(sendh, 0, sendh.Length)
                        If DebugMode Then
                            Dim h As String = ""
                            For rercount = 0 To sendh.Length - 1
                                h = h & Hex(sendh(rercount)) & ";"
                            Next rercount
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]-> " & h, -2, MyArray)
                        End If
                    Catch ex As Exception
                        Throw
                    End Try
                Else
                    ' SendData_SERIELL swallows write errors, so in serial mode a failed send
                    ' shows up only as NO RESPONSE.
                    SendData_SERIELL(sendh)
                End If

            End If
            ' Write request: the same header layout, but byte 1 holds len2 - 2, byte 2 has flag
            ' 20h set, and the data words follow the two offset bytes.
            If gAuftrag.Auftragstyp = 3 Then
                rlen = 7
                ' Frame length is 7 header bytes, 2 per word and 2 checksum bytes, so Anzahl 2
                ' gives 13. VarTyp 1 or 2, and area 4, fix it at 10 bytes.
                Dim len2 As Integer = 9 + gAuftrag.Anzahl * 2
                If gAuftrag.VarTyp = 1 Or gAuftrag.VarTyp = 2 Then
                    '16Bit oder 32 Bit Integer
                    len2 = 10
                End If
                If gAuftrag.Datenbereich = &H4 Then
                    'Einzelschreiben 1 Wort
                    len2 = 10
                End If
                Dim sendh(len2 - 1) As Byte
                sendh(0) = &H45
                sendh(1) = CByte(len2 - 2)
                If gAuftrag.Datenbereich = &H4 Then sendh(1) = &H8
                Dim Crcb1 As Byte = 0
                Crcb1 = Crcb1 Or &H20
                sendh(2) = Crcb1
                Dim crcb2 As Byte = 0
                sendh(3) = crcb2
                Dim tb1 As Byte = CByte(gAuftrag.Datenbereich)
                sendh(4) = tb1
                Dim iOffset As Integer = gAuftrag.Offset
                ' The offset is changed per area: areas 0 and 1 cap it at 1, area 10 doubles it,
                ' and every other area sends 0.
                Select Case gAuftrag.Datenbereich
                    Case 0, 1
                        '16 Bit RAM Global / Lokal
                        If iOffset > 1 Then iOffset = 1
                    Case &H8, &H9
                        iOffset = 0
                    Case 10
                        iOffset = iOffset * 2
                    Case &H4, &H5, &H6, &H7
                        '2,4,8 Byte Data+Attribute
                        iOffset = 0
                    Case Else
                        iOffset = 0
                End Select

                ' Unlike the read frame, the offset goes low byte first: area 10 with Offset 3
                ' sends 06h, 00h.
                Dim bb() As Byte = BitConverter.GetBytes(iOffset)
                sendh(5) = bb(0)
                sendh(6) = bb(1)
                Dim datas1 As Integer = 7
                ' Words come from MyArray(30) onward, low byte first, and area 4 sends only the
                ' low byte of each word. Area 4 with Anzahl 1 puts the low byte in byte 7 and the
                ' checksum in bytes 8 and 9.
                For rercount = 0 To gAuftrag.Anzahl - 1
                    Dim b1, b2 As Byte
                    I2B(MyArray(30 + rercount), b1, b2)
                    sendh(datas1) = b1
                    datas1 = datas1 + 1
                    If gAuftrag.Datenbereich <> &H4 Then
                        sendh(datas1) = b2
                        datas1 = datas1 + 1
                    End If
                Next rercount
                Dim crclow() As Byte
                ReDim crclow(1)
                ' Same checksum rule as the read frame: it covers bytes 1 to len2 - 3, and the
                ' high then low byte go in the last two slots.
                crclow = modbus_crc_16(1, sendh, sendh.Length - 2)
                sendh(sendh.Length - 2) = crclow(1)
                sendh(sendh.Length - 1) = crclow(0)
                If m_Modus Then
                    Try
                        stream = SK(gAuftrag.Station).SK.GetStream
                        stream.Write(sendh, 0, sendh.Length)
                        If DebugMode Then
                            Dim h As String = ""
                            For rercount = 0 To sendh.Length - 1
                                h = h & Hex(sendh(rercount)) & ";"
                            Next rercount
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]-> " & h, -2, MyArray)
                        End If
                    Catch ex As Exception
                        Throw
                    End Try
                Else
                    SendData_SERIELL(sendh)
                End If
            End If

            ' Poll for the reply. z2 counts changes of the wall-clock second, so the wait ends at
            ' the third change (somewhere between 2 and 3 seconds) or as soon as rlen bytes have
            ' arrived.
            Dim z1 As Integer = Second(Now)
            Dim z2 As Int32 = 0
            Dim rodabei As Boolean = False
            Do
                If m_Modus Then
                    GetTCPBuffer()
                Else
                    GetBuffer()
                End If
                If z1 <> Second(Now) Then
                    z1 = Second(Now)
                    z2 = z2 + 1
                End If

                ' A 7-byte reply that starts with 65h and has flag bit 0 set is an error answer.
                ' It is caught here so the loop does not wait out the timeout for more bytes.
                If bAnzahl = 7 And rlen >= bAnzahl Then
                    'Wenn nur kleine Warnung kommt beim Schreiben
                    If bBuffer(0) = &H65 Then
                        Dim flag1 As Byte = bBuffer(2)
                        If (flag1 And &H1) Then
                            'Fehlermeldung
                            Dim errorcode As Byte = bBuffer(4)
                            ' Error codes 0 to 11 get a text, and any other code is reported with
                            ' an empty text.
                            Dim Fehlertext As String = ""
                            Select Case errorcode
                                Case 0
                                    Fehlertext = "NO ERROR"
                                Case 1
                                    Fehlertext = "NO ANSWER"
                                Case 2
                                    Fehlertext = "CONT_CTRL"
                                Case 3
                                    Fehlertext = "CONT_SEG"
                                Case 4
                                    Fehlertext = "CONT_OBJ"
                                Case 5
                                    Fehlertext = "CONT_INST"
                                Case 6
                                    Fehlertext = "UNKNOWN OBJECT"
                                Case 7
                                    Fehlertext = "UNKNOWN COMMAND"
                                Case 8
                                    Fehlertext = "UNKNOWN NET ID"
                                Case 9
                                    Fehlertext = "NET ID NOT ALLOWED"
                                Case 10
                                    Fehlertext = "INSTANCE NOT VALID"
                                Case 11
                                    Fehlertext = "NO CONT AVAILABLE"
                            End Select
                            ' Reported without AuftragFertig; MyArray(25) = 0 signals that no
                            ' values came back.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR CODE:" & errorcode.ToString & " =" & Fehlertext, 10000, MyArray)
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            MyArray(25) = 0
                            Ergebnis = ""
                            Exit Sub
                        End If
                    End If
                End If
                ' Sleep(1) yields between polls. In serial mode, DataReceived may also fill
                ' bBuffer in the meantime.
                If (bAnzahl = 0 Or bAnzahl < rlen) And z2 < 3 Then
                    Sleep(1)
                Else
                    Exit Do
                End If
            Loop


            ' A reply counts only if at least rlen bytes arrived, and any extra bytes are ignored.
            If bAnzahl > 0 And bAnzahl >= rlen Then

                If gAuftrag.Auftragstyp = 3 Then
                    If bAnzahl > 4 Then
                        If bBuffer(0) = &H65 Then
                            Dim flag1 As Byte = bBuffer(2)
                            If (flag1 And &H1) Then
                                'Fehlermeldung
                                Dim errorcode As Byte = bBuffer(4)
                                Dim Fehlertext As String = ""
                                Select Case errorcode
                                    Case 0
                                        Fehlertext = "NO ERROR"
                                    Case 1
                                        Fehlertext = "NO ANSWER"
                                    Case 2
                                        Fehlertext = "CONT_CTRL"
                                    Case 3
                                        Fehlertext = "CONT_SEG"
                                    Case 4
                                        Fehlertext = "CONT_OBJ"
                                    Case 5
                                        Fehlertext = "CONT_INST"
                                    Case 6
                                        Fehlertext = "UNKNOWN OBJECT"
                                    Case 7
                                        Fehlertext = "UNKNOWN COMMAND"
                                    Case 8
                                        Fehlertext = "UNKNOWN NET ID"
                                    Case 9
                                        Fehlertext = "NET ID NOT ALLOWED"
                                    Case 10
                                        Fehlertext = "INSTANCE NOT VALID"
                                    Case 11
                                        Fehlertext = "NO CONT AVAILABLE"
                                End Select
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR WRITE CODE:" & errorcode.ToString & " =" & Fehlertext, 10000, MyArray)
                                ' A write error ends the job without DRANETRA_AuftragFertig; the
                                ' host gets only the DRANETRA_Fehler report.
                                gAuftrag.Anzahl = 0
                                Exit Sub
                            Else
                                ' Without the error flag, all Anzahl words count as written. If
                                ' the first reply byte is not 65h, MyArray(25) keeps the count
                                ' copied in from the job.
                                MyArray(25) = gAuftrag.Anzahl
                            End If
                        End If

                    End If
                End If

                If gAuftrag.Auftragstyp = 2 Then
                    ' Read replies must start with 65h. Any other first byte leaves the data words
                    ' in MyArray untouched, yet still reaches AuftragFertig.
                    If bBuffer(0) = &H65 Then
                        Dim bcounter As Byte = bBuffer(1) - 4
                        Dim flag1 As Byte = bBuffer(2)
                        Dim flag2 As Byte = bBuffer(3)
                        If (flag1 And &H1) Then

                        Else
                            'Die Daten mittels Pointer array kopieren
                            Dim bufferindex As Int32 = 4
                            Dim t1er, t2er As Byte

                            ' Data starts at byte 4 with two bytes per word, low byte first, so
                            ' 34h, 12h gives 1234h. Positions at or beyond bAnzahl, or from rlen -
                            ' 2 on (the checksum), read as 0. With rlen 14 and Anzahl 4, bytes 4
                            ' to 11 are used.
                            For rercount = 0 To gAuftrag.Anzahl - 1
                                t1er = 0
                                t2er = 0
                                If ((bufferindex < bAnzahl) And (bufferindex < rlen - 2)) Then t1er = bBuffer(bufferindex)
                                bufferindex = bufferindex + 1
                                If ((bufferindex < bAnzahl) And (bufferindex < rlen - 2)) Then t2er = bBuffer(bufferindex)
                                bufferindex = bufferindex + 1
                                MyArray(30 + rercount) = B2I(t2er, t1er)
                            Next
                            MyArray(25) = gAuftrag.Anzahl
                        End If
                        ' A read error is logged, but DRANETRA_AuftragFertig below is still called.
                        ' MyArray(25) then keeps the value copied in from the job.
                        If (flag1 And &H1) Then
                            'Fehlermeldung
                            Dim errorcode As Byte = bBuffer(4)
                            Dim Fehlertext As String = ""
                            Select Case errorcode
                                Case 0
                                    Fehlertext = "NO ERROR"
                                Case 1
                                    Fehlertext = "NO ANSWER"
                                Case 2
                                    Fehlertext = "CONT_CTRL"
                                Case 3
                                    Fehlertext = "CONT_SEG"
                                Case 4
                                    Fehlertext = "CONT_OBJ"
                                Case 5
                                    Fehlertext = "CONT_INST"
                                Case 6
                                    Fehlertext = "UNKNOWN OBJECT"
                                Case 7
                                    Fehlertext = "UNKNOWN COMMAND"
                                Case 8
                                    Fehlertext = "UNKNOWN NET ID"
                                Case 9
                                    Fehlertext = "NET ID NOT ALLOWED"
                                Case 10
                                    Fehlertext = "INSTANCE NOT VALID"
                                Case 11
                                    Fehlertext = "NO CONT AVAILABLE"
                                Case 20
                                    Fehlertext = "OBJECT NOT WRITEABLE"
                            End Select
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR Read CODE:" & errorcode.ToString & " =" & Fehlertext, 10000, MyArray)
                        End If
                    End If
                End If

            Else
                ' With no reply or a short one, the host gets only DRANETRA_Fehler, not
                ' DRANETRA_AuftragFertig.
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                ' Type 2 is reported as a read. Every other type, including unknown types that
                ' sent nothing, is reported as a write together with the number of bytes received.
                If gAuftrag.Auftragstyp = 2 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "NO RESPONSE READ", 10000, MyArray)
                Else
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "NO RESPONSE WRITE " & bAnzahl.ToString, 10000, MyArray)
                End If
                Exit Sub
            End If

            ' In debug mode the raw reply is echoed with code -2.
            If DebugMode Then
                Dim h As String = ""
                For rercount = 0 To bAnzahl - 1
                    h = h & Hex(bBuffer(rercount)) & ";"
                Next
                If gAuftrag.Auftragstyp = 2 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]<- " & h, -2, MyArray)
                End If
                If gAuftrag.Auftragstyp = 3 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]<- " & h, -2, MyArray)
                End If
            End If
            ' Only type, GR and PV are stamped again. The rest of MyArray is what the job copied
            ' in, plus the decoded words.
            MyArray(1) = gAuftrag.Auftragstyp
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Ergebnis = ""


        Catch ex As Exception

            ' An unexpected exception (port text, send failure, CByte overflow) is reported with
            ' code 10009. The slot is then marked for reconnect, and ConnectionError sends the
            ' job-0 report.
            Ergebnis = ex.Message
            Fehlercounter = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "gfG: " & z1.ToString & " " & Ergebnis, 10000 + Fehlercounter, MyArray)

            Try

                SK(gAuftrag.Station).Status = 0
            Catch
            End Try
            ConnectionError()
            pStatus = False
            Exit Sub

        End Try
        Ergebnis = ""

    End Sub


    ''' <summary>
    ''' Combines two bytes into a signed 16-bit value, with Byte2 as the low byte and Byte1 as the
    ''' high byte on a little-endian machine. B2I(12h, 34h) gives 1234h, and values from 8000h up
    ''' come out negative.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim arr() As Byte = New Byte(2) {}
        arr(0) = Byte2
        arr(1) = Byte1
        B2I = BitConverter.ToInt16(arr, 0)
    End Function

    ''' <summary>
    ''' The inverse of B2I: on a little-endian machine, bWert1 gets the low byte and bWert2 the high
    ''' byte, so 1234h gives 34h, 12h.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim arr() As Byte = New Byte(2) {}
        arr = BitConverter.GetBytes(iWert)
        bWert1 = arr(0)
        bWert2 = arr(1)
    End Sub


    ''' <summary>
    ''' Returns the hex text padded to two digits, so 10 gives 0A.
    ''' </summary>
    Function ByteToHex(ByVal b As Integer) As String
        On Error Resume Next
        ByteToHex = Hex(b)
        If Len(ByteToHex) < 2 Then ByteToHex = "0" & ByteToHex
    End Function
    Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Called before each request and on reactivation. Setting bAnzahl to 0 is what matters,
    ''' because every reader appends at bAnzahl.
    ''' </summary>
    Sub LeereBuffer()
        Try
            Array.Clear(bBuffer, 0, 1024)
            bAnzahl = 0
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Clear Buffer:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Appends whatever the station's stream has ready to bBuffer without blocking. It reads only
    ''' when DataAvailable is True, and only for connected slots (Status 2).
    ''' </summary>
    Public Sub GetTCPBuffer()
        If SK(gAuftrag.Station).Status <> 2 Then Exit Sub
        If SK(gAuftrag.Station).SK Is Nothing Then
            GetTCPBuffer_Verriegelung = False
            Exit Sub
        End If
        ' Reentrancy guard, released again on every exit path below.
        If GetTCPBuffer_Verriegelung Then Exit Sub
        GetTCPBuffer_Verriegelung = True
        Dim gr As Short
        Dim bytecounter As Integer
        Dim BufferCount As Integer
        If DebugMode Then
        End If
        Try

            'hier Prüfen ob aktiv
            '2. Socket mit getstream nicht auflösen.
            stream = SK(gAuftrag.Station).SK.GetStream

            If (stream.DataAvailable) Then
                Dim Bytebuffer(1024) As Byte
                Dim sende_text As String = ""
                ' Read the first batch of the TcpServer response bytes.
                BufferCount = stream.Read(Bytebuffer, gr, Bytebuffer.Length)
                For bytecounter = 0 To BufferCount - 1
                    Try
                        If (bAnzahl + bytecounter < bBuffer.Length) Then
                            Dim z As Byte = Bytebuffer(bytecounter)
                            bBuffer(bAnzahl + bytecounter) = z
                        End If
                    Catch ex As Exception
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error GetTCPBuffer " & ex.ToString, -2, MyArray)
                    End Try
                Next bytecounter
                bAnzahl = bAnzahl + BufferCount
                If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length

                GetTCPBuffer_Verriegelung = False
            End If

        Catch ex As Exception

            ' A stream error marks the slot for reconnect on the next job. The poll that is
            ' running simply sees no more data.
            GetTCPBuffer_Verriegelung = False
            SK(gAuftrag.Station).Status = 0
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error GetTCPBuffer " & ex.ToString, -2, MyArray)
            End If
        End Try
        GetTCPBuffer_Verriegelung = False
        If DebugMode Then
        End If
    End Sub


    ''' <summary>
    ''' Writes the whole frame in one call. Exceptions are swallowed, so callers cannot tell a
    ''' failed write from a device that does not answer.
    ''' </summary>
    Private Sub SendData_SERIELL(ByRef InByte As Byte())

        Try
            SerialPort.Write(InByte, 0, InByte.Length)


            If DebugMode Then
                Dim h As String = ""
                Dim rercount As Integer
                For rercount = 0 To InByte.Length - 1
                    h = h & Hex(InByte(rercount)) & ";"
                Next rercount
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R[" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "]-> " & h, -2, MyArray)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves all bytes the serial driver holds into bBuffer at bAnzahl. It is called both from the
    ''' polling loop and from DataReceived on another thread, and the flag is checked and set inside
    ''' SyncLock so only one caller copies at a time.
    ''' </summary>
    Private Sub GetBuffer()
        SyncLock Me
            If GetSeriellBuffer_Verriegelung Then Exit Sub
            GetSeriellBuffer_Verriegelung = True
        End SyncLock
        Try
            If SerialPort.IsOpen() = False Then
                GetSeriellBuffer_Verriegelung = False
                Exit Sub
            End If
            Dim ba3 As Integer
            ba3 = SerialPort.BytesToRead()
            If ba3 = 0 Then
                GetSeriellBuffer_Verriegelung = False
                Exit Sub
            End If
            ' The local SERBuffer and SerbAnzahl hide the public fields of the same names, which
            ' are left unchanged.
            Dim SERBuffer(ba3 - 1) As Byte
            Dim SerbAnzahl As Integer
            SerbAnzahl = SerialPort.Read(SERBuffer, 0, ba3)

            If (SerbAnzahl > 0) Then
                Dim bcounter As Integer
                Dim b1 As Byte
                For bcounter = 0 To SerbAnzahl - 1
                    Try
                        If (bAnzahl + bcounter < bBuffer.Length) Then
                            b1 = SERBuffer(bcounter)
                            bBuffer(bAnzahl + bcounter) = b1
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
                bAnzahl = bAnzahl + SerbAnzahl
                ' Same capping rule as in GetTCPBuffer: overflow bytes are dropped and the count
                ' is clamped to 1025.
                If (bAnzahl > bBuffer.Length) Then bAnzahl = bBuffer.Length
            End If

            GetSeriellBuffer_Verriegelung = False
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR GetBuffer:" & ex.ToString, -2, MyArray)
            GetSeriellBuffer_Verriegelung = False
        End Try
        GetSeriellBuffer_Verriegelung = False
    End Sub


    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        ' Pulls bytes in as soon as the driver signals, so the polling loop in GoForGold finds
        ' them already counted.
        GetBuffer()
    End Sub

    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
        ' Logs only in debug mode. The 50 ms pause blocks the event thread.
        Sleep(50)
    End Sub

    ''' <summary>
    ''' Waits Threadconnection_Waittime × 10 ms in 10 ms steps and skips the remaining sleeps once
    ''' EVENT_THREAD_beenden is set. It then calls ConnectionError only if shutdown was not
    ''' requested; with a value of 50 the wait is about half a second.
    ''' </summary>
    Sub Thread_ConnectionError()
        Try
            Dim i As Integer
            For i = 1 To Threadconnection_Waittime
                If EVENT_THREAD_beenden = False Then System.Threading.Thread.Sleep(10)
            Next
            If EVENT_THREAD_beenden = False Then
                ConnectionError()
            End If
            Event_Status_Enabled = False
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Thread_ConnectionError:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a failure to the host as a finished job with number 0. It sets MyArray(1) = 2
    ''' and MyArray(25) = 1, and fills GR/PV from StatusGR/Statuspv (-1 unless set). MyArray(30)
    ''' is 1 if pStatus is True, else 0. It also clears BinNochDran so that DRANETRA_Auftrag accepts
    ''' the next job.
    ''' </summary>
    Public Sub ConnectionError()
        ' The static counter keeps its value between calls. In serial mode the port is closed and
        ' reopened only on every eleventh failure, so single failures do not reset it.
        Static Reopen_Counter As Integer
        Try
            MyArray(1) = 2
            MyArray(25) = 1              'FEHLER Tritt auf
            MyArray(13) = StatusGR
            MyArray(14) = Statuspv
            If pStatus = False Then
                MyArray(30) = 0
                p_errorcounter = p_errorcounter + 1
                If p_errorcounter > 30000 Then
                    p_errorcounter = 300000
                End If

                ' TCP: closing the client and setting Status 0 makes the next GoForGold build a
                ' new TcpClient.
                If m_Modus Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error status, close and re-opening tcp stack", 0, MyArray)
                    SK(gAuftrag.Station).Status = 0
                    Try    'schliessen macht was der Run frei macht
                        If IsNothing(SK(gAuftrag.Station).SK) = False Then SK(gAuftrag.Station).SK.Close()
                    Catch
                    End Try
                Else
                    Reopen_Counter = Reopen_Counter + 1
                    ' After more than 10 failures the code clears the buffer, closes the port,
                    ' waits 1.5 s and reopens it. Errors from Close or Open are ignored, and the
                    ' next job's Open in GoForGold retries.
                    If Reopen_Counter > 10 Then
                        Reopen_Counter = 0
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
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Status =" & pStatus.ToString, 0, MyArray)
            ' Reported with job number 0 instead of m_AuftragNR, using the MyArray fields set
            ' above.
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)
            Ergebnis = ""

            BinNochDran = False

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR Thread_ConnectionError:" & ex.ToString, -2, MyArray)
            Ergebnis = ""
            BinNochDran = False
        End Try

    End Sub

    ''' <summary>
    ''' Table-driven 16-bit checksum over Buff(Offset) to Buff(Länge - 1). Each byte is XORed with
    ''' the high accumulator to form the table index; the new high byte is the old low byte XOR
    ''' aCRCHi(index), and the new low byte is aCRCLo(index). The result has the low accumulator at
    ''' index 0 and the high one at 1. If Offset ≥ Länge, both bytes are 0.
    ''' </summary>
    Private Function modbus_crc_16(ByVal Offset As Int32, ByRef Buff() As Byte, ByVal Länge As Int32) As Byte()
        Dim CRCHi As Byte = 0
        Dim CRCLo As Byte = 0
        Dim i As Int32 = Offset
        Dim Index As Byte
        While i <= Länge - 1
            Index = CRCHi Xor Buff(i)
            CRCHi = CRCLo Xor aCRCHi(Index)
            CRCLo = aCRCLo(Index)
            i = i + 1
        End While
        Dim t(1) As Byte
        t(1) = CRCHi
        t(0) = CRCLo
        modbus_crc_16 = t
    End Function

    ''' <summary>
    ''' Must be set before any other call, because every report in the class goes through it.
    ''' </summary>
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
            DRANETRA_Version = Version
        End Get
    End Property


    ''' <summary>
    ''' Sets up the channel from the host's init array and writes a status code into iVKKInit(9): 0
    ''' means ready, 1000 means a COM number outside 1 to 99, 10012 means an unsupported baud code
    ''' (and iVKKInit(0) is cleared), and 1007 means the port did not open. Index 7 = 1 selects TCP,
    ''' where nothing is opened until the first job, and bit 0 of index 19 turns on debug output.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Dim ErrorMessage As String
        Try
            m_KanalNR = KanalNR
            If iVKKInit(19) And 1 Then
                DebugMode = True
            End If
            Fehlertoleranz = iVKKInit(4) + 1
            If iVKKInit(7) = 1 Then
                m_Modus = True
                iVKKInit(9) = 0
            Else
                m_Modus = False
                If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                    iVKKInit(9) = 1000
                    Exit Sub
                Else
                    ' Index 1 is the COM number, so 3 gives COM3. An open port is closed first and
                    ' given 500 ms before it is set up again.
                    SerialPort.PortName = "COM" & iVKKInit(1).ToString()
                    If SerialPort.IsOpen Then SerialPort.Close()
                    Sleep(500)
                    ' Index 5 holds the baud rate divided by 10 and truncated: 960 gives 9600 and
                    ' 11 gives 110.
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
                            iVKKInit(0) = 0
                            iVKKInit(9) = 10012
                            Exit Sub
                    End Select
                    SerialPort.Parity = System.IO.Ports.Parity.None
                    SerialPort.DataBits = 8
                    SerialPort.StopBits = System.IO.Ports.StopBits.One
                    SerialPort.Handshake = System.IO.Ports.Handshake.None
                    SerialPort.DtrEnable = True
                    SerialPort.RtsEnable = True
                    SerialPort.WriteBufferSize = 640
                    SerialPort.ReadBufferSize = 640
                    SerialPort.DiscardNull = False
                    ' 1007 is set before Open, so if Open throws, the catch leaves 1007 in place
                    ' for the host.
                    iVKKInit(9) = 1007
                    SerialPort.Open()
                    If SerialPort.IsOpen = False Then
                        iVKKInit(9) = 1007
                    Else
                        iVKKInit(9) = 0
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, SerialPort.PortName & " open", -2, MyArray)
                    End If
                End If
            End If


        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_INIT:" & ex.ToString, -2, MyArray)
            ErrorMessage = ""
            ErrorMessage = ex.ToString()
            ErrorMessage &= " "
        End Try

    End Sub

    ''' <summary>
    ''' Accepts one job and runs it on the caller's thread through GoForGold. While an earlier job
    ''' is still marked as running, calls are turned away after a 10 ms pause until ten changes of
    ''' the wall-clock second have been seen across such calls. The stuck job is then treated as
    ''' abandoned: it is logged as reaktiviert, the buffer is cleared and the new job runs.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Static BinNochDran_Cnt As Integer
        Static BinNochDran_Sekunde As Integer
        Dim i2 As Int16
        Try
            'Auftrag entgegennehmen und Rückmeldung

            If BinNochDran Then

                ' BinNochDran_Cnt is reset only on reactivation, so second changes seen during
                ' earlier busy periods also count toward the ten.
                If BinNochDran_Sekunde <> VB.Second(Now()) Then
                    BinNochDran_Sekunde = VB.Second(Now())
                    BinNochDran_Cnt = BinNochDran_Cnt + 1
                End If
                If BinNochDran_Cnt < 10 Then
                    Sleep(10)
                    Return
                End If

                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "reaktiviert", -2, MyArray)
                BinNochDran_Cnt = 0
                LeereBuffer()
            End If
            BinNochDran = True

            m_AuftragNR = AuftragNR
            ' Job array layout read here: 1 is the type (2 read, 3 write), 13/14 are GR/PV, 15 is
            ' VarTyp, 22 the station, 23 the data area, 24 the offset, 25 the word count, and 30
            ' onward the values.
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            If IsNothing(sTopicName) Then sTopicName = ""
            ' A null name becomes an empty string. TopicName carries the TCP port for GoForGold.
            gAuftrag.TopicName = sTopicName
            If IsNothing(sGlobalName) Then sGlobalName = ""
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.SendeString = ""
            gAuftrag.Wert = iVKKDat(30)
            gAuftrag.Auftragstyp = iVKKDat(1)
            ' Other job types skip the copy; GoForGold then sends nothing and reports NO RESPONSE
            ' WRITE after the timeout.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    ' Reads copy entries 0 to 286 into MyArray, so iVKKDat needs at least 287
                    ' entries.
                    For i2 = 0 To 29
                        MyArray(i2) = iVKKDat(i2)
                    Next
                    For i2 = 30 To 286
                        MyArray(i2) = iVKKDat(i2)
                    Next

                Case 3
                    If sGlobalName = "" Then


                    End If
                    ' Writes copy the whole array, which must not exceed MyArray's 301 entries.
                    ' The words to write are taken from index 30 on.
                    For i2 = 0 To UBound(iVKKDat)
                        MyArray(i2) = iVKKDat(i2)
                    Next
            End Select
            ' Bit 0 of entry 29 sets the debug mode per job and overrides the setting from
            ' DRANETRA_INIT.
            If iVKKDat(29) And 1 Then
                DebugMode = True
            Else
                DebugMode = False
            End If


            ' Runs the whole job on the caller's thread. BinNochDran is cleared afterwards even
            ' when GoForGold exits early.
            GoForGold()
            BinNochDran = False
        Catch ex As Exception
            BinNochDran = False
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_Auftrag:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the channel. It sets EVENT_THREAD_beenden so Thread_ConnectionError stops waiting,
    ''' then closes every socket slot in TCP mode or the serial port otherwise.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            EVENT_THREAD_beenden = True
            Dim i As Int32
            If m_Modus Then
                Sleep(120)

                ' Closes socket slots 0 to 256.
                For i = 0 To 256
                    If Not IsNothing(SK(i).SK) Then
                        Try
                            SK(i).SK.Close()
                        Catch ex As Exception
                        End Try

                        Try
                            SK(i).SK = Nothing
                        Catch ex As Exception
                        End Try
                    End If

                Next i
            Else
                ' Closing the serial port stops DataReceived events. A later job would reopen it
                ' through GoForGold.
                If SerialPort.IsOpen Then
                    SerialPort.Close()
                    Sleep(50)
                End If
            End If
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR DRANETRA_Beenden:" & ex.ToString, -2, MyArray)
        End Try
    End Sub

End Class
