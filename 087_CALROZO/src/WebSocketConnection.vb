' Serves one client over a TCP socket that carries WebSocket frames. Incoming frames are unmasked,
' XOR-decoded with a per-connection key and dispatched as '$'-separated commands for login,
' session reuse, authorization checks, value registration, value writes and text lookups. The
' constructor starts an asynchronous receive, and its Read callback re-arms Listen after each
' buffer. BEGINUPDATE starts a separate thread that polls every registered fieldPV and pushes
' changed values as UPDATEPV messages. Both paths share _key, _fieldPVList, _socket and the
' _updateClient/_closing flags. Replies go through Send, which XOR-encodes them and wraps them in
' an unmasked text frame; Close ends the session through EndUpdate or the exiting update loop.
Imports System
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class WebSocketConnection
    Implements IDisposable


#Region "declarations"

    ''' <summary>
    ''' Size in bytes of the receive buffer; Read parses only the bytes that a single receive placed
    ''' into this buffer, frame by frame.
    ''' </summary>
    Private Const BUFFERSIZE As Integer = 409600
    ''' <summary>
    ''' Number of seconds between the liveness checks that UpdateClient makes with SocketConnected.
    ''' </summary>
    Private Const CONNECTION_CHECK_INTERVALL As Integer = 5


    Private _dataBuffer As Byte()
    Private _readingData As Boolean
    Private _dataString As StringBuilder
    ''' <summary>
    ''' Set to Nothing once EndUpdate or the update loop has closed it; the methods here check for
    ''' Nothing before using it.
    ''' </summary>
    Private _socket As Socket

    Private _sessionID As String
    ''' <summary>
    ''' XOR key for this connection's traffic in both directions. It is replaced by a
    ''' server-generated key on LOGINREQUEST and on an accepted SESSIONID, so client and server must
    ''' switch keys at the same message.
    ''' </summary>
    Private _key As String = "<INITIAL-KEY>"


    Private _user As String
    Private _IPADDRESS As String
    Private _Picturenumber As Integer = -1

    ''' <summary>
    ''' Time of the last login or successful authorization; CHECKAUTHORIZATION measures the
    ''' auto-logoff interval from this value.
    ''' </summary>
    Private _loginTime As DateTime

    ''' <summary>
    ''' Counter increased once per processed message and once per update pass that sent something.
    ''' The setter wraps it so it never exceeds 30000: 30000 + 1 is stored as 1.
    ''' </summary>
    Public Property Jobs() As Integer
        Get
            Return _jobs
        End Get
        Set(ByVal value As Integer)
            If value > 30000 Then value = 1
            _jobs = value
        End Set
    End Property

    Public ReadOnly Property ConnectionSocket() As Socket
        Get
            Return _socket
        End Get
    End Property

    ''' <summary>
    ''' Empty until LOGIN succeeds or a SESSIONID is accepted; SETPV refuses writes while it is
    ''' empty.
    ''' </summary>
    Public Property SessionID() As String
        Get
            Return _sessionID
        End Get
        Set(ByVal value As String)
            _sessionID = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' Set by a successful LOGIN or REQUEST_ACCESS; CHECKAUTHORIZATION checks rights against this
    ''' name.
    ''' </summary>
    Public Property User() As String
        Get
            Return _user
        End Get
        Set(ByVal value As String)
            _user = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by Listen from the remote endpoint; the whitelist lookups in REGPV and SETPV and the
    ''' login checks use it.
    ''' </summary>
    Public Property IPADDRESS() As String
        Get
            Return _IPADDRESS
        End Get
        Set(ByVal value As String)
            _IPADDRESS = value
        End Set
    End Property

    Public Property PictureNumber() As Integer
        Get
            Return _Picturenumber
        End Get
        Set(ByVal value As Integer)
            _Picturenumber = value
        End Set
    End Property

    Public Property LoginTime() As DateTime
        Get
            Return _loginTime
        End Get
        Set(ByVal value As DateTime)
            _loginTime = value
        End Set
    End Property




    ''' <summary>
    ''' Fields registered by REGPV, in registration order; UpdateClient walks this list to build
    ''' UPDATEPV messages. A repeated fieldID adds another entry rather than replacing the earlier
    ''' one, and each entry then reports on its own.
    ''' </summary>
    Private _fieldPVList As List(Of fieldPV)


#Region "declarations: updating"
    Private _updateThread As Thread
    ''' <summary>
    ''' True while the push loop should keep running; cleared by EndUpdate or by a failed liveness
    ''' check.
    ''' </summary>
    Private _updateClient As Boolean
    ''' <summary>
    ''' Set by Close or by a failed liveness check. It makes Read stop re-arming, and it tells the
    ''' exiting push loop to close the socket and raise Disconnected.
    ''' </summary>
    Private _closing As Boolean
    ''' <summary>
    ''' When UpdateClient last polled the socket; the next check happens only after
    ''' CONNECTION_CHECK_INTERVALL seconds have passed.
    ''' </summary>
    Private _lastConnectionCheck As DateTime
    Private _jobs As Integer

#End Region

#Region "events"
    ''' <summary>
    ''' Raised after the socket is closed by EndUpdate or the push loop. Send also raises it when a
    ''' send fails, without closing the socket itself.
    ''' </summary>
    Public Event Disconnected As WebSocketDisconnectedEventHandler
#End Region

#End Region


#Region "constructor / destructor / dispose"

    ''' <summary>
    ''' Allocates the receive buffer and calls Listen at once, so Read callbacks can start before
    ''' the caller has finished setting up the object. The socket must already be connected, because
    ''' Listen reads RemoteEndPoint.
    ''' </summary>
    Public Sub New(ByVal socket As Socket)

        _socket = socket
        _dataString = New StringBuilder()
        _fieldPVList = New List(Of fieldPV)
        _lastConnectionCheck = DateTime.Now
        ReDim _dataBuffer(BUFFERSIZE - 1)
        Listen()

    End Sub


    ''' <summary>
    ''' Dispose takes the same path as Close: the socket is released at once, or when the running
    ''' push loop exits.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

#End Region

#Region "commands to client"

    Public Sub NotifyClientLimitReached()
        send("CLIENTLIMITREACHED")
    End Sub

    Public Sub NotifySessionIDInvalid()
        send("SESSIONIDINVALID")
    End Sub

    ''' <summary>
    ''' Nimmt die neue Bildnummer entgegen, die als String aufgerufen werden soll.
    ''' </summary>
    Public Sub NotifyClientGotoPicture(ByVal NewPicturenumber As Integer)
        ' The client receives, for example, CLIENTNEWPICTURE=12 for picture 12; this message uses
        ' '=' where the other replies use '$'.
        send("CLIENTNEWPICTURE=" & NewPicturenumber.ToString)
    End Sub

#End Region

