''' <summary>
''' Runs single register read and write jobs against a device, over TCP or a serial port, for a host
''' that calls in through the iDRANETRA_Type interface. DRANETRA_INIT chooses the link and the debug
''' setting. A DRANETRA_Auftrag call copies a job array into shared fields and runs GoForGold, which
''' connects if needed, addresses the station and then reads or writes one register. Requests and
''' replies are ASCII strings of hex digits in which A–F are swapped for ':' through '?' by
''' HexToKuntze and KuntzeToHex. Helpers mostly report failures by setting the shared errorCode and
''' errorFlag fields; GoForGold turns these into DRANETRA_Fehler callbacks and clears the flag, and
''' reports success through DRANETRA_AuftragFertig.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Returned by DRANETRA_Version and included in the debug message that DRANETRA_INIT sends.
    ''' </summary>
    Const Version = "DESCON TROL V1.0.1 "
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Has 301 elements, indices 0 to 300. It holds a copy of the latest job array and is handed to
    ''' every callback, and element 30 carries the register value in both directions.
    ''' </summary>
    Dim MyArray(300) As Short
    Dim m_AuftragNR As Short
    Dim m_KanalNR As Short
    ''' <summary>
    ''' Mode 0 is Ethernet and 1 is serial. The default 0 stays in effect unless DRANETRA_INIT picks
    ''' serial.
    ''' </summary>
    Dim mode As Byte = 0
    ''' <summary>
    ''' GoForGold connects only while this is False. ReadRegister clears it after a failed Ethernet
    ''' send, so the next job builds a new connection.
    ''' </summary>
    Dim ConnectionDone As Boolean = False
    Dim TCPClient As System.Net.Sockets.TcpClient
    Dim Stream As System.Net.Sockets.NetworkStream
    Dim COMPort As System.IO.Ports.SerialPort
    ''' <summary>
    ''' errorCode and errorFlag are a shared error channel. The connect, device and register helpers
    ''' set them, and GoForGold reads them, reports them and resets the flag.
    ''' </summary>
    Dim errorCode As Integer = -1
    Dim errorFlag As Boolean = False
    ''' <summary>
    ''' 32 lies outside the valid range 0–31, so the first job always differs from its station and
    ''' runs ConnectToDevice. After that the field is overwritten with the ID parsed from device
    ''' replies.
    ''' </summary>
    Dim currentDeviceID As Byte = 32
    Dim m_Status As Short
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim ModusEvent As Boolean
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim DebugMode As Boolean
    Dim Fehlertoleranz As Short
    ''' <summary>
    ''' COM port number, set only when DRANETRA_INIT selects serial. GoForGold appends it to "COM",
    ''' so a value of 3 opens "COM3".
    ''' </summary>
    Dim CPort As Integer
    Dim IsRunning As Boolean

    ''' <summary>
    ''' Set while a job is running. A call to DRANETRA_Auftrag that arrives meanwhile is dropped without
    ''' any callback.
    ''' </summary>
    Dim BinNochDran As Boolean

    ''' <summary>
    ''' Filled from iVKKDat by DRANETRA_Auftrag. GoForGold uses Station as the device address,
    ''' Offset as the register ID, Auftragstyp to pick read or write, and ServerName and TopicName
    ''' as host and port.
    ''' </summary>
    Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Intervall As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure

    Structure EventItem
        Public Aktiv As Short
        Public GR As Short
        Public PV As Short
        Public Anzahl As Short
        Public Time1 As Single
        Public Buffer As String
        Public Wert As Integer
    End Structure

    ''' <summary>
    ''' This must be set before DRANETRA_INIT or DRANETRA_Auftrag, because every error and debug path calls
    ''' into it.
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
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Stores the channel number, sets the debug flag, clears the busy flag and picks the link
    ''' type. It does not connect; GoForGold does that on the first job.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 0 of element 19 can only switch debug on here. Any later job sets DebugMode
            ' either way from its own element 29.
            If iVKKInit(19) And 1 Then
                DebugMode = True
            End If
            ' iVKKInit is ByRef, so the caller's element 9 is cleared as well.
            iVKKInit(9) = 0
            Me.IsRunning = False
            Me.BinNochDran = False

            If DebugMode = True Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init " + Version, 0, MyArray)
            End If

            ' One more than element 4; for example, 2 gives 3.
            Fehlertoleranz = iVKKInit(4) + 1

            'Init der Initdaten
            iVKKInit(9) = 0
            ' Element 7 value 0 selects serial, with the COM number from element 1. Value 1
            ' selects Ethernet. Any other value leaves mode unchanged, which is Ethernet after
            ' construction.
            Select Case iVKKInit(7)
                Case 0
                    mode = 1
                    CPort = iVKKInit(1)
                Case 1
                    mode = 0
            End Select

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " & ex.ToString, 0, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Takes one job at a time. It copies the job fields and the whole array, runs GoForGold
    ''' synchronously and then frees the busy flag.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        If Me.BinNochDran Then

        Else
            Me.BinNochDran = True

            ' Bit 0 of element 29 sets debug for each job and overrides the setting from DRANETRA_INIT.
            If iVKKDat(29) And 1 Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            m_AuftragNR = AuftragNR

            'Übertragen Datenstruktur
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.AuffrischModus = iVKKDat(26)
            gAuftrag.Intervall = iVKKDat(27)
            ' ServerName is trimmed because it becomes the host for TcpClient.Connect. TopicName
            ' is passed untouched and later used as the port.
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.Auftragstyp = iVKKDat(1)

            ' iVKKDat may have at most 301 elements, because MyArray ends at index 300. Element 30
            ' travels along with the copy and is the value a write job sends.
            For i As Short = 0 To UBound(iVKKDat)
                Me.MyArray(i) = iVKKDat(i)
            Next

            ' The Finally clears the busy flag even when GoForGold throws. The exception itself
            ' still reaches the caller, because there is no Catch.
            Try
                GoForGold()
            Finally
                Me.BinNochDran = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Does nothing; neither TCPClient nor COMPort is closed here.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Performs three steps in order: connect if no link is marked done, re-address the device if
    ''' the station changed, then run the read or write and send one callback. Failed steps do not
    ''' stop later ones.
    ''' </summary>
    Public Sub GoForGold()
        'Stationsverbindung  herstellen

        ' POLL: check connection
        If Not ConnectionDone Then ' already connected?
            Select Case mode
                Case 0 ' connect via ethernet
                    ' TopicName is converted implicitly to the Integer port parameter, so "502"
                    ' becomes port 502.
                    ConnectViaEthernet(gAuftrag.ServerName, gAuftrag.TopicName)
                    ' Set regardless of outcome. The errorFlag check below sets it back to False
                    ' when the connect helper failed.
                    ConnectionDone = True
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection established to " & gAuftrag.ServerName, 0, MyArray)
                    End If
                Case 1 ' connect via serial port
                    ConnectViaSeriell("COM" & CPort)
                    ConnectionDone = True
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection established via COM" & CPort, 0, MyArray)
                    End If
            End Select
            ' Covers both links. The codes seen here are 100 (Ethernet), 200 (serial exception)
            ' and 201 (port name not found).
            If errorFlag = True Then
                ' Error handling
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, errorCode & " - error connecting to Device", errorCode, MyArray)
                errorFlag = False
                ConnectionDone = False
            End If
        End If

        ' POLL: check Device ID
        If currentDeviceID <> gAuftrag.Station Then
            ' For a station outside 0–31, error 10 is reported and no device step runs, but the
            ' register step still follows.
            If gAuftrag.Station > 31 Or gAuftrag.Station < 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "DeviceID exceeding maximum of 31", 10, MyArray)
            Else
                ' Station is a Short passed to a Byte parameter; the range check above keeps the
                ' conversion in bounds. A False result is not reported here, and any errorFlag it
                ' set stays set into the register step below.
                Dim result As Boolean = ConnectToDevice(gAuftrag.Station)
                If result Then
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connected to Device: " & CInt(gAuftrag.Station), 0, MyArray)
                    End If
                End If
            End If
        End If

        ' check DRANETRA_Auftrag for read/write register
        Select Case gAuftrag.Auftragstyp
            ' Type 2 reads and type 3 writes. Any other type produces no callback at all.
            Case 2 ' read register
                Dim id As Short = gAuftrag.Offset
                ' The result goes into element 30 before the callback, so DRANETRA_AuftragFertig
                ' receives it inside MyArray. On error the element is still overwritten.
                MyArray(30) = ReadRegister(id)

                If Not errorFlag Then
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Else
                    ' Error handling
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, errorCode & " - error reading RegisterID " & CInt(id), errorCode, MyArray)
                    errorFlag = False
                End If

            Case 3 ' write register
                Dim id As Short = gAuftrag.Offset
                ' The value to write comes from element 30 of the job data copied in DRANETRA_Auftrag.
                Dim value As Short = MyArray(30)
                ' When WriteRegister returns False without setting the flag (echo mismatch or no
                ' reply), a generic write code is chosen by link: 120 for Ethernet, 220 for
                ' serial.
                If Not WriteRegister(id, value) And Not errorFlag Then
                    errorCode = If(mode = 0, 120, 220)
                    errorFlag = True
                End If

                If Not errorFlag Then
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Else
                    ' Error handling
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, errorCode & " - error writing RegisterID " & CInt(id), errorCode, MyArray)
                    errorFlag = False
                End If

        End Select
    End Sub

    ' ********************************* Connection to Device ********************************
    ' connect to Device via Ethernet
    ' par: String IP, int Port
    Private Sub ConnectViaEthernet(ByVal IP As String, ByVal Port As Integer)
        ' Replaces any existing socket with a fresh TcpClient and keeps its stream for all later
        ' I/O. Any exception becomes error 100 with ConnectionDone cleared.
        Try
            ' ggf. altes Socket schließen
            If TCPClient IsNot Nothing And mode = 0 Then
                Try
                    If Stream IsNot Nothing Then Stream.Close()
                    TCPClient.Close()
                Catch
                    ' wayne interessiert's!
                End Try
            End If
            ' neue Verbindung aufbauen
            mode = 0
            TCPClient = New System.Net.Sockets.TcpClient()
            TCPClient.Connect(IP, Port)
            Stream = TCPClient.GetStream()
            ConnectionDone = True
        Catch ex As Exception
            errorCode = 100
            errorFlag = True
            ConnectionDone = False
        End Try
    End Sub

    ' connect to Device via Serial Port
    ' par: String ComPortName
    Private Sub ConnectViaSeriell(ByVal ComPortName As String)
        ' Opens the named port only if the system lists it. A missing port gives 201, and an
        ' exception while opening gives 200.
        Try
            ' close connection if exists
            If ConnectionDone And mode = 1 Then
                Try
                    COMPort.Close()
                Catch
                End Try
            End If

            mode = 1

            Dim ports As String() = System.IO.Ports.SerialPort.GetPortNames()
            Dim cportfound As Boolean = False

            'check which cports are available
            Dim i As Integer
            ' The comparison ignores case, so "com3" matches "COM3".
            For i = 0 To ports.Length - 1
                If ports(i).ToLower() = ComPortName.ToLower() Then
                    cportfound = True
                End If
            Next

            ' connect to Port 
            If cportfound Then
                COMPort = New System.IO.Ports.SerialPort
                COMPort.PortName = ComPortName
                ' 9600 baud, 8 data bits, no parity, one stop bit, with 2 second read and write
                ' timeouts.
                COMPort.BaudRate = 9600
                COMPort.StopBits = IO.Ports.StopBits.One
                COMPort.DataBits = 8
                COMPort.Parity = IO.Ports.Parity.None
                COMPort.ReadTimeout = 2000
                COMPort.WriteTimeout = 2000
                COMPort.Open()

                ConnectionDone = True
            Else
                errorCode = 201
                errorFlag = True
            End If
        Catch e As Exception
            errorCode = 200
            errorFlag = True
            ConnectionDone = False
        End Try
    End Sub

    'Connect to Device
    Private Function ConnectToDevice(ByVal DeviceId As Byte) As Boolean
        ' Sends the connect message, waits for a reply and stores the first two hex digits of the
        ' reply in currentDeviceID. It returns True only when they equal DeviceId. For example, a
        ' reply beginning "1?00" maps to "1F00", giving ID 31 and status 0.
        Dim responseStatus As Short = 0

        'check parameter
        If DeviceId > 31 Then
            errorCode = 400
            errorFlag = True
            Return False
        Else : Select Case mode
                'via ethernet
                Case 0

                    Try
                        'send
                        Dim byteToSend As Byte() = ConnectMsg(DeviceId)
                        Stream.Write(byteToSend, 0, byteToSend.Length)

                        'wait for receive
                        Dim counter As Integer = 0
                        ' Polls up to 21 times, 100 ms apart (about 2 s), and then reads anyway.
                        ' If no data has arrived, NetworkStream.Read blocks until some does.
                        While (Not Stream.DataAvailable)
                            counter = counter + 1
                            If counter > 20 Then
                                Exit While
                            End If
                            System.Threading.Thread.Sleep(100)
                        End While

                        'receive
                        Dim myReadBuffer As Byte() = New Byte(1024) {}
                        Dim numberOfBytesRead As Integer = Stream.Read(myReadBuffer, 0, 1024)
                        If numberOfBytesRead > 0 Then
                            Dim myStringReadBuffer As String = ""
                            myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)

                            myStringReadBuffer = KuntzeToHex(myStringReadBuffer)

                            ' The reply must start with four hex digits after mapping. A shorter
                            ' reply makes Substring throw, which is caught as error 110.
                            currentDeviceID = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                            responseStatus = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                        End If

                        If currentDeviceID = DeviceId Then
                            'match
                            Return True
                        End If

                    Catch ex As Exception
                        errorCode = 110 ' connect
                        errorFlag = True
                    End Try

                    'via serial port
                Case 1
                    Try
                        'send
                        Dim byteToSend As Byte() = ConnectMsg(DeviceId)
                        COMPort.BaseStream.Write(byteToSend, 0, byteToSend.Length)

                        'read
                        System.Threading.Thread.Sleep(500)
                        Dim myReadBuffer As Byte() = New Byte(1024) {}
                        Dim numberOfBytesRead As Integer = 0
                        numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, 0, 1024)

                        Dim counter As Integer = 0
                        ' Serial waits 500 ms, reads, and then retries up to four more times at
                        ' 500 ms intervals while nothing has arrived.
                        While numberOfBytesRead = 0
                            System.Threading.Thread.Sleep(500)
                            numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, 0, 1024)
                            counter = counter + 1
                            If counter > 3 Then
                                Exit While
                            End If
                        End While

                        ' No reply returns False without setting errorFlag, and currentDeviceID
                        ' keeps its old value.
                        If numberOfBytesRead = 0 Then
                            Return False
                        End If

                        Dim myStringReadBuffer As String = ""
                        myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)

                        myStringReadBuffer = KuntzeToHex(myStringReadBuffer)

                        'convert
                        Dim value As Byte() = New Byte(2) {}
                        currentDeviceID = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                        responseStatus = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                        If currentDeviceID = DeviceId Then
                            'match
                            Return True
                        End If
                    Catch ex As Exception
                        errorCode = 210 ' connect
                        errorFlag = True
                    End Try
                Case Else
                    Return False
            End Select
            ' Reached when the reply carried a different ID or an exception was caught.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Replaces A–F with ':', ';', '&lt;', '=', '&gt;' and '?', the six ASCII characters after '9',
    ''' so every hex digit becomes one character with consecutive codes. Only uppercase letters are
    ''' replaced, which is what Hex produces.
    ''' </summary>
    Private Function HexToKuntze(ByVal HexString As String) As String
        HexString = HexString.Replace("A", ":")
        HexString = HexString.Replace("B", ";")
        HexString = HexString.Replace("C", "<")
        HexString = HexString.Replace("D", "=")
        HexString = HexString.Replace("E", ">")
        HexString = HexString.Replace("F", "?")
        Return HexString
    End Function

    ''' <summary>
    ''' The inverse mapping, applied to the whole reply. Any of the six characters anywhere in it
    ''' becomes a hex letter.
    ''' </summary>
    Private Function KuntzeToHex(ByVal KuntzeString As String) As String
        KuntzeString = KuntzeString.Replace(":", "A")
        KuntzeString = KuntzeString.Replace(";", "B")
        KuntzeString = KuntzeString.Replace("<", "C")
        KuntzeString = KuntzeString.Replace("=", "D")
        KuntzeString = KuntzeString.Replace(">", "E")
        KuntzeString = KuntzeString.Replace("?", "F")
        Return KuntzeString
    End Function

    ' ********************************* read/write register ********************************
    ' read specified register
    Private Function ReadRegister(ByVal RegisterID As Short) As Short
        ' Sends "$" plus the register ID in hex, then parses the first four hex digits of the
        ' reply as a big-endian 16-bit value. It returns 0 when nothing was parsed or the link
        ' mode is unknown.
        Dim result As Short = 0
        Dim myStringReadBuffer As String = ""

        ' différentiate connection method
        Select Case mode
            Case 0

                ' via ethernet
                Try

                    Dim byteToSend As Byte() = ReadRegisterMsg(RegisterID)
                    Try
                        Stream.Write(byteToSend, 0, byteToSend.Length)
                    Catch ex As Exception
                        ' A failed send is reported at once with code 999, and ConnectionDone is
                        ' cleared. The method still goes on to wait for and read a reply.
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connection error", 999, MyArray)
                        ConnectionDone = False
                    End Try

                    Dim counter As Integer = 0
                    While (Not Stream.DataAvailable)
                        counter = counter + 1
                        If counter > 20 Then
                            Exit While
                        End If
                        System.Threading.Thread.Sleep(100)
                    End While

                    Dim myReadBuffer As Byte() = New Byte(1024) {}
                    Dim numberOfBytesRead As Integer = Stream.Read(myReadBuffer, 0, 1024)
                    If numberOfBytesRead > 0 Then
                        myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)

                        myStringReadBuffer = KuntzeToHex(myStringReadBuffer)

                        'convert
                        Dim value As Byte() = New Byte(2) {}
                        ' The first pair is the high byte and the second the low byte. For
                        ' example, reply "01:0" maps to "01A0", giving bytes 0x01 and 0xA0, and
                        ' the result is 416; "FFFF" gives -1.
                        value(1) = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                        value(0) = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                        ' BitConverter reads value(0) as the low byte on little-endian platforms.
                        ' Only the first two of the three array elements are used.
                        result = BitConverter.ToInt16(value, 0)
                    End If

                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read: " + myStringReadBuffer, 0, MyArray)
                    End If

                Catch ex As Exception
                    errorCode = 110 ' read msg
                    errorFlag = True
                End Try

                ' via serial port
            Case 1
                Try

                    Dim byteToSend As Byte() = ReadRegisterMsg(RegisterID)
                    COMPort.BaseStream.Write(byteToSend, 0, byteToSend.Length)

                    'read
                    System.Threading.Thread.Sleep(500)
                    Dim myReadBuffer As Byte() = New Byte(1024) {}
                    Dim numberOfBytesRead As Integer = 0
                    numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, 0, 1024)

                    Dim counter As Integer = 0
                    While numberOfBytesRead = 0
                        System.Threading.Thread.Sleep(500)
                        numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, 0, 1024)
                        counter = counter + 1
                        If counter > 3 Then
                            Exit While
                        End If
                    End While


                    ' After about 2.5 s with no reply this returns 0 with errorFlag clear, so
                    ' GoForGold reports the job finished with 0 in element 30.
                    If numberOfBytesRead = 0 Then
                        Return 0
                    End If


                    myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)

                    myStringReadBuffer = KuntzeToHex(myStringReadBuffer)

                    'convert
                    Dim value As Byte() = New Byte(2) {}
                    value(1) = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                    value(0) = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                    result = BitConverter.ToInt16(value, 0)

                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read: " + myStringReadBuffer, 0, MyArray)
                    End If
                Catch ex As Exception
                    errorCode = 210 ' read msg
                    errorFlag = True
                End Try

            Case Else
                Return 0
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Reads the register first and skips the write if it already holds the value. Otherwise it
    ''' sends the value and returns True only when the device's reply parses back to the same
    ''' number.
    ''' </summary>
    Private Function WriteRegister(ByVal registerID As Short, ByVal value As Short) As Boolean

        ' for each case: check for same value already there, if so: no change in device
        ' post write request
        ' read response
        ' check for error in response, report back via error flag

        Dim result As Boolean = False

        ' différentiate connection method
        Select Case mode
            Case 0

                'ethernet
                Try
                    ' POLL: compare
                    Dim currentValue As Short = ReadRegister(registerID)
                    ' When the device already holds the value, no write is sent and no response is
                    ' awaited.
                    If currentValue <> value Then
                        ' send
                        Dim byteToSend As Byte() = WriteRegisterMsg(value)
                        ' The write message carries only the value. The register ID goes out only
                        ' in the read request sent by ReadRegister just before, so that read must
                        ' precede the write.
                        Stream.Write(byteToSend, 0, byteToSend.Length)
                    Else
                        Return True
                    End If
                    ' read
                    Dim counter As Integer = 0
                    While (Not Stream.DataAvailable)
                        counter = counter + 1
                        If counter > 20 Then
                            Exit While
                        End If
                        System.Threading.Thread.Sleep(100)
                    End While

                    Dim myReadBuffer As Byte() = New Byte(1024) {}
                    Dim numberOfBytesRead As Integer = Stream.Read(myReadBuffer, 0, 1024)

                    If numberOfBytesRead > 0 Then
                        Dim myStringReadBuffer As String = ""
                        myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                        myStringReadBuffer = KuntzeToHex(myStringReadBuffer)
                        Dim newValue As Short

                        Dim value2 As Byte() = New Byte(2) {}
                        value2(1) = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                        value2(0) = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                        newValue = BitConverter.ToInt16(value2, 0)

                        ' For example, writing 300 with a reply of "012<" maps to "012C", which is
                        ' 300, so the result is True.
                        If newValue = value Then
                            result = True
                        End If
                    Else
                        ' An empty reply leaves the result False, and GoForGold then assigns code
                        ' 120.
                        result = False
                    End If

                Catch ex As Exception
                    errorCode = 120 ' write
                    errorFlag = True
                End Try

                'serial port
            Case 1
                Try
                    ' POLL: compare
                    Dim currentValue As Short = ReadRegister(registerID)
                    ' Same compare, send and echo-check order as the Ethernet branch, with serial
                    ' timing: 500 ms, then up to four retries.
                    If currentValue <> value Then
                        ' send
                        Dim byteToSend As Byte() = WriteRegisterMsg(value)
                        COMPort.BaseStream.Write(byteToSend, 0, byteToSend.Length)
                    Else
                        Return True
                    End If
                    ' read
                    System.Threading.Thread.Sleep(500)
                    Dim myReadBuffer As Byte() = New Byte(1024) {}
                    Dim numberOfBytesRead As Integer = 0
                    numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, 0, 1024)

                    Dim counter As Integer = 0
                    While numberOfBytesRead = 0
                        System.Threading.Thread.Sleep(500)
                        numberOfBytesRead = COMPort.BaseStream.Read(myReadBuffer, numberOfBytesRead, 1024)
                        counter = counter + 1
                        If counter > 3 Then
                            Exit While
                        End If
                    End While

                    ' No reply returns False without setting errorFlag, so GoForGold assigns code
                    ' 220.
                    If numberOfBytesRead = 0 Then
                        Return False
                    End If

                    Dim myStringReadBuffer As String = ""
                    myStringReadBuffer = System.Text.Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                    myStringReadBuffer = KuntzeToHex(myStringReadBuffer)

                    Dim newValue As Short

                    Dim value2 As Byte() = New Byte(2) {}
                    value2(1) = CByte("&H" & (myStringReadBuffer.Substring(0, 2)))
                    value2(0) = CByte("&H" & (myStringReadBuffer.Substring(2, 2)))

                    newValue = BitConverter.ToInt16(value2, 0)

                    If newValue = value Then
                        result = True
                    End If
                Catch ex As Exception
                    errorCode = 220 ' write
                    errorFlag = True
                End Try

            Case Else
                Return False
        End Select

        Return result
    End Function

    ' ********************************* build message ********************************
    ' create connect message
    ' par: Byte Device ID
    ' ret: Byte array
    Private Function ConnectMsg(ByVal DeviceID As Byte) As Byte()
        ' Builds LF, two mapped hex digits, CR. Device 5 gives "05"; device 26 gives "1A", which
        ' becomes "1:".
        Dim message As String = Hex(DeviceID)
        'check length of message
        If message.Length = 1 Then
            message = "0" & message
        End If

        ' '\n' = LF = 0A Start of Message
        ' Kuntze character for 00-11 => ":;<=>?"
        ' '\r' = CR = 0D End of Message
        message = HexToKuntze(message)
        Dim retMsg As String = vbLf & message & vbCr
        ' Unlike the other traces, this one is sent to the callback whether or not DebugMode is
        ' set.
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connect: " + retMsg, 0, MyArray)
        Dim retArray As Byte() = System.Text.Encoding.ASCII.GetBytes(retMsg)
        Return retArray

    End Function

    ' create read message
    ' par: Short RegisterID
    ' ret: Byte array
    Private Function ReadRegisterMsg(ByVal RegisterID As Short) As Byte()
        'create read message
        Dim message As String = Hex(RegisterID)
        'check length of message
        If message.Length = 1 Then
            ' Padding applies only to single digits. Register 10 gives "$0:" plus CR, while
            ' register 300 gives "12C", which becomes "$12<" plus CR with three digits.
            message = "0" & message
        End If

        'encode for conversion
        message = HexToKuntze(message)
        Dim retMsg As String = "$" & message & vbCr
        Dim retArray As Byte() = System.Text.Encoding.ASCII.GetBytes(retMsg)
        Return retArray
    End Function

    ' create write message
    ' par: Short value
    ' ret: Byte array
    Private Function WriteRegisterMsg(ByVal value As Short) As Byte()
        ' Kuntze string send is C + value + CR
        Dim message As String = Hex(value)
        ' Pads to an even number of digits. For example, 300 becomes "012C" and the message is
        ' "C012<" plus CR; -1 gives "FFFF", so the message is "C????" plus CR.
        If message.Length Mod 2 <> 0 Then
            message = "0" & message
        End If

        message = HexToKuntze(message)

        ' The leading "C" is added after HexToKuntze so it stays a letter instead of turning into
        ' '<'.
        Dim SendeString As String = "C" & message & vbCr

        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write: " + SendeString, 0, MyArray)
        End If

        Dim retArray As Byte() = System.Text.Encoding.ASCII.GetBytes(SendeString)

        Return retArray
    End Function

    ' ret: Byte array
    Private Function ReadLastRegisterAgainMsg() As Byte()
        ' Builds "A" plus CR without HexToKuntze, so the letter is sent literally.
        Dim SendeString As String = "A" & vbCr
        Dim RetArray As Byte() = System.Text.Encoding.ASCII.GetBytes(SendeString)
        Return RetArray
    End Function


    ' ********************************* conversion ********************************
    ' convert two Bytes into Short
    ' par: LSB, MSB
    ' ret: Short
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        ' Byte1 becomes the high byte and Byte2 the low byte on little-endian platforms. For
        ' example, B2I(&H12, &H34) gives &H1234, which is 4660.
        Dim Bytes(2) As Byte
        Bytes(0) = Byte2
        Bytes(1) = Byte1
        'hier andersrum wg. Intel-Prozessor
        B2I = BitConverter.ToInt16(Bytes, 0)
    End Function

    ' convert Short in two Bytes
    ' par: Short, Byte LSB, Byte MSB
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        ' bWert1 receives the low byte and bWert2 the high byte on little-endian platforms, so
        ' 4660 gives &H34 and &H12.
        Dim Bytes(2) As Byte
        'byte array erzeugen aus Int16
        Bytes = BitConverter.GetBytes(iWert)
        bWert1 = Bytes(0)
        bWert2 = Bytes(1)
    End Sub

    ' convert Int32 into two Shorts
    ' par: Int32, Short LSB, Short MSB
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        ' w1 receives the low 16 bits and w2 the high 16 bits on little-endian platforms. For
        ' example, &H00010002 gives w1 = 2 and w2 = 1.
        Try
            Dim b(3) As Byte
            ' convert integer to bytes
            b = BitConverter.GetBytes(s)

            ' convert bytes (MSB to LSB) to words
            w1 = BitConverter.ToInt16(b, 0)
            w2 = BitConverter.ToInt16(b, 2)
        Catch
        End Try
    End Sub

End Class
