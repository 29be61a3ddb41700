' Reads one data area of a device per call, over TCP or a serial port, and returns it as Short
' values. SendRequestGetResponse builds a five-byte request from gAuftrag.Datenbereich and sends
' it through Stream or SerialPort, as m_Modus_TCP chooses. It then waits up to TimeoutRead ms for
' an answer whose byte 1 gives its length, checks that bytes 2 and 3 echo the request, and decodes
' the payload; text areas are passed to StringToInt16. gAuftrag must be filled before each call.
' Every log line and error goes to m_DRANETRA_Status.DRANETRA_Fehler under m_KanalNR, and TCP I/O
' errors clear initDone.
Imports System.Net.Sockets
Imports System.Threading.Thread

Partial Public Class DRANETRA_Type

    Private incoming(300) As Short
    Private m_AuftragNR As Short
    Private Const Version As String = "Bicker UPSI v1.0.1"
    ''' <summary>
    ''' m_KanalNR is the first argument of every DRANETRA_Fehler call in this file, so all log lines
    ''' and error codes from one instance carry the same channel number.
    ''' </summary>
    Private m_KanalNR As Short
    ''' <summary>
    ''' In this file initDone is only ever cleared: at its declaration and on the two TCP I/O
    ''' failures in SendRequestGetResponse.
    ''' </summary>
    Public initDone As Boolean = False
    Private Fehlertoleranz As Short
    Private Zeile As Short
    Private Counter As Integer = 0


    'für Name Auflösung:
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    'TCP Comm
    Private TCPClient As TcpClient
    ''' <summary>
    ''' SendRequestGetResponse does all TCP reads and writes through Stream and assumes it is open
    ''' whenever m_Modus_TCP is True. An exception from it outside the inner Try blocks ends up in
    ''' the outer handler as error 550.
    ''' </summary>
    Private Stream As NetworkStream
    ''' <summary>
    ''' The whole response, from the first wait to the last byte, must arrive within this many
    ''' milliseconds. This holds for TCP and serial.
    ''' </summary>
    Private TimeoutRead As Integer = 1000 'von UPSI übernommen

    'serial 
    Public WithEvents SerialPort As New System.IO.Ports.SerialPort
    Private starting As Boolean = True


    'für Modus Umschaltung auf TCP-Server oder Serial PortName
    Private IP As String
    Private Port As Integer
    ''' <summary>
    ''' Picks the branch in SendRequestGetResponse. True uses Stream with 10 ms polling steps and
    ''' False uses SerialPort with 100 ms steps. Request bytes, answer checks and decoding are the
    ''' same for both.
    ''' </summary>
    Private m_Modus_TCP As Boolean
    Private Punkt As Boolean 'Auswahl des Dezimalseparator: für Punkt=true, für Komma=false
    Private ErrorStatus As Boolean = False
    Private ErrorNumber As Short
    Private FehlerMeldung As String
    ''' <summary>
    ''' The request that SendRequestGetResponse serves, which must be set before each call.
    ''' Datenbereich chooses the request bytes and the decoder, Offset picks the block of area 48,
    ''' and GR and PV appear only in log and error texts.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short, GlbAnzahl As Short
    ''' <summary>
    ''' Gates only the two timeout reports, 10999 and 10998. Every other failure is reported
    ''' whatever its value, and a timeout still returns Nothing either way.
    ''' </summary>
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean
    ''' <summary>
    ''' VB array declarations give the last index, not the length, so FehlerStation holds 257
    ''' entries (0 to 256), Verbindung below holds 256 (0 to 255), and incoming above holds 301.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType '128 to 1
    Public Verbindung(255) As VerbindungType


    Private DataReceivedSeriell As Boolean = False

    ''' <summary>
    ''' Sends one read request for gAuftrag.Datenbereich and decodes the answer. On any failure it
    ''' reports through DRANETRA_Fehler and returns Nothing. Codes: 400 write, 401 and 415 read, 10999
    ''' and 10998 timeouts (logged only in debug mode), 1400 + area command mismatch, 1500 + area
    ''' too short or unknown, 500 decode error, 550 anything else.
    ''' </summary>
    Private Function SendRequestGetResponse() As Short()
        ' The default two elements are used by areas 3 to 5. Single-value areas shrink the array
        ' to one element, and area 48 grows it to 6 or 36.
        Dim myResult(1) As Short
        ' The outer Try turns any exception not handled by an inner block into error 550, for
        ' example one raised while waiting for the first byte or while building a log line. The
        ' function then returns Nothing instead of throwing to its caller.
        Try
            ' The request is five bytes: a fixed 1 first and a fixed 4 last, with three
            ' area-specific bytes in between.
            Dim SendBuffer(4) As Byte
            ' Bytes 0, 1 and 4 are the same for every area; only bytes 2 and 3 select what is
            ' read. For area 0 the request is 01 03 01 62 04 in hex, since 98 is hex 62.
            SendBuffer(0) = 1
            SendBuffer(4) = 4
            ' Build failures are caught here and reported as 512, so they never reach the 550
            ' handler.
            Try
                ' Bytes 2 and 3 of each request must come back in bytes 2 and 3 of the answer, as
                ' checked by the second Select below. A new area needs entries in both Select
                ' blocks, and DRANETRA_Auftrag passes only areas 0 to 48.
                Select Case gAuftrag.Datenbereich
                    ' Areas 0 to 2 share byte 2 = 1 and use 98, 99 and 100 as byte 3. All three
                    ' are answered with text.
                    Case 0
                        ' Byte 1 is 3 for every area; only bytes 2 and 3 differ.
                        SendBuffer(1) = 3
                        SendBuffer(2) = 1
                        SendBuffer(3) = 98
                    Case 1
                        SendBuffer(1) = 3
                        SendBuffer(2) = 1
                        SendBuffer(3) = 99
                    Case 2
                        SendBuffer(1) = 3
                        SendBuffer(2) = 1
                        SendBuffer(3) = 100
                    ' Areas 3 to 5 share byte 2 = 2, with byte 3 counting up from 0. Each answer
                    ' carries two Int16 values.
                    Case 3
                        SendBuffer(1) = 3
                        SendBuffer(2) = 2
                        SendBuffer(3) = 0
                    Case 4
                        SendBuffer(1) = 3
                        SendBuffer(2) = 2
                        SendBuffer(3) = 1
                    Case 5
                        SendBuffer(1) = 3
                        SendBuffer(2) = 2
                        SendBuffer(3) = 2
                    ' Areas 6 to 11 share byte 2 = 3, and byte 3 takes 32, 27, 37, 39, 40 and 41
                    ' in that order. Each answer carries one Int16.
                    Case 6
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 32
                    Case 7
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 27
                    Case 8
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 37
                    Case 9
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 39
                    Case 10
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 40
                    Case 11
                        SendBuffer(1) = 3
                        SendBuffer(2) = 3
                        SendBuffer(3) = 41
                    ' Areas 12 to 29 use byte 2 = 4 and areas 30 to 47 use byte 2 = 5. Both groups
                    ' use the same byte-3 sequence: 8, 9, 10, 13, 17, 19, 23, 24, 25, 27, 28, 32,
                    ' 33, 60, 61, 62, 63, 79. So area n + 18 sends the same byte 3 as area n; for
                    ' example, areas 15 and 33 both send 13.
                    Case 12
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 8
                    Case 13
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 9
                    Case 14
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 10
                    Case 15
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 13
                    Case 16
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 17
                    Case 17
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 19
                    Case 18
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 23
                    Case 19
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 24
                    Case 20
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 25
                    Case 21
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 27
                    Case 22
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 28
                    ' Areas 23 and 24, with byte 3 = 32 and 33, are the text areas of the byte-2 =
                    ' 4 group. Areas 41 and 42 send the same byte-3 values with byte 2 = 5.
                    Case 23
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 32
                    Case 24
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 33
                    Case 25
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 60
                    Case 26
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 61
                    Case 27
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 62
                    Case 28
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 63
                    Case 29
                        SendBuffer(1) = 3
                        SendBuffer(2) = 4
                        SendBuffer(3) = 79
                    ' Area 30 starts the byte-2 = 5 group. It sends the same byte 3 as area 12,
                    ' but its answer is returned raw, without the 2731 offset that area 12
                    ' applies.
                    Case 30
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 8
                    Case 31
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 9
                    Case 32
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 10
                    Case 33
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 13
                    Case 34
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 17
                    Case 35
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 19
                    Case 36
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 23
                    Case 37
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 24
                    Case 38
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 25
                    Case 39
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 27
                    Case 40
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 28
                    Case 41
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 32
                    Case 42
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 33
                    Case 43
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 60
                    Case 44
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 61
                    Case 45
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 62
                    Case 46
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 63
                    Case 47
                        SendBuffer(1) = 3
                        SendBuffer(2) = 5
                        SendBuffer(3) = 79
                    ' Area 48 is the only area with byte 2 = 7. Its answer carries several 10-byte
                    ' blocks, which the decoder splits according to gAuftrag.Offset.
                    Case 48
                        SendBuffer(1) = 3
                        SendBuffer(2) = 7
                        SendBuffer(3) = 0
                End Select
            Catch ex As Exception
                ' Execution continues after this report. The request is still logged and sent with
                ' whatever bytes had been set by then.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error building request", 512, MyArray)
            End Try

            ' GR and PV only label the log line; they are not part of the request bytes.
            Dim LogText As String = "--> READ (" & gAuftrag.GR & "/" & gAuftrag.PV & "):"
            ' For example, the request for area 6, where byte 3 is 32 (hex 20), is logged as "1 3
            ' 3 20 4".
            For n As Integer = 0 To SendBuffer.Length - 1
                ' Hex writes each byte without a leading zero, e.g. 10 is logged as "A".
                LogText = LogText & " " & Hex(SendBuffer(n))
            Next
            ' Log lines use the same DRANETRA_Fehler call as errors, with Nothing as the code. The
            ' request is logged before it is sent, so the log shows it even when the send then
            ' fails.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, LogText, Nothing, MyArray)

            ' Up to 501 bytes. Byte 1 of an answer is at most 255, so a complete answer takes at
            ' most 257. In the TCP branch this buffer first serves as scratch space for draining
            ' stale input.
            Dim RecBuffer(500) As Byte
            ' Ends as the number of answer bytes received: the two header bytes plus at least the
            ' length that byte 1 declares.
            Dim count As Integer = 0
            ' Both branches leave the same state for the decoder: RecBuffer trimmed to exactly
            ' count bytes, with byte 1 holding the declared payload length.
            If m_Modus_TCP Then
                ' An IOException on write marks the link as down, so the next request reconnects.
                ' This request is not retried.
                Try
                    ' Bytes still waiting from an earlier exchange, such as a late answer to a
                    ' request that timed out, are read and dropped. Otherwise they would be taken
                    ' as the answer to this request.
                    Do While Stream.DataAvailable
                        Stream.Read(RecBuffer, 0, RecBuffer.Length)
                    Loop
                    Stream.Write(SendBuffer, 0, SendBuffer.Length)
                Catch ex As System.IO.IOException
                    ' Code 400 is used for a failed write on both transports; only here, on TCP,
                    ' does it also clear initDone.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connection broken --> try to reconnect", 400, MyArray)
                    initDone = False
                    Return Nothing
                End Try
                ' StartTime is taken after the write. Both loops below measure against it, so the
                ' first byte and the rest share one budget of TimeoutRead ms.
                Dim StartTime As DateTime = Now
                ' The wait sleeps 10 ms before each check, so with TimeoutRead at 1000 the first
                ' byte is polled about 100 times before the 10999 timeout.
                Do While Not Stream.DataAvailable
                    Sleep(10)
                    If (Now - StartTime).TotalMilliseconds > TimeoutRead Then
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout Read", 10999, MyArray)
                        Return Nothing
                    End If
                Loop
                Try
                    ' The first two bytes are read on their own. Byte 1 is the length the
                    ' following loop waits for.
                    count = Stream.Read(RecBuffer, 0, 2)
                    Dim ReadStart As DateTime = Now
                    ' Keeps reading until count reaches the value of byte 1 plus the two bytes
                    ' before it. Each read appends at the current count.
                    Do While count < RecBuffer(1) + 2
                        Sleep(10)
                        If Stream.DataAvailable Then
                            ' For example, if byte 1 is 4, the loop runs until count is at least
                            ' 6. If three more bytes arrive first, count becomes 5, and the next
                            ' read writes from index 5, asking for up to 4 bytes.
                            count = count + Stream.Read(RecBuffer, count, RecBuffer(1))
                        End If
                        ' Because this check uses StartTime rather than ReadStart, a slow first
                        ' byte leaves less time for the rest. If the header took 900 ms, the
                        ' remaining bytes must arrive within about 100 ms.
                        If (Now - StartTime).TotalMilliseconds > TimeoutRead Then
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout Read - incomplete data package", 10998, MyArray)
                            Return Nothing
                        End If
                    Loop
                    ' RecBuffer is trimmed to the bytes received. Decoding past the end then
                    ' throws and is reported as error 500, instead of reading leftover zeros.
                    ReDim Preserve RecBuffer(count - 1)
                    ' The bracketed count shows how many bytes came in. For example, [6] means a
                    ' header plus a four-byte payload.
                    LogText = "<-- READ (" & gAuftrag.GR & "/" & gAuftrag.PV & ") [" & count & "]:"
                    ' The answer is dumped only once it is complete. A partial answer that times
                    ' out is not logged byte by byte; only the serial timeout text gives its
                    ' count.
                    For n As Integer = 0 To count - 1
                        LogText = LogText & " " & Hex(RecBuffer(n))
                    Next
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, LogText, Nothing, MyArray)
                Catch ex As System.IO.IOException
                    ' Covers I/O failures while reading. Like a failed write it clears initDone,
                    ' but it uses code 401 and appends the exception text.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connection broken --> try to reconnect: " & ex.ToString, 401, MyArray)
                    initDone = False
                    Return Nothing
                Catch ex As Exception
                    ' Any other exception during the read gets code 415 and, unlike an I/O
                    ' failure, leaves initDone set. The message shows byte 1 and count, that is,
                    ' the expected and the received length.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error read(" & RecBuffer(1) & "/" & count & "): " & ex.ToString, 415, MyArray)
                    Return Nothing
                End Try
            Else
                ' Serial errors never clear initDone; the port stays as DRANETRA_INIT opened it.
                Try
                    ' Discarding the input buffer serves the same purpose as the drain loop in the
                    ' TCP branch: only bytes that arrive after this request are parsed.
                    SerialPort.DiscardInBuffer()
                    SerialPort.Write(SendBuffer, 0, SendBuffer.Length)
                Catch ex As Exception
                    ' Every exception from the discard or the write is reported as 400 here, not
                    ' only I/O errors.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error serial", 400, MyArray)
                    Return Nothing
                End Try
                ' As in the TCP branch, this one StartTime covers both the wait for the first byte
                ' and the rest of the answer.
                Dim StartTime As DateTime = Now
                ' Serial polling sleeps 100 ms per step, so with TimeoutRead at 1000 there are
                ' about ten checks.
                Do While SerialPort.BytesToRead = 0
                    Sleep(100)
                    If (Now - StartTime).TotalMilliseconds > TimeoutRead Then
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout Read serial", 10999, MyArray)
                        ' Serial timeouts use the same codes as TCP: 10999 for no first byte and
                        ' 10998 for an incomplete answer. The code alone does not show which
                        ' transport timed out.
                        Return Nothing
                    End If
                Loop
                Try
                    count = SerialPort.Read(RecBuffer, 0, 2)
                    Dim ReadStart As DateTime = Now
                    ' Each step sleeps 100 ms before it checks. An answer that did not fully
                    ' arrive with the first read therefore costs at least one 100 ms step, even if
                    ' the rest is already waiting.
                    Do While count < RecBuffer(1) + 2
                        Sleep(100)
                        If SerialPort.BytesToRead > 0 Then
                            count = count + SerialPort.Read(RecBuffer, count, RecBuffer(1))
                        End If
                        If (Now - StartTime).TotalMilliseconds > TimeoutRead Then
                            ' Unlike the TCP timeout text, the serial one includes count and byte
                            ' 1, the received and the expected length.
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout Read - incomplete data package (" & count & "/" & RecBuffer(1) & ")", 10998, MyArray)
                            Return Nothing
                        End If
                    Loop
                    ReDim Preserve RecBuffer(count - 1)
                    LogText = "<-- READ serial(" & gAuftrag.GR & "/" & gAuftrag.PV & ") [" & count & "]:"
                    For n As Integer = 0 To count - 1
                        LogText = LogText & " " & Hex(RecBuffer(n))
                    Next
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, LogText, Nothing, MyArray)
                Catch ex As Exception
                    ' Serial read failures of every kind, I/O errors included, share code 415.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error read serial(" & RecBuffer(1) & "/" & count & "): " & ex.ToString, 415, MyArray)
                    Return Nothing
                End Try
            End If

            ' From here on both transports share one decoder. Only RecBuffer and count carry over
            ' from the reading step.
            Try
                ' Each area accepts the answer only if count - 2 is at least byte 1 and bytes 2
                ' and 3 repeat those of the request. The payload starts at byte 4.
                Select Case gAuftrag.Datenbereich
                    ' Areas 0 to 2, 23, 24, 41 and 42 return text: bytes 4 to count - 2, packed
                    ' two per Short by StringToInt16.
                    Case 0
                        ' Byte 0 of the answer is never checked; only the length and the two
                        ' echoed selector bytes decide whether the answer is accepted.
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 1 And RecBuffer(3) = 98 Then
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                ' Each area builds its two error codes from its own number. For
                                ' area 0 a wrong echo gives 1400 and a short answer 1500; for area
                                ' 12 they would be 1412 and 1512.
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 1
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 1 And RecBuffer(3) = 99 Then
                                ' Text areas return here directly, so their result length follows
                                ' the answer length rather than myResult. For example, count 10
                                ' gives bytes 4 to 9 in three Shorts, while count 11 gives four
                                ' Shorts, the last one 0, and byte 10 is not read.
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 2
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 1 And RecBuffer(3) = 100 Then
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Areas 3 to 5 return two Int16 values in reversed order: bytes 6-7 go to
                    ' element 0 and bytes 4-5 to element 1. BitConverter uses host byte order, so
                    ' on a little-endian host the bytes 34 12 (hex) give 4660.
                    Case 3
                        ' The second value is read from bytes 6 and 7, so areas 3 to 5 need an
                        ' answer of at least eight bytes; a shorter one fails in BitConverter and
                        ' is reported as 500.
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 2 And RecBuffer(3) = 0 Then
                                myResult(1) = BitConverter.ToInt16(RecBuffer, 4)
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 6)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Area 4 differs from area 3 only in byte 3 = 1; the decoded layout is
                    ' identical.
                    Case 4
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 2 And RecBuffer(3) = 1 Then
                                myResult(1) = BitConverter.ToInt16(RecBuffer, 4)
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 6)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Area 5 has the same layout, with byte 3 = 2. All three return a two-element
                    ' array.
                    Case 5
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 2 And RecBuffer(3) = 2 Then
                                myResult(1) = BitConverter.ToInt16(RecBuffer, 4)
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 6)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Areas 6 to 14, 16 to 22, 25 to 28, 30 to 32, 34 to 40 and 43 to 46 return
                    ' one Int16 from bytes 4-5.
                    Case 6
                        ' The array shrinks to one element before the echo is checked, so
                        ' single-value areas always return one element. On failure Nothing is
                        ' returned instead.
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 32 Then
                                ' On a little-endian host, bytes 4 and 5 holding E8 03 (hex) give
                                ' 1000.
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 7
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 27 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 8
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 37 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 9
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 39 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 10
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 40 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 11
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 3 And RecBuffer(3) = 41 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 12
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            ' Area 12 is the only area whose decoded value is shifted. Area 30,
                            ' which sends the same byte 3 with byte 2 = 5, returns the raw value.
                            If RecBuffer(2) = 4 And RecBuffer(3) = 8 Then
                                ' The raw value is reduced by 2731, e.g. a raw 2981 becomes 250. A
                                ' raw value below -30037 leaves the Short range; the overflow is
                                ' caught below and reported as 500.
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4) - 2731
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 13
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 9 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 14
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 10 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 15
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 13 Then
                                ' Areas 15, 29, 33 and 47 return only the single byte at position
                                ' 4, range 0 to 255.
                                myResult(0) = RecBuffer(4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 16
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 17 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 17
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 19 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 18
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 23 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 19
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 24 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 20
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 25 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 21
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 27 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 22
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 28 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 23
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 32 Then
                                ' Area 23 is text like areas 0 to 2: the bytes from 4 to the end
                                ' of the answer are passed to StringToInt16 with endIndex count -
                                ' 2.
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 24
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 33 Then
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 25
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 60 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 26
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 61 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 27
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 62 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 28
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 63 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 29
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 4 And RecBuffer(3) = 79 Then
                                ' The byte is widened to Short without a sign, so a raw FF gives
                                ' 255, not -1.
                                myResult(0) = RecBuffer(4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 30
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 8 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 31
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 9 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 32
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 10 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 33
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 13 Then
                                myResult(0) = RecBuffer(4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 34
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 17 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 35
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 19 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 36
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 23 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 37
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 24 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 38
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 25 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 39
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 27 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 40
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 28 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 41
                        ' Area 41 mirrors area 23 in the byte-2 = 5 group and is decoded as text
                        ' in the same way.
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 32 Then
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 42
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 33 Then
                                Return StringToInt16(RecBuffer, 4, count - 2)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 43
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 60 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 44
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 61 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 45
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 62 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 46
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 63 Then
                                myResult(0) = BitConverter.ToInt16(RecBuffer, 4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Area 47 mirrors area 29 and returns the single byte at position 4.
                    Case 47
                        ReDim myResult(0)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 5 And RecBuffer(3) = 79 Then
                                myResult(0) = RecBuffer(4)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    Case 48
                        ' Sized for one block, which is what Offsets 1 to 6 fill; the Offset 0
                        ' branch resizes it to 36.
                        ReDim myResult(5)
                        If count - 2 >= RecBuffer(1) Then
                            If RecBuffer(2) = 7 And RecBuffer(3) = 0 Then
                                ' The area 48 answer is read as 10-byte blocks from byte 14 on;
                                ' bytes 4 to 13 are not mapped. Each block gives six values: a
                                ' byte at +0, Int16 at +1, +3 and +5, a byte at +7, Int16 at +8.
                                If gAuftrag.Offset = 0 Then
                                    ' Offset 0 returns all six blocks as 36 values in block order.
                                    ' The last block ends at byte 73, so a shorter answer throws
                                    ' and is reported as 500.
                                    ReDim myResult(35)
                                    ' t steps through 10, 20, … 60, one step per block. With t =
                                    ' 10 the first block reads byte 14, Int16 at 15, 17 and 19,
                                    ' byte 21 and Int16 at 22-23, covering bytes 14 to 23 exactly.
                                    Dim t As Integer
                                    t = 10
                                    myResult(0) = RecBuffer(4 + t)
                                    myResult(1) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(2) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(3) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(4) = RecBuffer(11 + t)
                                    myResult(5) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                    t = 20
                                    myResult(6) = RecBuffer(4 + t)
                                    myResult(7) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(8) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(9) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(10) = RecBuffer(11 + t)
                                    myResult(11) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                    t = 30
                                    myResult(12) = RecBuffer(4 + t)
                                    myResult(13) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(14) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(15) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(16) = RecBuffer(11 + t)
                                    myResult(17) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                    t = 40
                                    myResult(18) = RecBuffer(4 + t)
                                    myResult(19) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(20) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(21) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(22) = RecBuffer(11 + t)
                                    myResult(23) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                    t = 50
                                    myResult(24) = RecBuffer(4 + t)
                                    myResult(25) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(26) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(27) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(28) = RecBuffer(11 + t)
                                    myResult(29) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                    ' The block with t = 10k fills elements 6(k - 1) to 6k - 1.
                                    ' This sixth block therefore fills elements 30 to 35, the last
                                    ' one from bytes 72 and 73.
                                    t = 60
                                    myResult(30) = RecBuffer(4 + t)
                                    myResult(31) = BitConverter.ToInt16(RecBuffer, 5 + t)
                                    myResult(32) = BitConverter.ToInt16(RecBuffer, 7 + t)
                                    myResult(33) = BitConverter.ToInt16(RecBuffer, 9 + t)
                                    myResult(34) = RecBuffer(11 + t)
                                    myResult(35) = BitConverter.ToInt16(RecBuffer, 12 + t)
                                ElseIf gAuftrag.Offset > 0 And gAuftrag.Offset < 7 Then
                                    ' For example, Offset 2 reads byte 24, Int16 at 25, 27 and 29,
                                    ' byte 31 and Int16 at 32-33.
                                    myResult(0) = RecBuffer(4 + gAuftrag.Offset * 10)
                                    myResult(1) = BitConverter.ToInt16(RecBuffer, 5 + gAuftrag.Offset * 10)
                                    myResult(2) = BitConverter.ToInt16(RecBuffer, 7 + gAuftrag.Offset * 10)
                                    myResult(3) = BitConverter.ToInt16(RecBuffer, 9 + gAuftrag.Offset * 10)
                                    myResult(4) = RecBuffer(11 + gAuftrag.Offset * 10)
                                    myResult(5) = BitConverter.ToInt16(RecBuffer, 12 + gAuftrag.Offset * 10)
                                Else
                                    ' An Offset outside 0 to 6 gets code 1448, the same as an echo
                                    ' mismatch for area 48. Only the message text tells them
                                    ' apart.
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") offset not possible ", 1400 + gAuftrag.Datenbereich, MyArray)
                                    Return Nothing
                                End If
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command not matching ", 1400 + gAuftrag.Datenbereich, MyArray)
                                Return Nothing
                            End If
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") received command too short ", 1500 + gAuftrag.Datenbereich, MyArray)
                            Return Nothing
                        End If
                    ' Areas outside 0 to 48 send the request with its three middle bytes left at
                    ' 0. They are reported with code 1500 + area.
                    Case Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR & "/" & gAuftrag.PV & ") unknown command", 1500 + gAuftrag.Datenbereich, MyArray)
                        Return Nothing
                End Select
            Catch ex As Exception
                ' Index and overflow failures from every area's decoder end up here alike. The
                ' message carries the exception text but not the area; the preceding "<-- READ
                ' (GR/PV)" log line identifies the request.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error handling received data: " & ex.ToString, 500, MyArray)
                Return Nothing
            End Try
            ' Reached only by areas 3 to 22, 25 to 40 and 43 to 48, since the text areas have
            ' already returned. The length is 2 for areas 3 to 5, 36 for area 48 with Offset 0, 6
            ' for area 48 with Offsets 1 to 6, and 1 otherwise.
            Return myResult
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error reading data: " & ex.ToString, 550, MyArray)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' SerialPort raises this on a secondary thread. It only records that data arrived.
    ''' </summary>
    Private Sub SeriellDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)
        ' Only a flag is set here. The received bytes stay in the port buffer for
        ' SendRequestGetResponse to read.
        DataReceivedSeriell = True
    End Sub

    ''' <summary>
    ''' Packs bytes start..endIndex two per Short, first byte high: "AB" (65, 66) becomes 16706.
    ''' Bytes below 32 are first replaced by 32. The result has (endIndex - start + 1) \ 2 + 1
    ''' elements, e.g. start 4 and endIndex 9 give four elements, of which the last stays 0.
    ''' </summary>
    Private Function StringToInt16(ByVal BBuffer() As Byte, ByVal start As Integer, ByVal endIndex As Integer) As Short()
        ' An error outside the loop returns Nothing without a log entry.
        Try
            ' Reused for every pair. Its two bytes are swapped relative to the input, so
            ' BitConverter on a little-endian host makes the earlier byte the high half.
            Dim myByte(1) As Byte
            ' Integer division sets the upper bound. Start 4 with endIndex 8 gives bound 2, three
            ' elements, all filled; start 4 with endIndex 9 gives bound 3, four elements.
            Dim myInt((endIndex - start + 1) \ 2) As Short
            ' The log text uses the system default code page, from byte 4 up to but not including
            ' the last byte of BBuffer.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "reading string (" & BBuffer.Length & "/" & start & "/" & endIndex & "): " & System.Text.Encoding.Default.GetString(BBuffer, 4, BBuffer.Length - 5), Nothing, MyArray)

            ' When endIndex - start is even, the last step reads one byte past endIndex. Called
            ' with count - 2, this stays inside RecBuffer.
            For i As Integer = start To endIndex Step 2
                ' Each pair has its own Try. A failing pair is logged as 551 and leaves its
                ' element at 0, while the rest of the text is still converted.
                Try
                    myByte(0) = BBuffer(i + 1)
                    myByte(1) = BBuffer(i)
                    ' Bytes below 32, such as 0 padding, become spaces. The pair 41 00 (hex)
                    ' yields 65 * 256 + 32 = 16672, the same as the text "A ".
                    If (myByte(0) < 32) Then myByte(0) = 32
                    If (myByte(1) < 32) Then myByte(1) = 32
                    ' (i - start) \ 2 maps each pair to its slot: i = start fills element 0, and i
                    ' = start + 2 fills element 1.
                    myInt((i - start) \ 2) = BitConverter.ToInt16(myByte, 0)
                Catch ex As Exception
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error reading string: " & ex.ToString, 551, MyArray)
                End Try
            Next
            ' With an even number of bytes from start to endIndex, the last element stays 0; six
            ' bytes give four elements, three of them filled. With an odd number every element is
            ' filled, and the last pair takes the byte after endIndex.
            Return myInt
        Catch ex As Exception
        End Try
    End Function

End Class