#Region "TCP/IP send/receive"


    ''' <summary>
    ''' Arms one asynchronous receive into the whole _dataBuffer with Read as the callback. Read
    ''' calls Listen again after each successful pass, so receives are chained one after another.
    ''' </summary>
    Private Sub Listen()
        If _socket IsNot Nothing Then
            _socket.BeginReceive(_dataBuffer, 0, _dataBuffer.Length, SocketFlags.None, New AsyncCallback(AddressOf Read), Nothing)
            ' Stores the text before the first ':' of the remote endpoint text as IPADDRESS;
            ' whitelist rights are later looked up by this value.
            IPADDRESS = Split(_socket.RemoteEndPoint.ToString, ":")(0)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the peer still appears connected. It returns False when _socket is Nothing
    ''' or when any socket exception occurs, for example on a closed socket.
    ''' </summary>
    Private Function SocketConnected() As Boolean

        SocketConnected = False

        Try
            If _socket IsNot Nothing Then
                ' Poll with SelectRead returns True when data is readable or the peer has closed.
                ' Readable with nothing Available therefore means the connection is gone. The 1 is
                ' a timeout of one microsecond, so the call barely blocks.
                Return Not ((_socket.Poll(1, SelectMode.SelectRead) AndAlso (_socket.Available = 0)))
            End If
        Catch
            SocketConnected = False
        End Try

    End Function

    ''' <summary>
    ''' Receive callback. It walks the bytes just received frame by frame, unmasks and XOR-decodes
    ''' each payload, and hands the text to ProcessMessage. It then clears the buffer and re-arms
    ''' Listen. Zero bytes (peer shutdown) ends the chain without a new receive, and any exception
    ''' closes the connection.
    ''' </summary>
    Private Sub Read(ByVal ar As IAsyncResult)
        Dim strMessage As String
        Dim dataBuffer() As Byte
        Dim maskBuffer() As Byte
        Dim encoded() As Byte
        Dim message As String
        Dim cpt As Integer
        Dim lenIndex As Integer
        Dim maskIndex As Integer
        Dim dataIndex As Integer
        Dim fin As Byte
        Dim rsv1 As Byte
        Dim rsv2 As Byte
        Dim rsv3 As Byte
        Dim opcode As Byte
        Dim mask As Boolean
        Dim length As Integer
        Dim offset As Integer
        Dim byte1 As Byte
        Dim byte2 As Byte


        ' reset counter
        cpt = 0

        Try
            ' After Close has set _closing, the callback does nothing and does not re-arm, which
            ' ends the receive chain.
            If Not _closing AndAlso _socket IsNot Nothing Then
                If _dataBuffer IsNot Nothing AndAlso _dataBuffer.Length > 0 Then
                    ' complete read
                    Dim bytesRead As Integer = _socket.EndReceive(ar)
                    ' EndReceive returns 0 when the peer has shut down gracefully; in that case no
                    ' new receive is started.
                    If bytesRead > 0 Then
                        cpt = 0
                        ' One receive may hold several frames: cpt is the start of the current
                        ' frame and advances past each payload.
                        While cpt < bytesRead
                            byte1 = _dataBuffer(cpt)
                            fin = CByte(byte1 And 1)
                            rsv1 = CByte(byte1 And 2)
                            rsv2 = CByte(byte1 And 4)
                            rsv3 = CByte(byte1 And 8)
                            opcode = [Global].GetBits16(byte1, 4, 4)
                            ' Client frames carry the mask bit (128) in the second header byte, so
                            ' subtracting 128 leaves the 7-bit length code. Values 0 to 125 are
                            ' the length itself; 126 and 127 announce a 2-byte or an 8-byte
                            ' extended length.
                            length = _dataBuffer(cpt + 1) - 128
                            If length > -1 Then
                                If length <= 125 Then
                                    ' Short form: the masking key starts right after the two
                                    ' header bytes.
                                    lenIndex = cpt + 2
                                ElseIf length = 126 Then
                                    ' The extended length is big-endian on the wire. The two bytes
                                    ' are swapped so that BitConverter reads them on a
                                    ' little-endian host: bytes 01 2C give 300. The masking key
                                    ' then starts at cpt + 4.
                                    Dim blen(1) As Byte
                                    blen(0) = _dataBuffer(cpt + 3)
                                    blen(1) = _dataBuffer(cpt + 2)
                                    length = BitConverter.ToUInt16(blen, 0)
                                    lenIndex = cpt + 4
                                ElseIf length = 127 Then
                                    ' Same swap for the 8-byte form. CInt throws for lengths
                                    ' beyond Integer range, and the Catch below then closes the
                                    ' connection.
                                    Dim blen(7) As Byte
                                    blen(0) = _dataBuffer(cpt + 9)
                                    blen(1) = _dataBuffer(cpt + 8)
                                    blen(2) = _dataBuffer(cpt + 7)
                                    blen(3) = _dataBuffer(cpt + 6)
                                    blen(4) = _dataBuffer(cpt + 5)
                                    blen(5) = _dataBuffer(cpt + 4)
                                    blen(6) = _dataBuffer(cpt + 3)
                                    blen(7) = _dataBuffer(cpt + 2)
                                    length = CInt(BitConverter.ToInt64(blen, 0))
                                    lenIndex = cpt + 10
                                End If
                            End If
                            ' The four-byte masking key follows the length field; the payload
                            ' starts at maskIndex, directly after it.
                            maskBuffer = New Byte(3) {}
                            dataBuffer = New Byte(length - 1) {}
                            maskIndex = lenIndex + 4
                            For i As Integer = lenIndex To lenIndex + 3
                                maskBuffer(i - lenIndex) = _dataBuffer(i)
                            Next i
                            dataIndex = 0

                            ' Unmasking as defined by the WebSocket standard: payload byte k is
                            ' XORed with mask byte k Mod 4.
                            For i As Integer = maskIndex To maskIndex + length - 1
                                dataBuffer(dataIndex) = _dataBuffer(i) Xor maskBuffer((dataIndex Mod 4))
                                dataIndex += 1
                            Next i

                            encoded = dataBuffer
                            strMessage = Encoding.UTF8.GetString(encoded, 0, encoded.Length)
                            ' The UTF-8 text is XOR-decoded with the current _key. xorEncode is
                            ' its own inverse, so the same function serves both directions.
                            message = xorEncode(strMessage, _key)

                            ProcessMessage(message)
                            ' Skips this frame's header, mask and payload so that the loop starts
                            ' on the next frame in the same receive.
                            cpt = maskIndex + length
                        End While

                        ' clear list
                        Array.Clear(_dataBuffer, 0, _dataBuffer.Length)

                        ' receive more data
                        Listen()

                    End If
                End If
            End If
        Catch ex As Exception
            ' Any parse or socket error closes the connection, and no further receive is armed.
            Close()
        Finally
            maskBuffer = Nothing
            encoded = Nothing
            strMessage = Nothing
            message = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Nimmt einen empfangenen String entgegen und verarbeitet ihn entsprechend
    ''' </summary>
    ''' <param name="msg">eingehender String</param>
    Private Sub ProcessMessage(ByVal msg As String)

        ' TimeMark is taken only when TIME_WEB is set; the end of the method then logs any
        ' handling that took more than 100 ms.
        Dim TimeMark As Long
        Dim TimeOld As Long

        If TIME_WEB Then
            TimeMark = Environment.TickCount
            TimeOld = Environment.TickCount
        End If

        Dim buffer() As String = Nothing
        Dim value As String = Nothing
        Dim CheckKey As String = Nothing
        Dim NewKey As String = Nothing
        Dim SessionID As String = Nothing
        Dim binding As String = Nothing
        Dim connector As WebSocketConnection = Nothing
        Dim ReceiveSessionID As Boolean

        Dim separator(1) As Char

        ' Characters trimmed from the end of the stored admin password, which may be padded with
        ' ChrW(0) or ChrW(20).
        separator(0) = ChrW(0)
        separator(1) = ChrW(20)
        Try
            If wsServer IsNot Nothing Then
                If msg IsNot Nothing AndAlso msg <> String.Empty Then
                    ' Messages are '$'-separated. The first token is the command, matched
                    ' case-insensitively below, and the remaining tokens are its arguments, for
                    ' example LOGIN$user$password.
                    buffer = msg.Split(CChar("$"))

                    If buffer IsNot Nothing AndAlso buffer.Length > 0 Then

                        ' Select Case True runs the first Case whose comparison holds; unknown
                        ' commands fall through to Case Else and still count in Jobs.
                        Select Case True
                            Case String.Compare(buffer(0), "LOGINREQUEST", True) = 0
                                ' Key rotation: the reply carrying the new key is encoded with the
                                ' old key (CheckKey), because the client can decode only with the
                                ' key it already holds. All later messages in both directions use
                                ' NewKey. Since _key is replaced before Send runs, passing
                                ' CheckKey explicitly is required.
                                CheckKey = _key
                                NewKey = wsServer.CreateKey()
                                _key = NewKey
                                Send("LOGINREQUEST$" & NewKey, CheckKey)

                            Case String.Compare(buffer(0), "LOGIN", True) = 0
                                ' Exactly three tokens are required; any other count removes the
                                ' connection from the server's new-connection list and closes it.
                                If buffer.Length = 3 Then
                                    If Not wsServer.ClientLimitReached Then
                                        Dim AllowLogin As Boolean = False
                                        Dim IPAdresse As String = ""
                                        Try
                                            IPAdresse = Me.IPADDRESS()
                                        Catch ex As Exception

                                        End Try
                                        ' With user administration enabled (PasswortVerwaltung >
                                        ' 0), the decision is delegated, including the client IP.
                                        ' Otherwise only the user admin can log in, matched
                                        ' case-insensitively with trailing blanks ignored.
                                        If Projekt.PasswortVerwaltung > 0 Then
                                            AllowLogin = BenutzerVerwaltung.isWebRemoteLoginAllowed(buffer(1), buffer(2), IPAdresse)
                                        Else
                                            If buffer(1) IsNot Nothing AndAlso buffer(2) IsNot Nothing Then
                                                If String.Compare(buffer(1).TrimEnd(), "admin", True) = 0 Then
                                                    ' If the stored password PassWort(8) is missing or
                                                    ' empty after the padding is trimmed, the built-in
                                                    ' default password is accepted. Otherwise the given
                                                    ' password must equal the stored one, compared
                                                    ' case-insensitively.
                                                    If Projekt.PassWort(8) Is Nothing OrElse Projekt.PassWort(8).TrimEnd(separator) = String.Empty Then
                                                        If String.Compare(buffer(2), "<DEFAULT-PASSWORD>", True) = 0 Then
                                                            AllowLogin = True
                                                        End If
                                                    Else
                                                        If String.Compare(buffer(2), Projekt.PassWort(8).TrimEnd(separator), True) = 0 Then
                                                            AllowLogin = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' Only this branch writes the login outcome to SysLog,
                                            ' with code 31 when login is allowed and 30 when it is
                                            ' refused.
                                            If AllowLogin Then
                                                SysLog(31, "Web-Remote Login: " & IPAdresse, Nothing, Nothing, "", "", "", buffer(1))

                                            Else
                                                SysLog(30, "Web-Remote Login: " & IPAdresse, Nothing, Nothing, "", "", "", buffer(1))

                                            End If

                                        End If

                                        ' Whatever the outcome, a connection that sent a
                                        ' well-formed LOGIN leaves the new-connection list.
                                        wsServer.RemoveNewConnection(Me)
                                        If AllowLogin Then
                                            _user = buffer(1)
                                            _loginTime = DateTime.Now
                                            ' Every successful login gets a session ID derived by
                                            ' the server from the user name. AddLoginConnection
                                            ' runs only when user administration is active.
                                            _sessionID = wsServer.CreateSessionID(buffer(1))
                                            If Not Projekt.PasswortVerwaltung = 0 Then
                                                wsServer.AddLoginConnection(Me)
                                            End If
                                            ' The client receives the new session ID; SETPV
                                            ' accepts writes only once _sessionID is set.
                                            Send("LOGIN_OK" & "$" & _sessionID)
                                        Else
                                            Send("LOGIN_FAILED")
                                        End If

                                    Else
                                        wsServer.RemoveNewConnection(Me)
                                        NotifyClientLimitReached()
                                    End If
                                Else
                                    wsServer.RemoveNewConnection(Me)
                                    Close()
                                End If

                            Case String.Compare(buffer(0), "LOGOUT", True) = 0
                                ' LOGOUT$sessionID: CheckKey is still Nothing in this branch, so
                                ' Send falls back to the current _key. No reply is sent when the
                                ' server does not log the session out.
                                If buffer.Length = 2 Then
                                    SessionID = buffer(1)
                                    If wsServer.LogoutSession(SessionID) Then
                                        Send("LOGOUT_OK", CheckKey)
                                    End If
                                End If

                            Case String.Compare(buffer(0), "SESSIONID", True) = 0
                                ' SESSIONID$id: if the server accepts the ID for this connection,
                                ' the key is rotated as in LOGINREQUEST and the ID is adopted,
                                ' which also enables SETPV. A rejected ID gets no reply here.
                                If buffer.Length = 2 Then
                                    SessionID = buffer(1)

                                    If wsServer.AcceptSession(SessionID, Me) Then
                                        CheckKey = _key
                                        NewKey = wsServer.CreateKey()
                                        _key = NewKey
                                        _sessionID = SessionID
                                        Send("SESSIONIDVERIFIED" & "$" & NewKey, CheckKey)
                                    End If
                                End If

                            Case String.Compare(buffer(0), "CHECKAUTHORIZATION", True) = 0
                                ' CHECKAUTHORIZATION$right$number: the number is only echoed back
                                ' so the client can match the reply. Right 0 is always granted.
                                ' Any other right needs user administration, a user holding that
                                ' right and, when auto-logoff is configured, a login no older than
                                ' UserLoginTime seconds.
                                If buffer.Length = 3 Then
                                    Dim isAuthorised As Boolean = False
                                    Dim Berechtigung As Integer
                                    Dim NumberToSend As Integer
                                    ' PasswortVerwaltung is used as a Boolean here: any nonzero
                                    ' value enables the checks, and zero always leads to
                                    ' AUTHORIZATION_FAILED.
                                    If Projekt.PasswortVerwaltung Then
                                        If Not BenutzerVerwaltung Is Nothing Then
                                            If IntegerTryParse(buffer(1), Berechtigung) AndAlso IntegerTryParse(buffer(2), NumberToSend) Then

                                                If Berechtigung = 0 Then
                                                    isAuthorised = True
                                                Else

                                                    If BenutzerVerwaltung.BenutzerHatBerechtigung(_user, Berechtigung) Then
                                                        'Autologoff
                                                        If BenutzerVerwaltung.UserLoginTime > 0 Then

                                                            Dim present As DateTime = DateTime.Now
                                                            ' Example: with UserLoginTime 300, a last login 200
                                                            ' s ago grants access, while one 400 s ago denies
                                                            ' it. A _loginTime that is not in the past also
                                                            ' denies.
                                                            If present > _loginTime Then
                                                                Dim maxlogintime As TimeSpan = TimeSpan.FromSeconds(BenutzerVerwaltung.UserLoginTime)
                                                                Dim realLoginTime As TimeSpan = present.Subtract(_loginTime)
                                                                If realLoginTime <= maxlogintime Then
                                                                    isAuthorised = True
                                                                End If
                                                            End If

                                                        Else
                                                            isAuthorised = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If isAuthorised Then
                                        ' Granting resets _loginTime, so the auto-logoff interval
                                        ' counts from the last successful check rather than from
                                        ' the original login.
                                        _loginTime = DateTime.Now
                                        Send("ACCESS_GRANTED$" & NumberToSend.ToString)
                                    Else
                                        ' The failure reply also carries the requested right, so
                                        ' the client can see which check failed.
                                        Send("AUTHORIZATION_FAILED$" & NumberToSend.ToString & "$" & Berechtigung.ToString)
                                    End If
                                End If

                            Case String.Compare(buffer(0), "REQUEST_ACCESS", True) = 0
                                ' REQUEST_ACCESS$user$x$right$number: the user, the third token
                                ' and this connection's IPADDRESS are passed to
                                ' isWebRemoteLoginAllowed, and the user must also hold the right.
                                ' On success the connection switches _user to that user and
                                ' restarts the login clock, but no session ID is created.
                                If buffer.Length = 5 Then
                                    Dim isAuthorised As Boolean = False
                                    Dim _username As String = buffer(1)
                                    Dim ipAdresse As String = buffer(2)
                                    Dim Berechtigung As Integer
                                    Dim NumberToSend As Integer
                                    If IntegerTryParse(buffer(3), Berechtigung) AndAlso IntegerTryParse(buffer(4), NumberToSend) Then

                                        Dim WebLoginIP As String = ""
                                        Try
                                            WebLoginIP = Me.IPADDRESS()
                                        Catch ex As Exception

                                        End Try
                                        If BenutzerVerwaltung.isWebRemoteLoginAllowed(_username, ipAdresse, WebLoginIP) Then
                                            isAuthorised = BenutzerVerwaltung.BenutzerHatBerechtigung(_username, Berechtigung)
                                        End If
                                    End If

                                    If isAuthorised Then
                                        _user = _username
                                        _loginTime = DateTime.Now
                                        Send("ACCESS_GRANTED$" & NumberToSend.ToString)
                                    Else
                                        Send("ACCESS_DENIED$" & NumberToSend.ToString)
                                    End If
                                End If

                            Case String.Compare(buffer(0), "REGPV", True) = 0
                                ' REGPV$fieldID$entry$entry...: each accepted entry becomes one
                                ' watched value of the field. An entry is either
                                ' GR/PV/Offset/BitAnzahl[/arrayIndex] with an optional type tag
                                ' such as /GP, or a line-chart entry
                                ' PV=GR,PV,Offset,BitAnzahl,arrayIndex#ANZ=...#DT=... tagged
                                ' /Liniendiagramm.
                                If buffer.Length >= 3 Then

                                    ' These four lists are filled in step, so index i describes
                                    ' the same entry in each list; fieldPV's per-index lookups
                                    ' rely on this alignment.
                                    Dim pvList As New List(Of ModGlobal.PVADR)
                                    Dim arrayOffsets As New List(Of Integer)
                                    Dim anzeigeTypen As New List(Of AnzeigeTyp)
                                    Dim xtrafields As New List(Of String)


                                    Dim fieldID As Integer
                                    If IntegerTryParse(buffer(1), fieldID) Then
                                        If fieldID >= 0 Then
                                            Dim xtrafield As String
                                            Dim displayType As Integer
                                            Dim arrayoffset As Integer
                                            Dim GR As Integer
                                            Dim PV As Integer
                                            Dim offset As Integer
                                            Dim BA As Integer
                                            Dim AnzahlDatenPunkte As Integer

                                            For i As Integer = 2 To buffer.Length - 1
                                                xtrafield = ""
                                                If buffer(i) IsNot Nothing AndAlso buffer(i) <> String.Empty Then

                                                    displayType = 0 'Anzeigetyp 0 ist kein definierter Anzeigetyp und wird wie Anzeigetyp "Undefiniert" behandelt

                                                    ' Line-chart entry: s(0) holds the comma-separated
                                                    ' address after PV=, and s(1)#s(2) (the ANZ= and DT=
                                                    ' parts) are kept as the extra field, which
                                                    ' GetUpdateString parses for the point count and
                                                    ' data type. Continue For skips the slash-based
                                                    ' parsing and checks below.
                                                    If InStr(1, buffer(i), "/Liniendiagramm") Then
                                                        displayType = AnzeigeTyp.Liniendiagramm
                                                        buffer(i) = Replace(buffer(i), "/Liniendiagramm", "").Trim
                                                        Dim s() = Split(buffer(i), "#")
                                                        xtrafield = s(1) & "#" & s(2)
                                                        s(0) = Replace(s(0), "PV=", "")
                                                        Dim pvInfo() As String = s(0).Split(CChar(","))
                                                        IntegerTryParse(pvInfo(0), GR)
                                                        IntegerTryParse(pvInfo(1), PV)
                                                        IntegerTryParse(pvInfo(2), offset)
                                                        IntegerTryParse(pvInfo(3), BA)
                                                        If pvInfo.Length >= 4 Then
                                                            IntegerTryParse(pvInfo(4), arrayoffset)
                                                        End If
                                                        arrayOffsets.Add(arrayoffset)
                                                        anzeigeTypen.Add(CType(displayType, AnzeigeTyp))
                                                        Dim pstmp As New ModGlobal.PVADR
                                                        pstmp.GR = CType(GR, Int16)
                                                        pstmp.PV = CType(PV, Int16)
                                                        pstmp.Offset = CType(offset, Int16)
                                                        pstmp.BitAnzahl = CType(BA, Int16)
                                                        pstmp.ArrayIndex = arrayoffset
                                                        pvList.Add(pstmp)
                                                        xtrafields.Add(xtrafield)
                                                        Continue For
                                                    End If


                                                    ' The tag checks run in this order and each may
                                                    ' overwrite displayType, so when several tags are
                                                    ' present the last matching one wins. The tag text
                                                    ' is removed before the address is split.
                                                    If InStr(1, buffer(i), "/Bitschalter") Then
                                                        displayType = AnzeigeTyp.Bitschalter
                                                        buffer(i) = Replace(buffer(i), "/Bitschalter", "").Trim
                                                        xtrafield = "Bitschalter"
                                                    End If

                                                    If InStr(1, buffer(i), "/ASCII") Then
                                                        displayType = AnzeigeTyp.ASCII
                                                        buffer(i) = Replace(buffer(i), "/ASCII", "").Trim
                                                        xtrafield = "ASCII"
                                                    End If

                                                    If InStr(1, buffer(i), "/FPmitVZ") Then
                                                        displayType = AnzeigeTyp.FPmitVZ
                                                        buffer(i) = Replace(buffer(i), "/FPmitVZ", "").Trim
                                                        xtrafield = "FPmitVZ"
                                                    End If

                                                    If InStr(1, buffer(i), "/FPohneVZ") Then
                                                        displayType = AnzeigeTyp.FPohneVZ
                                                        buffer(i) = Replace(buffer(i), "/FPohneVZ", "").Trim
                                                        xtrafield = "FPohneVZ"
                                                    End If

                                                    If InStr(1, buffer(i), "/GP") Then
                                                        displayType = AnzeigeTyp.Gleitpunkt
                                                        buffer(i) = Replace(buffer(i), "/GP", "").Trim
                                                        xtrafield = "GP"
                                                    End If

                                                    If InStr(1, buffer(i), "/ToggleBit") Then
                                                        displayType = AnzeigeTyp.ToggleBit
                                                        buffer(i) = Replace(buffer(i), "/ToggleBit", "").Trim
                                                        xtrafield = "ToggleBit"
                                                    End If


                                                    ' An address is accepted only when GR and PV lie in
                                                    ' 0..255 and Offset and BitAnzahl are non-negative
                                                    ' integers.
                                                    Dim pvData() As String = buffer(i).Split(CChar("/"))
                                                    If pvData IsNot Nothing AndAlso pvData.Length >= 4 Then
                                                        If [Global].IntegerTryParse(pvData(0), GR) AndAlso GR >= 0 AndAlso GR <= 255 AndAlso _
                                                        [Global].IntegerTryParse(pvData(1), PV) AndAlso PV >= 0 AndAlso PV <= 255 AndAlso _
                                                        [Global].IntegerTryParse(pvData(2), offset) AndAlso offset >= 0 AndAlso _
                                                        [Global].IntegerTryParse(pvData(3), BA) AndAlso BA >= 0 Then

                                                            ' Registering needs read or write rights for this
                                                            ' client IP on the GR; entries without them are
                                                            ' dropped without a reply.
                                                            Dim rights As String = WhiteList.GetRights_WEB(Me.IPADDRESS, GR)

                                                            If rights = "R" OrElse rights = "W" Then

                                                                If pvData.Length >= 4 Then

                                                                    ' The optional fifth part is the array index;
                                                                    ' without it, 0 is used.
                                                                    If pvData.Length >= 5 Then [Global].IntegerTryParse(pvData(4), arrayoffset) Else arrayoffset = 0
                                                                    'fuer arrayoffsets und anzeigetypen muessen die positionen in allen 3 listen stimmen
                                                                    arrayOffsets.Add(arrayoffset)
                                                                    anzeigeTypen.Add(CType(displayType, AnzeigeTyp))

                                                                End If


                                                                Dim pstmp As New ModGlobal.PVADR
                                                                pstmp.GR = CType(GR, Int16)
                                                                pstmp.PV = CType(PV, Int16)
                                                                pstmp.Offset = CType(offset, Int16)
                                                                pstmp.BitAnzahl = CType(BA, Int16)
                                                                pstmp.ArrayIndex = arrayoffset
                                                                pvList.Add(pstmp)
                                                                xtrafields.Add(xtrafield)
                                                            End If

                                                        End If
                                                    End If

                                                End If
                                            Next


                                            ' The field is added only if at least one entry
                                            ' survived. fieldID is not checked against earlier
                                            ' registrations.
                                            If pvList IsNot Nothing AndAlso pvList.Count > 0 _
                                                AndAlso anzeigeTypen IsNot Nothing AndAlso anzeigeTypen.Count = pvList.Count Then
                                                _fieldPVList.Add(New fieldPV(fieldID, pvList, arrayOffsets, anzeigeTypen, xtrafields))
                                            End If
                                        End If

                                    End If

                                End If


                            ' SETPV$GR/PV/Offset/BitAnzahl[/arrayIndex][/tag]=value: the address
                            ' is parsed like a REGPV entry, write right 'W' is required for this
                            ' IP and GR, and SetPVValue then converts the value according to
                            ' displayType.
                            Case String.Compare(buffer(0), "SETPV", True) = 0

                                Dim pvValue() As String = Nothing
                                Dim pv() As String = Nothing
                                Dim displayType As Integer = 0
                                Dim arrayoffset As Integer
                                ' nur eine angemeldete Verbindung (LOGIN oder angenommene SESSIONID) schreibt
                                If wsServer.AllowInput AndAlso _sessionID IsNot Nothing AndAlso _sessionID <> String.Empty Then
                                    If buffer.Length = 2 Then
                                        If buffer(1) IsNot Nothing AndAlso buffer(1) <> String.Empty Then
                                            ' Only the part before the first '=' and the part
                                            ' between the first and second '=' are used; anything
                                            ' after a second '=' is ignored.
                                            pvValue = buffer(1).Split(CChar("="))
                                            If pvValue IsNot Nothing AndAlso pvValue.Length >= 2 Then

                                                If InStr(1, pvValue(0), "/Bitschalter") Then
                                                    displayType = AnzeigeTyp.Bitschalter
                                                    pvValue(0) = Replace(pvValue(0), "/Bitschalter", "").Trim
                                                End If

                                                If InStr(1, pvValue(0), "/ASCII") Then
                                                    displayType = AnzeigeTyp.ASCII
                                                    buffer(0) = Replace(pvValue(0), "/ASCII", "").Trim
                                                End If

                                                If InStr(1, pvValue(0), "/FPmitVZ") Then
                                                    displayType = AnzeigeTyp.FPmitVZ
                                                    buffer(0) = Replace(pvValue(0), "/FPmitVZ", "").Trim
                                                End If

                                                If InStr(1, pvValue(0), "/FPohneVZ") Then
                                                    displayType = AnzeigeTyp.FPohneVZ
                                                    pvValue(0) = Replace(pvValue(0), "/FPohneVZ", "").Trim
                                                End If

                                                If InStr(1, pvValue(0), "/GP") Then
                                                    displayType = AnzeigeTyp.Gleitpunkt
                                                    pvValue(0) = Replace(pvValue(0), "/GP", "").Trim
                                                End If

                                                If InStr(1, pvValue(0), "/ToggleBit") Then
                                                    displayType = AnzeigeTyp.ToggleBit
                                                    pvValue(0) = Replace(pvValue(0), "/ToggleBit", "").Trim
                                                End If
                                                pv = pvValue(0).Split(CChar("/"))

                                                If pv IsNot Nothing AndAlso pv.Length >= 4 Then

                                                    Dim GR As Integer
                                                    Dim pvNr As Integer
                                                    Dim offset As Integer
                                                    Dim bitAnzahl As Integer

                                                    If [Global].IntegerTryParse(pv(0), GR) AndAlso GR >= 0 AndAlso GR <= 255 AndAlso _
                                                            [Global].IntegerTryParse(pv(1), pvNr) AndAlso pvNr >= 0 AndAlso pvNr <= 255 AndAlso _
                                                            [Global].IntegerTryParse(pv(2), offset) AndAlso offset >= 0 AndAlso _
                                                            [Global].IntegerTryParse(pv(3), bitAnzahl) AndAlso bitAnzahl >= 0 Then

                                                        ' arrayoffset stays 0 unless a fifth address part
                                                        ' parses as an integer.
                                                        If pv.Length >= 5 Then
                                                            Dim arraycounter As Integer
                                                            If [Global].IntegerTryParse(pv(4), arraycounter) Then
                                                                arrayoffset = arraycounter
                                                            End If
                                                        End If


                                                        Dim pvAdr As New ModGlobal.PVADR
                                                        pvAdr.GR = CType(GR, Int16)
                                                        pvAdr.PV = CType(pvNr, Int16)
                                                        pvAdr.Offset = CType(offset, Int16)
                                                        pvAdr.BitAnzahl = CType(bitAnzahl, Int16)

                                                        ' Without write rights the attempt is logged and the
                                                        ' method returns at once. This message then does not
                                                        ' count in Jobs, and the timing log after the Try
                                                        ' block is skipped.
                                                        If WhiteList.GetRights_WEB(Me.IPADDRESS, GR) = "W" Then
                                                            SetPVValue(pvAdr, pvValue(1), arrayoffset, CType(displayType, AnzeigeTyp))
                                                        Else
                                                            DebugMeldung("WEBREMOTE Write NO RIGHTS " & Me.IPADDRESS, 2)
                                                            Return
                                                        End If



                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                pvValue = Nothing
                                pv = Nothing

                            ' GETNTEXT$n$gr$pv: replies SETNTEXT$n$text with the trimmed text from
                            ' GetFieldtext, or with an empty text when that returns Nothing. n is
                            ' only echoed back; unparsable or out-of-range numbers get no reply.
                            Case String.Compare(buffer(0), "GETNTEXT", True) = 0
                                Dim text As String = Nothing
                                If buffer.Length = 4 Then 'tag, n, gr, pv
                                    Dim n, gr, pv As Integer
                                    If IntegerTryParse(buffer(1), n) AndAlso IntegerTryParse(buffer(2), gr) AndAlso IntegerTryParse(buffer(3), pv) Then
                                        If n >= 0 AndAlso gr >= 1 AndAlso pv >= 0 Then
                                            text = GetFieldtext(pv, gr)
                                            If text IsNot Nothing Then
                                                text = text.Trim()
                                            Else
                                                text = String.Empty
                                            End If
                                            Send("SETNTEXT$" & n.ToString & "$" & text)
                                        End If
                                    End If
                                End If
                                text = Nothing

                            Case String.Compare(buffer(0), "BEGINUPDATE", True) = 0

                                ' Starts the push loop; another BEGINUPDATE while the loop runs
                                ' has no effect.
                                BeginUpdate()

                            Case Else


                        End Select


                        ' Counted for every non-empty message that reaches this point, including
                        ' unknown commands.
                        Jobs += 1

                    End If

                End If
            Else
                ' Without a server object there is nothing to log in against, so the connection is
                ' closed.
                Close()
            End If
        Catch ex As Exception
            ' Exceptions are logged only when TIME_WEB is set; otherwise they are swallowed and
            ' the connection stays open.
            If TIME_WEB Then
                Dim text As String = ""
                text = "WEBSOCKET error : " & ex.ToString()
                VBASIC_ERROR_LOG(text)
            End If
        Finally
            separator = Nothing
            buffer = Nothing
            value = Nothing
            CheckKey = Nothing
            NewKey = Nothing
            SessionID = Nothing
            binding = Nothing
            connector = Nothing

        End Try


        If TIME_WEB Then
            Dim TimeNow As Long = Environment.TickCount
            ' Environment.TickCount is in milliseconds; handling that took more than 100 ms is
            ' logged as time-critical.
            If (TimeNow - TimeMark) > 100 Then

                Dim text As String = ""
                text = "WEBSOCKET time critical : " & (TimeNow - TimeMark) & " msecs"
                VBASIC_ERROR_LOG(text)

            End If
        End If

    End Sub

    Public Sub ProcessMessageEnde()

    End Sub

    ''' <summary>
    ''' Writes a client-supplied value to pv, converting the text according to the display type.
    ''' Array variables (VDF_ARRAY_OF_INTEGER) are written item by item starting at arrayOffset.
    ''' Nothing happens in read-only mode, for a zero bit count or for a Nothing value. Every
    ''' exception is swallowed, so a bad value is dropped without a reply.
    ''' </summary>
    Private Sub SetPVValue(ByVal pv As ModGlobal.PVADR, ByVal pvValue As String, ByVal arrayOffset As Integer, ByVal at As AnzeigeTyp)
        If WEBREMOTE_READONLY Then Return
        Try
            Dim gr As Int32
            Dim pva_Value_int16 As Int16
            Dim pva_highValue_int16 As Int16
            Dim pva_value As Single
            Dim isarray As Boolean
            If pv.BitAnzahl > 0 AndAlso pvValue IsNot Nothing Then
                isarray = False
                If VDF(pv.GR, pv.PV).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                    isarray = True
                End If
                Select Case at
                    Case AnzeigeTyp.FPmitVZ
                        ' For 16 bits or fewer, the parsed number is clamped to the Int16 range
                        ' and rounded by Convert.ToInt16: '40000' becomes 32767 and '2.5' becomes
                        ' 2, since halves round to even.
                        If pv.BitAnzahl <= 16 Then
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                If pva_value > Int16.MaxValue Then
                                    pva_value = Int16.MaxValue
                                ElseIf pva_value < Int16.MinValue Then
                                    pva_value = Int16.MinValue
                                End If
                                If isarray Then
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, Convert.ToInt16(pva_value))
                                Else
                                    SchreibePV16(Convert.ToInt16(pva_value), pv, -1)
                                End If
                            End If
                        Else
                            ' Wider values are clamped to the Int32 range. In arrays, the two
                            ' words produced by Int32ToInt16 go to arrayOffset and the next item,
                            ' with pva_Value_int16 first.
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                If pva_value > Int32.MaxValue Then
                                    pva_value = Int32.MaxValue
                                ElseIf pva_value < Int32.MinValue Then
                                    pva_value = Int32.MinValue
                                End If
                                If isarray Then
                                    Int32ToInt16(Convert.ToInt32(pva_value), pva_Value_int16, pva_highValue_int16)
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, pva_Value_int16)
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + 1, pva_highValue_int16)
                                Else
                                    SchreibePV32I(Convert.ToInt32(pva_value), pv)
                                End If
                            End If
                        End If
                    Case AnzeigeTyp.FPohneVZ
                        ' Unsigned 16-bit values are clamped to 0..65535, so '-5' becomes 0 and
                        ' '70000' becomes 65535. The result then passes through UInt16ToInt16
                        ' before the write.
                        If pv.BitAnzahl <= 16 Then
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                If pva_value > UInt16.MaxValue Then
                                    pva_value = UInt16.MaxValue
                                ElseIf pva_value < 0 Then
                                    pva_value = 0
                                End If
                                Dim toSendInt16 As Int16 = UInt16ToInt16(CType(pva_value, UInt16))
                                If isarray Then
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, toSendInt16)
                                Else
                                    SchreibePV16(toSendInt16, pv, -1)
                                End If
                            End If
                        Else
                            ' Unsigned wider values are clamped at 0 from below; non-array writes
                            ' go through UInt32ToInt32.
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                If pva_value > UInt32.MaxValue Then
                                    pva_value = UInt32.MaxValue
                                ElseIf pva_value < 0 Then
                                    pva_value = 0
                                End If
                                If isarray Then
                                    Int32ToInt16(Convert.ToInt32(pva_value), pva_Value_int16, pva_highValue_int16)
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, pva_Value_int16)
                                    cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + 1, pva_highValue_int16)
                                Else
                                    SchreibePV32I(UInt32ToInt32(Convert.ToUInt32(pva_value)), pv)
                                End If
                            End If
                        End If
                    Case AnzeigeTyp.Bitschalter
                        ' Bitschalter spreads the value over BitAnzahl consecutive 16-bit words.
                        ' Bit i of the value sets or clears bit 0 of word PV+i (or array item
                        ' arrayOffset+i), and the word's other bits are kept. Example: BitAnzahl 3
                        ' with value 5 (binary 101) sets bit 0 in the first and third words and
                        ' clears it in the second.
                        If pv.BitAnzahl > 0 Then
                            'byte
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                For i As Integer = 0 To pv.BitAnzahl - 1
                                    Dim pvadr As New ModGlobal.PVADR
                                    Dim bitValue As Int16
                                    pvadr.GR = pv.GR
                                    pvadr.PV = CType(pv.PV + i, Int16)
                                    pvadr.Offset = 0
                                    pvadr.BitAnzahl = 16
                                    If isarray Then
                                        bitValue = CType([Global].ReadArrayItem(pv.GR, pv.PV, arrayOffset + i), Int16)
                                    Else
                                        bitValue = LesePV16(pvadr)
                                    End If
                                    Dim doset As Boolean = IsBit16(CType(CInt(pva_value), Int16), CByte(i))
                                    If doset Then
                                        bitValue = [Global].SetBit16(bitValue, CByte(0))
                                    Else
                                        bitValue = [Global].ClearBit16(bitValue, CByte(0))
                                    End If
                                    If isarray Then
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + i, Convert.ToInt16(bitValue))
                                    Else
                                        SchreibePV16(bitValue, pvadr, -1)
                                    End If
                                Next i
                            End If
                        End If

                    Case AnzeigeTyp.Gleitpunkt
                        ' Floating point is written only for more than 16 bits. SingleToInt16
                        ' splits the Single into two words. If the variable has a coupling
                        ' (Kopplung > 0) whose channel has Vkk32B_HL set, the two words are
                        ' written in swapped order; Kopplung 0 uses the default order.
                        If pv.BitAnzahl > 16 Then
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                Dim Kopplung As Integer
                                Dim hnlf As Integer

                                SingleToInt16(pva_value, pva_Value_int16, pva_highValue_int16)
                                Kopplung = VDF(pv.GR, pv.PV).Kopplung
                                If Kopplung > 0 Then
                                    hnlf = Projekt.Kanal(Kopplung - 1, 0)
                                End If
                                If isarray Then
                                    If (Kopplung > 0 AndAlso Kanal_Info(Kopplung - 1).Vkk32B_HL) Then 'nicht genau bekannt (ein64b)
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, pva_highValue_int16)
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + 1, pva_Value_int16)
                                    Else
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, pva_Value_int16)
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + 1, pva_highValue_int16)
                                    End If

                                Else
                                    If (Kopplung > 0 AndAlso Kanal_Info(Kopplung - 1).Vkk32B_HL) Then
                                        SchreibePV32(pva_highValue_int16, pva_Value_int16, pv)
                                    Else
                                        SchreibePV32(pva_Value_int16, pva_highValue_int16, pv)
                                    End If
                                End If
                            End If
                        End If
                    ' ToggleBit ignores the sent value and flips the bit numbered by pv.Offset in
                    ' the 16-bit word. The detour through an Int32 and its low two bytes (on a
                    ' little-endian host) keeps bit 15 from overflowing. With Offset 15, word 0
                    ' gives 32768, which reads back as -32768; with Offset 3, 1 becomes 9.
                    Case AnzeigeTyp.ToggleBit
                        'bit toggeln
                        Dim pvadr As New ModGlobal.PVADR
                        Dim toggleValue As Int16
                        Dim toggled As Int32
                        Dim bytes() As Byte
                        pvadr.GR = pv.GR
                        pvadr.PV = pv.PV
                        pvadr.Offset = 0
                        pvadr.BitAnzahl = 16
                        If isarray Then
                            toggleValue = CType([Global].ReadArrayItem(pv.GR, pv.PV, arrayOffset), Int16)
                        Else
                            toggleValue = LesePV16(pvadr)
                        End If

                        toggled = toggleValue Xor (1 << pv.Offset)
                        bytes = BitConverter.GetBytes(toggled)
                        toggleValue = BitConverter.ToInt16(bytes, 0)

                        If isarray Then
                            cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, toggleValue)
                        Else
                            SchreibePV16(toggleValue, pvadr, -1)
                        End If

                    Case AnzeigeTyp.Undefiniert
                        ' Undefiniert: up to 16 bits the value is converted with CType to Int16,
                        ' and array targets pass arrayOffset to SchreibePV16 where non-arrays pass
                        ' -1. Above 16 bits only exactly 32 bits is written; other widths are
                        ' ignored.
                        If pv.BitAnzahl <= 16 Then
                            If [Global].SingleTryParse(pvValue, pva_value) Then
                                If isarray Then
                                    SchreibePV16(CType(pva_value, Int16), pv, arrayOffset)
                                Else
                                    SchreibePV16(CType(pva_value, Int16), pv, -1)
                                End If
                            End If
                        Else
                            If pv.BitAnzahl = 32 Then
                                If [Global].SingleTryParse(pvValue, pva_value) Then
                                    If isarray Then
                                        Int32ToInt16(Convert.ToInt32(pva_value), pva_Value_int16, pva_highValue_int16)
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset, pva_Value_int16)
                                        cScriptVdf.WriteArrayItem(pv.GR, pv.PV, arrayOffset + 1, pva_highValue_int16)
                                    Else
                                        SchreibePV32I(UInt32ToInt32(Convert.ToUInt32(pva_value)), pv)
                                    End If
                                End If
                            End If
                        End If
                    ' ASCII text is passed to SchreibeASCII unchanged; non-array targets pass -1
                    ' in place of the offset.
                    Case AnzeigeTyp.ASCII
                        If isarray Then
                            SchreibeASCII(pvValue, pv, arrayOffset)
                        Else
                            SchreibeASCII(pvValue, pv, -1)
                        End If
                End Select

            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Returns the upper byte of the low 16 bits, computed from a four-digit hex string. For 300
    ''' the hex is 12C, padded to 012C, which gives 1. Larger values keep only their last four hex
    ''' digits.
    ''' </summary>
    Private Function HighByte(ByVal i1 As Integer) As Byte

        Dim s As String
        s = Right("0000" & Hex(i1), 4)
        HighByte = CByte(Val("&H" & Mid(s, 1, 2)))
    End Function

    ''' <summary>
    ''' Same padding, but takes the last two hex digits: 300 gives 2C, which is 44.
    ''' </summary>
    Private Function LowByte(ByVal i1 As Integer) As Byte

        Dim s As String
        s = Right("0000" & Hex(i1), 4)
        LowByte = CByte(Val("&H" & Mid(s, 3, 2)))
    End Function

    ''' <summary>
    ''' Encodes str with the given key, or with _key when key is empty or Nothing. The result is
    ''' converted to UTF-8 and sent as one unmasked final text frame whose first byte is 129.
    ''' Lengths count UTF-8 bytes, which can exceed the character count. Nothing is sent for an
    ''' empty string or a disconnected socket.
    ''' </summary>
    Private Sub Send(ByVal str As String, Optional ByVal key As String = "")

        Dim encoded As String = Nothing
        Dim buffer() As Byte = Nothing
        Dim bytes() As Byte = Nothing
        Dim len() As Byte


        Try
            If _socket IsNot Nothing AndAlso _socket.Connected Then
                If str IsNot Nothing AndAlso str <> String.Empty Then
                    If key Is Nothing OrElse key = String.Empty Then
                        encoded = xorEncode(str, _key)
                    Else
                        encoded = xorEncode(str, key)
                    End If
                    buffer = Encoding.UTF8.GetBytes(encoded)
                    ' Short payloads put their length in the second byte: 10 bytes give the header
                    ' 129, 10.
                    If buffer.Length < 126 Then
                        bytes = New Byte(buffer.Length + 1) {}
                        bytes(0) = 129
                        bytes(1) = CByte(buffer.Length)
                        buffer.CopyTo(bytes, 2)

                    ElseIf buffer.Length < 32767 Then
                        bytes = New Byte(buffer.Length + 3) {}
                        bytes(0) = 129
                        bytes(1) = 126
                        bytes(2) = HighByte(buffer.Length)
                        bytes(3) = LowByte(buffer.Length)
                        buffer.CopyTo(bytes, 4)


                    Else
                        ' Longer payloads use the 127 marker and an 8-byte big-endian length. Only
                        ' the low four bytes are filled, reversed from BitConverter's order on a
                        ' little-endian host; bytes 2 to 5 stay 0 from the new array.
                        bytes = New Byte(buffer.Length + 9) {}
                        bytes(0) = 129
                        bytes(1) = 127
                        len = BitConverter.GetBytes(buffer.Length)
                        bytes(6) = len(3)
                        bytes(7) = len(2)
                        bytes(8) = len(1)
                        bytes(9) = len(0)
                        buffer.CopyTo(bytes, 10)
                    End If

                    _socket.Send(bytes, bytes.Length, SocketFlags.None)
                End If
            End If
        Catch ex As Exception
            ' A failed send raises Disconnected but leaves the socket and the receive chain as
            ' they are.
            RaiseEvent Disconnected(Me, EventArgs.Empty)
        Finally
            encoded = Nothing
            buffer = Nothing
            bytes = Nothing
        End Try


    End Sub
#End Region

#Region "helper functions"


#Region "updating"

    ''' <summary>
    ''' Starts UpdateClient on a new thread unless the previous one is still alive, so one
    ''' connection runs at most one push loop; a failure to start is ignored.
    ''' </summary>
    Private Sub BeginUpdate()

        Try
            If _updateThread IsNot Nothing AndAlso _updateThread.IsAlive Then Return
            _updateClient = True
            _updateThread = New Thread(AddressOf UpdateClient)
            _updateThread.Start()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' If no push loop is running, this closes the socket and raises Disconnected at once.
    ''' Otherwise it only clears _updateClient and leaves the closing to the loop's exit, which
    ''' checks _closing. Close sets _closing before calling here, and that order is what makes the
    ''' loop's exit close the socket.
    ''' </summary>
    Private Sub EndUpdate()

        Try
            If Not _updateClient Then
                If _socket IsNot Nothing Then
                    _socket.Close()
                    _socket = Nothing
                End If
                RaiseEvent Disconnected(Me, Nothing)
            Else
                _updateClient = False
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Push loop: about every 10 ms it asks each registered field for its changed values and sends
    ''' them, and every CONNECTION_CHECK_INTERVALL seconds it checks the socket. It ends when
    ''' _updateClient is cleared. If _closing is set by then, it closes the socket, resets _closing
    ''' and raises Disconnected.
    ''' </summary>
    Private Sub UpdateClient()
        Dim update As String = Nothing
        Dim sets As Integer = 0
        Try
            While _updateClient
                If _fieldPVList IsNot Nothing AndAlso _fieldPVList.Count > 0 Then
                    For i As Integer = 0 To _fieldPVList.Count - 1
                        If _fieldPVList(i) IsNot Nothing Then
                            update = _fieldPVList(i).GetUpdateString()
                            If update IsNot Nothing AndAlso update <> String.Empty Then
                                ' Each entry in update already begins with '$', so for field 3 a
                                ' message reads like UPDATEPV$3$$1/20/0/16/0=42; it is encoded
                                ' with the current _key.
                                Send("UPDATEPV" & "$" & _fieldPVList(i).fieldID.ToString & "$" & update, _key)
                                sets += 1
                            End If
                            update = Nothing
                        End If
                    Next i
                End If
                ' Jobs counts loop passes that sent at least one message, not the individual
                ' messages.
                If sets > 0 Then
                    Jobs += 1
                    sets = 0
                End If

                ' A dead socket found here ends the loop with _closing set, so the code after the
                ' loop closes the socket and raises Disconnected.
                If DateTime.Now.Subtract(_lastConnectionCheck) > New TimeSpan(0, 0, CONNECTION_CHECK_INTERVALL) Then
                    _lastConnectionCheck = DateTime.Now
                    If Not SocketConnected() Then
                        _updateClient = False
                        _closing = True
                    End If
                End If
                ' The 10 ms pause sets how often values are polled and pushed.
                thread.Sleep(10)

            End While

            If _closing Then
                If _socket IsNot Nothing Then
                    _socket.Close()
                    _socket = Nothing
                End If
                _closing = False
                RaiseEvent Disconnected(Me, Nothing)
            End If


        Catch ex As ThreadAbortException
        Catch ex As Exception
        Finally
            update = Nothing
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Marks the connection as closing, which stops Read from re-arming. EndUpdate then closes the
    ''' socket either now or through the exiting push loop; exceptions are ignored.
    ''' </summary>
    Public Sub Close()

        Try
            _closing = True
            EndUpdate()
        Catch ex As Exception
        End Try
    End Sub


    'Gibt einen kodierten String zurück.
    Private Function xorEncode(ByVal msg As String, ByVal key As String) As String

        ' sbox maps each byte to itself, so the result is a plain XOR of each character code with
        ' the matching key character, with the key repeating from its start. Message 'ab' with key
        ' 'c' gives 97 Xor 99 = 2 and 98 Xor 99 = 1. Applying it again with the same key restores
        ' the text; an empty message gives an empty result.
        Dim sbox() As Byte = Nothing
        Dim sOut As StringBuilder = Nothing
        Try

            ReDim sbox(255)
            For i = 0 To sbox.Length - 1
                sbox(i) = CByte(i)
            Next

            sOut = New StringBuilder

            Dim keyPos As Integer = 0
            For i = 0 To msg.Length - 1
                sOut.Append(Chr(sbox(Asc(msg.Substring(i, 1))) Xor sbox(Asc(key.Substring(keyPos, 1)))))
                ' keyPos wraps to 0 after the last key character, so a one-character key is used
                ' for every position.
                If keyPos < key.Length - 1 Then
                    keyPos += 1
                Else
                    keyPos = 0
                End If
            Next
        Catch ex As Exception

        Finally
            sbox = Nothing
        End Try
        Return sOut.ToString
    End Function


    ''' <summary>
    ''' Same transform as xorEncode, step for step. Because XOR with the same cycling key is its own
    ''' inverse, either function decodes what the other produced.
    ''' </summary>
    Private Function xorDecode(ByVal msg As String, ByVal key As String) As String

        Dim sbox() As Byte = Nothing
        Dim sOut As StringBuilder = Nothing

        Try
            ReDim sbox(255)
            For i = 0 To sbox.Length - 1
                sbox(i) = CByte(i)
            Next

            sOut = New StringBuilder

            Dim keyPos As Integer = 0

            For i = 0 To msg.Length - 1
                sOut.Append(Chr(sbox(Asc(msg.Substring(i, 1))) Xor sbox(Asc(key.Substring(keyPos, 1)))))
                If keyPos < key.Length - 1 Then
                    keyPos += 1
                Else
                    keyPos = 0
                End If
            Next

        Catch ex As Exception

        Finally
            sbox = Nothing
        End Try
        Return sOut.ToString
    End Function

#End Region

    ''' <summary>
    ''' One registered field: the addresses, array indexes, display types and extra texts from
    ''' REGPV, aligned by index, plus the last value reported for each entry, so that
    ''' GetUpdateString can report only changes.
    ''' </summary>
    Private Class fieldPV

        Private _fieldID As Integer
        Public ReadOnly Property fieldID() As Integer
            Get
                Return _fieldID
            End Get
        End Property

#Region "declarations"

        Private _pvList As List(Of ModGlobal.PVADR)
        Private _arrayOffsets As List(Of Integer)
        Private _anzeigeTypen As List(Of AnzeigeTyp)
        Private _xtra As List(Of String)
        ''' <summary>
        ''' Last numeric value reported per entry, stored as Single; ASCII and line-chart entries
        ''' use _lastStringValueList instead.
        ''' </summary>
        Private _lastValueList() As Single
        Private _lastStringValueList() As String

        ''' <summary>
        ''' False until the first GetUpdateString pass that completes; that pass therefore reports
        ''' every entry once.
        ''' </summary>
        Private _initialized As Boolean

#End Region

#Region "constructor / destructor / dispose"

        ''' <summary>
        ''' Lists are kept only when non-empty. The last-value arrays are sized to the address
        ''' count, so every list passed in must have that same count for the index-based lookups to
        ''' hold.
        ''' </summary>
        Public Sub New(ByVal fieldID As Integer, ByVal pvList As List(Of ModGlobal.PVADR), ByVal arrayOffsets As List(Of Integer), _
                       ByVal anzeigeTypen As List(Of AnzeigeTyp), ByVal xtra As List(Of String))
            _fieldID = fieldID

            _initialized = False
            If pvList IsNot Nothing AndAlso pvList.Count > 0 Then
                _pvList = pvList
                ReDim _lastValueList(_pvList.Count - 1)
                ReDim _lastStringValueList(_pvList.Count - 1)
            End If
            If arrayOffsets IsNot Nothing AndAlso arrayOffsets.Count > 0 Then
                _arrayOffsets = arrayOffsets
            End If
            If anzeigeTypen IsNot Nothing AndAlso anzeigeTypen.Count > 0 Then
                _anzeigeTypen = anzeigeTypen
            End If
            If xtra IsNot Nothing AndAlso xtra.Count > 0 Then
                _xtra = xtra
            End If


        End Sub

#End Region

#Region "usage"

        ''' <summary>
        ''' Reads each entry's current value according to its display type. For every entry whose
        ''' value differs from the last one reported, it appends
        ''' '$GR/PV/Offset/BitAnzahl/arrayIndex=value', for example '$1/20/0/16/0=42'. It returns an
        ''' empty string when nothing changed, and Nothing when the field has no addresses or a read
        ''' fails.
        ''' </summary>
        Public Function GetUpdateString() As String

            Dim sb As StringBuilder = Nothing
            Dim value As Double
            Dim lastValue As Double
            Dim stringValue As String = Nothing
            Dim laststringValue As String = Nothing

            Try
                If _pvList IsNot Nothing AndAlso _pvList.Count > 0 Then

                    sb = New StringBuilder()
                    Dim gr As Integer
                    Dim pv As Integer
                    Dim o As Integer
                    Dim bitanzahl As Integer
                    Dim arrayoffset As Integer
                    Dim displayType As AnzeigeTyp
                    Dim isarray As Boolean

                    For i As Integer = 0 To _pvList.Count - 1

                        gr = _pvList(i).GR
                        pv = _pvList(i).PV
                        o = _pvList(i).Offset
                        bitanzahl = _pvList(i).BitAnzahl
                        isarray = False
                        If VDF(gr, pv).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                            isarray = True
                        End If
                        arrayoffset = _pvList(i).ArrayIndex
                        displayType = _anzeigeTypen(i)

                        Select Case displayType
                            Case AnzeigeTyp.ASCII
                                If isarray Then
                                    stringValue = LeseASCII(_pvList(i), arrayoffset, True).Trim
                                Else
                                    stringValue = LeseASCII(_pvList(i), -1, True).Trim
                                End If

                            Case AnzeigeTyp.FPmitVZ
                                ' Up to 16 bits, array items narrower than 16 bits are cut down
                                ' with GetBits16 using Offset and BitAnzahl; wider values are read
                                ' with LesePVA.
                                If _pvList(i).BitAnzahl <= 16 Then
                                    If isarray Then
                                        If _pvList(i).BitAnzahl < 16 Then
                                            Dim word16 As Int16
                                            word16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset), Int16)
                                            value = GetBits16(word16, CByte(_pvList(i).Offset), CByte(_pvList(i).BitAnzahl))
                                        Else
                                            value = [Global].ReadArrayItem(gr, pv, arrayoffset)
                                        End If
                                    Else
                                        value = LesePV16(_pvList(i))
                                    End If
                                Else
                                    value = LesePVA(_pvList(i))
                                End If

                            Case AnzeigeTyp.FPohneVZ
                                If _pvList(i).BitAnzahl <= 16 Then
                                    Dim value16 As Int16
                                    If isarray Then
                                        value16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset), Int16)
                                    Else
                                        value16 = LesePV16(_pvList(i))
                                    End If

                                    ' if negative value -> 16 bit complement instead of sign bit
                                    Dim sValue As String = ""
                                    Dim out As Integer
                                    ' A negative Int16 is reported as its unsigned 16-bit value.
                                    ' Hex(-1) is FFFF, '&HFFFFF' is 1048575, and subtracting
                                    ' 983040 (hex F0000) leaves 65535.
                                    If value16 < 0 Then
                                        sValue = Hex(value16)
                                        out = CInt(Val("&HF" & sValue) - 983040)
                                    Else
                                        out = value16
                                    End If
                                    value = out
                                Else
                                    '32bit-float ohne vz - wird wohl nicht unterstützt
                                    Dim sValue As String = ""
                                    ' The wide case builds an 8-digit hex string, high byte first.
                                    ' In arrays, the item at arrayoffset supplies the first four
                                    ' digits and the next item the last four: 0001 and 0002 give
                                    ' 00010002, which is 65538. Otherwise LesePV32 supplies all
                                    ' four bytes.
                                    If isarray Then
                                        Dim word16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset), Int16)
                                        Dim dWORD() As Byte = BitConverter.GetBytes(word16)
                                        sValue &= Right("00" & Hex(dWORD(1)), 2)
                                        sValue &= Right("00" & Hex(dWORD(0)), 2)
                                        word16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + 1), Int16)
                                        dWORD = BitConverter.GetBytes(word16)
                                        sValue &= Right("00" & Hex(dWORD(1)), 2)
                                        sValue &= Right("00" & Hex(dWORD(0)), 2)
                                    Else
                                        Dim dword32 As Int32 = LesePV32(_pvList(i))
                                        Dim dWORD() As Byte = BitConverter.GetBytes(dword32)
                                        sValue &= Right("00" & Hex(dWORD(3)), 2)
                                        sValue &= Right("00" & Hex(dWORD(2)), 2)
                                        sValue &= Right("00" & Hex(dWORD(1)), 2)
                                        sValue &= Right("00" & Hex(dWORD(0)), 2)
                                    End If
                                    value = CLng("&H" & sValue)
                                End If

                            Case AnzeigeTyp.Gleitpunkt

                                If _pvList(i).BitAnzahl <= 16 Then
                                    If isarray Then
                                        value = [Global].ReadArrayItem(gr, pv, arrayoffset)
                                    Else
                                        value = LesePV16(_pvList(i))
                                    End If
                                Else
                                    value = LesePV32Real(_pvList(i))
                                End If
                            Case AnzeigeTyp.Bitschalter
                                ' Reverses the Bitschalter write in SetPVValue: bit 0 of each of
                                ' the BitAnzahl consecutive words adds 2^j, so words whose bit 0
                                ' is 1, 0, 1 report 5.
                                If _pvList(i).BitAnzahl > 0 Then
                                    'byte
                                    value = 0
                                    For j As Integer = 0 To _pvList(i).BitAnzahl - 1
                                        Dim pvadr As New ModGlobal.PVADR
                                        pvadr.GR = _pvList(i).GR
                                        pvadr.PV = CType(_pvList(i).PV + j, Int16)
                                        pvadr.Offset = 0
                                        pvadr.BitAnzahl = 16
                                        If isarray Then
                                            Dim word16 As Int16
                                            word16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + j), Int16)
                                            If [Global].IsBit16(word16, 0) Then
                                                value += Math.Pow(2, j)
                                            End If
                                        Else
                                            Dim word16 As Int16 = LesePV16(pvadr)
                                            If [Global].IsBit16(word16, 0) Then
                                                value += Math.Pow(2, j)
                                            End If
                                        End If


                                    Next j
                                End If

                            ' Line chart: the extra field has the form ANZ=count#DT=type. The
                            ' count is either a plain number or a comma-separated address whose
                            ' current value is read with LesePVA. DT 1 and 2 select two-word
                            ' points; any other value selects one word per point.
                            Case AnzeigeTyp.Liniendiagramm
                                Dim xtrafield As String = _xtra(i)
                                Dim xtrafields() As String = Split(xtrafield, "#")
                                Dim anzahl As Integer
                                Dim datatyp As Integer

                                Dim stb As New StringBuilder
                                Dim statablock As String
                                xtrafields(0) = Replace(xtrafields(0), "ANZ=", "").Trim
                                xtrafields(1) = Replace(xtrafields(1), "DT=", "").Trim
                                If xtrafields(1) = "1" Then datatyp = 1
                                If xtrafields(1) = "2" Then datatyp = 2

                                If InStr(1, xtrafields(0), ",") > 0 Then
                                    Dim pvInfo() As String = xtrafields(0).Split(CChar(","))
                                    Dim lineGr As Integer
                                    Dim linePv As Integer
                                    Dim pvoffset As Integer
                                    Dim lineBitanzahl As Integer
                                    Dim offset As Integer
                                    IntegerTryParse(pvInfo(0), lineGr)
                                    IntegerTryParse(pvInfo(1), linePv)
                                    IntegerTryParse(pvInfo(2), pvoffset)
                                    IntegerTryParse(pvInfo(3), lineBitanzahl)
                                    IntegerTryParse(pvInfo(4), offset)
                                    Dim pvValue As New ModGlobal.PVADR
                                    pvValue.GR = CType(lineGr, Int16)
                                    pvValue.PV = CType(linePv, Int16)
                                    pvValue.Offset = CType(pvoffset, Int16)
                                    pvValue.ArrayIndex = offset
                                    pvValue.BitAnzahl = CType(lineBitanzahl, Int16)
                                    anzahl = CInt(LesePVA(pvValue, datatyp))

                                Else
                                    IntegerTryParse(xtrafields(0), anzahl)
                                End If

                                ' Array source: DT 0 sends one Int16 per point, while DT 1 and 2
                                ' combine two consecutive items per point into an Int32 or a
                                ' Single. Points whose index reaches the array length are left
                                ' out. Points are joined with '#', for example '12#-4#7' for three
                                ' points.
                                If isarray Then
                                    Dim dim_ As Integer

                                    dim_ = [Global].getArraylength(gr, pv)
                                    Select Case datatyp
                                        Case 0
                                            For q As Integer = 0 To anzahl - 1
                                                If q < dim_ Then
                                                    Dim word16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + q), Int16)
                                                    stb.Append(word16.ToString)
                                                    If q < anzahl - 1 Then stb.Append("#")
                                                End If
                                            Next q
                                        Case 1
                                            For q As Integer = 0 To anzahl - 1
                                                If q * 2 < dim_ Then
                                                    Dim word16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + q * 2), Int16)
                                                    Dim highWord16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + 1 + q * 2), Int16)
                                                    Dim int32Value As Integer
                                                    int32Value = [Global].Int16ToInt32(int32Value, word16, highWord16)
                                                    stb.Append(int32Value.ToString)
                                                    If q < anzahl - 1 Then stb.Append("#")
                                                End If
                                            Next q
                                        Case 2
                                            For q As Integer = 0 To anzahl - 1
                                                If q * 2 < dim_ Then
                                                    Dim word16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + q * 2), Int16)
                                                    Dim highWord16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + 1 + q * 2), Int16)
                                                    value = [Global].Int16ToSingle(word16, highWord16)
                                                    stb.Append(value.ToString)
                                                    If q < anzahl - 1 Then stb.Append("#")
                                                End If
                                            Next q
                                    End Select

                                Else
                                    ' Non-array source: points are read from consecutive PVs,
                                    ' moving on to PV 0 of the next GR after PV 255.
                                    Dim pv_gr As Integer = gr
                                    Dim pv_pv As Integer = pv
                                    For j As Integer = 0 To anzahl - 1

                                        Dim pvadr As New ModGlobal.PVADR
                                        pvadr.GR = CType(pv_gr, Int16)
                                        pvadr.PV = CType(pv_pv, Int16)
                                        Select Case datatyp
                                            Case 0
                                                'byte
                                                pvadr.BitAnzahl = 16
                                                value = LesePVA(pvadr, datatyp)
                                                pv_pv = pv_pv + 1
                                            Case 4
                                                'single
                                                pvadr.BitAnzahl = 32
                                                value = value & LesePVA(pvadr, datatyp)
                                                pv_pv = pv_pv + 2
                                            Case 5
                                                'single
                                                pvadr.BitAnzahl = 32
                                                value = value & LesePVA(pvadr, datatyp)
                                                pv_pv = pv_pv + 2
                                        End Select
                                        If pv_pv > 255 Then
                                            pv_pv = 0
                                            pv_gr += 1
                                        End If

                                        stb.Append(value.ToString)
                                        If j < anzahl - 1 Then stb.Append("#")


                                    Next j
                                End If
                                stringValue = stb.ToString
                                stb = Nothing
                                ' A trailing '#' can remain when the last points were skipped, so
                                ' it is cut off.
                                If Right(stringValue, 1) = "#" Then stringValue = Left(stringValue, stringValue.Length - 1)

                            ' All other types, such as Undefiniert and ToggleBit: up to 16 bits,
                            ' array items that are not a whole word at offset 0 are cut to Offset
                            ' and BitAnzahl. Wider array values combine the items at arrayoffset
                            ' and arrayoffset+1 into an Int32.
                            Case Else
                                If _pvList(i).BitAnzahl <= 16 Then
                                    If isarray Then
                                        value = [Global].ReadArrayItem(gr, pv, arrayoffset)
                                        If _pvList(i).Offset > 0 OrElse _pvList(i).BitAnzahl < 16 Then
                                            Dim word16 As Int16 = CType(value, Int16)
                                            value = GetBits16(word16, CByte(_pvList(i).Offset), CByte(_pvList(i).BitAnzahl))
                                        End If
                                    Else
                                        value = LesePV16(_pvList(i))
                                    End If
                                Else
                                    If isarray Then
                                        Dim word16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset), Int16)
                                        Dim highWord16 As Int16 = CType([Global].ReadArrayItem(gr, pv, arrayoffset + 1), Int16)
                                        Dim dword32 As Int32
                                        value = [Global].Int16ToInt32(dword32, word16, highWord16)
                                    Else
                                        value = [Global].LesePV32(_pvList(i))
                                    End If
                                End If
                        End Select
                        ' String-valued entries compare their text with the last text sent; an
                        ' entry is reported on the first pass or whenever its text differs.
                        If AnzeigeTyp.ASCII = _anzeigeTypen(i) Then
                            laststringValue = _lastStringValueList(i)
                            If Not _initialized OrElse String.Compare(stringValue, laststringValue) <> 0 Then
                                _lastStringValueList(i) = stringValue
                                sb.Append("$" & _pvList(i).GR.ToString & "/" & _pvList(i).PV.ToString & "/" & _pvList(i).Offset.ToString & "/" & _pvList(i).BitAnzahl.ToString & "/" & arrayoffset.ToString & "=" & stringValue)
                            End If
                        ElseIf AnzeigeTyp.Liniendiagramm = _anzeigeTypen(i) Then
                            laststringValue = _lastStringValueList(i)
                            If Not _initialized OrElse String.Compare(stringValue, laststringValue) <> 0 Then
                                _lastStringValueList(i) = stringValue
                                sb.Append("$" & _pvList(i).GR.ToString & "/" & _pvList(i).PV.ToString & "/" & _pvList(i).Offset.ToString & "/" & _pvList(i).BitAnzahl.ToString & "/" & arrayoffset.ToString & "=" & stringValue)
                            End If
                        Else
                            lastValue = _lastValueList(i)
                            If Not _initialized OrElse value <> lastValue Then
                                _lastValueList(i) = CSng(value)
                                ' Numbers are formatted with the invariant culture, so the decimal
                                ' separator does not depend on the server's locale.
                                sb.Append("$" & _pvList(i).GR.ToString & "/" & _pvList(i).PV.ToString & "/" & _pvList(i).Offset.ToString & "/" & _pvList(i).BitAnzahl.ToString & "/" & arrayoffset.ToString & "=" & value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                            End If
                        End If


                    Next
                    ' Set only after a pass that finished without an exception, so a failed first
                    ' pass is followed by another full report.
                    If Not _initialized Then
                        _initialized = True
                    End If

                End If
            Catch ex As Exception
                ' Any read error discards the whole result, and the caller then sends nothing for
                ' this field in this pass.
                sb = Nothing
            Finally
                stringValue = Nothing
                laststringValue = Nothing
            End Try
            If sb IsNot Nothing Then
                GetUpdateString = sb.ToString
                sb = Nothing
            Else
                Return Nothing
            End If

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Display types selected by the tags in REGPV and SETPV. 0 (Undefiniert) is used when no tag
    ''' is given and is handled by the generic numeric paths.
    ''' </summary>
    Private Enum AnzeigeTyp As Integer
        Undefiniert = 0
        ASCII = 1
        FPmitVZ = 2
        FPohneVZ = 3
        Gleitpunkt = 4
        ToggleBit = 5
        Bitschalter = 6
        Liniendiagramm = 7
    End Enum

End Class
