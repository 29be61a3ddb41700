' Runs a WebSocket listener that accepts IPv4 clients from a whitelist, performs the opening
' handshake, and admits each resulting connection into a session only when its session ID is
' known. OnClientConnect puts each handshaken connection in _newConnections, and AcceptSession
' moves it into _acceptedConnections. It does so when the ID matches the master ID, a pending
' login entry, an already admitted connection, or an ID issued by CreateSessionID while fewer than
' MAXCLIENTS are admitted. The lists are shared between the accept callback thread and callers and
' are mostly guarded by SyncLock on the list objects; whenever two locks are held at once,
' _acceptedConnections is taken first. Start must follow construction, and StopServer closes
' everything and leaves the instance unable to serve again. A Hashtable keyed by client IP keeps a
' picture number and last access time per client for the session listings.
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class WebSocketServer

    ''' <summary>
    ''' Fixed GUID that the WebSocket protocol appends to the client's Sec-WebSocket-Key before
    ''' hashing; ComputeSecWebSocketAcceptValue needs exactly this text, or clients reject the
    ''' handshake.
    ''' </summary>
    Private Const MAGICSTRING As String = "258EAFA5-E914-47DA-95CA-C5AB0DC85B11"

    ' added for autologin CALROZO-Remote 10.08.2010
    Private MAXCLIENTS As Integer = 1 ' max 1 Client darf sich verbinden

    ''' <summary>
    ''' When set and non-empty, a connection presenting this session ID (compared
    ''' case-insensitively) is admitted by AcceptSession with no limit or verification check.
    ''' </summary>
    Private _masterSessionID As String
    Private _webSocketOrigin As String
    Private _webSocketLocation As String
    Private _port As Integer
    Private _allowInput As Boolean = False
    Private _logLevel As ServerLogLevel = ServerLogLevel.Subtle
    Private _listenerSocket As Socket

    ''' <summary>
    ''' Connections carrying User and LoginTime for a session ID, waiting for AcceptSession to claim
    ''' them; CleanLoginConnections drops entries older than five seconds.
    ''' </summary>
    Private _loginConnections As ThreadSafeList(Of WebSocketConnection)
    ''' <summary>
    ''' Connections that finished the handshake but have not yet passed AcceptSession; they do not
    ''' count toward MAXCLIENTS.
    ''' </summary>
    Private _newConnections As ThreadSafeList(Of WebSocketConnection)
    ''' <summary>
    ''' Admitted connections; their count is what MAXCLIENTS limits, and their SessionIDs let a
    ''' reconnecting client take over its slot.
    ''' </summary>
    Private _acceptedConnections As ThreadSafeList(Of WebSocketConnection)
    ''' <summary>
    ''' Session IDs issued by CreateSessionID; a new client needs one of these to get a free slot in
    ''' AcceptSession.
    ''' </summary>
    Private _verifiedSessionIDs As ThreadSafeList(Of String)
    ''' <summary>
    ''' Set by StopServer and never reset; OnClientConnect and AcceptSession do no work once it is
    ''' True.
    ''' </summary>
    Private _stopServer As Boolean
    ''' <summary>
    ''' Keyed by the client IP string, with structWebRemote_IP_LIST values; this class locks the
    ''' Hashtable object itself around writes and in GetActiveSessionsUser.
    ''' </summary>
    Public WebRemote_IP_LIST As Hashtable = New Hashtable()

    ''' <summary>
    ''' Per-IP record stored in WebRemote_IP_LIST; ChangeSessionPicturenumber fills IP,
    ''' PictureNumber and lastAcess but leaves User unset.
    ''' </summary>
    Public Structure structWebRemote_IP_LIST
        Public IP As String
        Public PictureNumber As Integer
        Public User As String
        Public lastAcess As DateTime
    End Structure

    ''' <summary>
    ''' Raised on the accept callback thread right after a whitelisted client's handshake, with the
    ''' new connection as sender, before any session check has run.
    ''' </summary>
    Public Event ClientConnected As ClientConnectedEventHandler

    Public Property LogLevel() As ServerLogLevel
        Get
            Return _logLevel
        End Get
        Set(ByVal value As ServerLogLevel)
            _logLevel = value
        End Set
    End Property

    Public Property AllowInput() As Boolean
        Get
            Return _allowInput
        End Get
        Set(ByVal value As Boolean)
            _allowInput = value
        End Set
    End Property

    Public Property MasterSessionID() As String
        Get
            Return _masterSessionID
        End Get
        Set(ByVal value As String)
            _masterSessionID = value
        End Set
    End Property

    ''' <summary>
    ''' Counts connections still awaiting AcceptSession; reads zero once StopServer has replaced the
    ''' list with Nothing.
    ''' </summary>
    Public ReadOnly Property NewConnections() As Integer
        Get
            If _newConnections IsNot Nothing Then
                Return _newConnections.Count
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as NewConnections, applied to the admitted connections.
    ''' </summary>
    Public ReadOnly Property AcceptedConnections() As Integer
        Get
            If _acceptedConnections IsNot Nothing Then
                Return _acceptedConnections.Count
            Else
                Return 0
            End If
        End Get
    End Property

    'added for autologin CALROZO-Remote 10.08.2010
    Public Function GetJobs() As Integer
        ' Sums the Jobs counters of all admitted connections under the list lock. Once adding the
        ' next counter would reach 30000, every counter is reset to 1 and the result is 1.
        ' Example: counters 5 and 7 give 12; counters 10000 and 25000 stop at the second (35000 ≥
        ' 30000), set both to 1 and return 1. With no connections, after StopServer, or on any
        ' exception, it returns 0.
        Dim i As Integer
        Dim n As Object
        Dim lastjob As Integer
        Dim resetjobs As Boolean
        Try
            If _acceptedConnections IsNot Nothing Then
                SyncLock _acceptedConnections
                    i = 0
                    resetjobs = False
                    n = 30000
                    For lastjob = 0 To _acceptedConnections.Count - 1
                        If i + _acceptedConnections.Item(lastjob).Jobs >= (n) Then
                            resetjobs = True
                            Exit For
                        Else
                            i += _acceptedConnections.Item(lastjob).Jobs
                        End If
                        If i >= 32000 Then
                            i = 1
                        End If
                    Next
                    If resetjobs = True Then
                        For lastjob = 0 To _acceptedConnections.Count - 1
                            _acceptedConnections.Item(lastjob).Jobs = 1
                        Next
                        i = 1
                    End If
                    Return Convert.ToInt32(i)
                End SyncLock
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function

    ' gibt die Anzahl der akzeptierten aktiven Sessions zurück für CALROZO-Remote 24.08.2010
    Public Function GetActiveSessions() As Integer
        ' Number of admitted connections, read under the same lock the other methods use; zero
        ' after StopServer or on failure.
        Try
            If _acceptedConnections IsNot Nothing Then
                SyncLock _acceptedConnections
                    Return _acceptedConnections.Count
                End SyncLock
            End If
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Closes every pending and admitted connection, empties both lists and forgets all issued
    ''' session IDs, then returns -1. Unlike StopServer, the lists stay in place, _loginConnections
    ''' is untouched and the listener keeps accepting. Each list is locked on its own, never two at
    ''' once.
    ''' </summary>
    Public Function ClearActiveSessions(ByVal Value As Integer) As Integer
        Dim i As Integer
        Try
            Value = -1
            If Value = -1 Then
                If _newConnections IsNot Nothing Then
                    SyncLock _newConnections
                        If _newConnections.Count > 0 Then
                            For i = 0 To _newConnections.Count - 1
                                _newConnections.Item(i).Close()
                            Next i
                            _newConnections.Clear()
                        End If
                    End SyncLock
                End If
                If _acceptedConnections IsNot Nothing Then
                    SyncLock _acceptedConnections
                        If _acceptedConnections.Count > 0 Then
                            For i = 0 To _acceptedConnections.Count - 1
                                _acceptedConnections.Item(i).Close()
                            Next i
                            _acceptedConnections.Clear()
                        End If
                    End SyncLock
                End If
                If _verifiedSessionIDs IsNot Nothing Then
                    SyncLock _verifiedSessionIDs
                        If _verifiedSessionIDs.Count > 0 Then
                            _verifiedSessionIDs.Clear()
                        End If
                    End SyncLock
                End If
                Return -1
            Else
                If _newConnections IsNot Nothing Then
                    SyncLock _newConnections
                        If _newConnections.Count > 0 Then
                            _newConnections.Item(Value).Close()
                            _newConnections.RemoveAt(Value)
                        End If
                    End SyncLock
                End If
                If _acceptedConnections IsNot Nothing Then
                    SyncLock _acceptedConnections
                        If _acceptedConnections.Count > 0 Then
                            _acceptedConnections.Item(Value).Close()
                            _acceptedConnections.RemoveAt(Value)
                        End If
                    End SyncLock
                End If
                Return Value
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Creates the four empty lists. MAXCLIENTS starts at 1 and is replaced by glbAWC only when
    ''' that value is positive, so zero or a negative value keeps the single-client limit.
    ''' </summary>
    Public Sub New(ByVal port As Integer, ByVal origin As String, ByVal location As String, ByVal useEncryption As Boolean)
        _port = port
        _webSocketOrigin = origin
        _webSocketLocation = location
        _loginConnections = New ThreadSafeList(Of WebSocketConnection)()
        _newConnections = New ThreadSafeList(Of WebSocketConnection)()
        _acceptedConnections = New ThreadSafeList(Of WebSocketConnection)()
        _verifiedSessionIDs = New ThreadSafeList(Of String)()
        ' für CALROZO-Remote MAXCLIENTS 3 -> 1.Client Admin Client , 2.Client ACTION RECV, 3.Client BTN_REQ + SENDEN
        If glbAWC > 0 Then
            MAXCLIENTS = glbAWC
        End If
    End Sub

    Public Sub Start()
        Try
            ' Listens on every IPv4 interface at the given port with a backlog of 100 pending
            ' connections, then arms the first asynchronous accept. A bind or listen failure, such
            ' as the port already being in use, is rethrown to the caller.
            Dim ipLocal As New IPEndPoint(IPAddress.Any, _port)
            _listenerSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP)
            _listenerSocket.Bind(ipLocal)
            _listenerSocket.Listen(100)
            LogLine(DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss") & "> server started on " & _listenerSocket.LocalEndPoint.ToString, ServerLogLevel.Subtle)
            ListenForClients()
        Catch
            Throw
        End Try
    End Sub
    Public Sub SetSessionPicturenumber(ByVal nIP As String, ByVal Picturenumber As Integer)

    End Sub


    Public Sub ChangeSessionPicturenumber(ByVal nIP As String, ByVal Picturenumber As Integer)
        ' Records that the client at nIP now shows picture Picturenumber, stamping the current
        ' time as last access. The call is silently ignored when nIP is Nothing or shorter than
        ' six characters, or when the number is below 1: a five-character string is dropped, a
        ' seven-character one kept. Exceptions are swallowed.
        Try
            If nIP Is Nothing Then Exit Sub
            If nIP.Length < 6 Then Exit Sub
            If Picturenumber < 1 Then Exit Sub
            SyncLock WebRemote_IP_LIST
                Dim Record As structWebRemote_IP_LIST
                If Not WebRemote_IP_LIST Is Nothing Then
                    Record.PictureNumber = Picturenumber
                    Record.IP = nIP
                    Record.lastAcess = Now
                    ' Hashtable.Add throws on a duplicate key, so an existing entry is removed
                    ' first; the net effect replaces the whole record under the same IP key.
                    If WebRemote_IP_LIST.ContainsKey(nIP) = True Then ' Name der Session = Key
                        WebRemote_IP_LIST.Remove(nIP)
                        WebRemote_IP_LIST.Add(nIP, Record)
                    Else
                        WebRemote_IP_LIST.Add(nIP, Record)
                    End If
                End If
            End SyncLock
        Catch ex As Exception
        End Try

    End Sub
    ' ermittelt alle aktiven Sessions und gibt diese in einen String zurück für CALROZO-Remote 24.08.2010
    Public Function GetActiveSessionsUser() As String(,)
        ' Builds one row per admitted connection with seven columns: user, picture number, IP,
        ' login date, login time, last-access date and last-access time. Picture number and last
        ' access come from the WebRemote_IP_LIST entry whose key equals the connection's IPADDRESS
        ' exactly. Dates use the current culture's short format. Returns Nothing when no
        ' connection is admitted, after StopServer, or on any exception.
        Try
            Dim c As Integer = 0
            Dim a As Integer = 0
            Dim vtmp(,) As String
            Dim d As Integer = 0
            Dim f As Integer = 0
            Dim st As structWebRemote_IP_LIST
            Dim ox As Object
            If Not _acceptedConnections Is Nothing Then
                SyncLock _acceptedConnections
                d = _acceptedConnections.Count
                If d > 0 Then
                    ' Both bounds are upper indexes, so d connections give d rows of seven columns
                    ' (0 to 6), pre-filled with empty strings.
                    ReDim vtmp(d - 1, 6)
                    For c = 0 To d - 1
                        For f = 0 To 6
                            vtmp(c, f) = ""
                        Next
                    Next
                    For a = 0 To _acceptedConnections.Count - 1
                        ' The record is reset for each connection so that one without a
                        ' WebRemote_IP_LIST entry does not inherit the previous connection's
                        ' values. It then shows picture 0 and DateTime.MinValue: the culture's
                        ' short form of 1 January 0001 and 00:00:00.
                        st.IP = ""
                        st.PictureNumber = 0
                        st.User = ""
                        st.lastAcess = Nothing
                        ' The Hashtable lock is taken while the list lock is held;
                        ' ChangeSessionPicturenumber takes only the Hashtable lock, so the two
                        ' cannot wait on each other.
                        SyncLock Me.WebRemote_IP_LIST
                            For Each ox In Me.WebRemote_IP_LIST.Keys
                                If (_acceptedConnections.Item(a).IPADDRESS = ox.ToString()) Then
                                    st = DirectCast(Me.WebRemote_IP_LIST(ox.ToString()), structWebRemote_IP_LIST)
                                    Exit For
                                End If
                            Next
                        End SyncLock
                        vtmp(a, 0) = _acceptedConnections.Item(a).User
                        vtmp(a, 1) = st.PictureNumber.ToString
                        vtmp(a, 2) = _acceptedConnections.Item(a).IPADDRESS
                        vtmp(a, 3) = _acceptedConnections.Item(a).LoginTime.ToShortDateString()
                        ' Hour, minute and second are zero-padded separately, so a login at
                        ' 9:05:03 shows as 09:05:03.
                        vtmp(a, 4) = Format(_acceptedConnections.Item(a).LoginTime.Hour, "00") & ":" & Format(_acceptedConnections.Item(a).LoginTime.Minute, "00") & ":" & Format(_acceptedConnections.Item(a).LoginTime.Second, "00")
                        vtmp(a, 5) = st.lastAcess.ToShortDateString()
                        vtmp(a, 6) = Format(st.lastAcess.Hour, "00") & ":" & Format(st.lastAcess.Minute, "00") & ":" & Format(st.lastAcess.Second, "00")
                    Next
                    Return vtmp
                Else
                    Return Nothing
                End If
                End SyncLock
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim xx As String = ex.ToString
            xx = xx
            Return Nothing
        End Try
    End Function
    ' ermittelt alle aktiven Sessions und gibt diese in einen String zurück für CALROZO-Remote 24.08.2010
    Public Function GetActiveSessionsUser_OLD() As String(,)
        ' Walks WebRemote_IP_LIST instead of the connections: for each IP entry it looks for an
        ' admitted connection with that IPADDRESS and writes a row only when that connection has a
        ' non-empty User. Rows are packed from index 0, but the array is sized by the number of IP
        ' entries. Three entries with one match therefore give three rows, only the first filled
        ' and the rest empty strings. Returns Nothing when the table is empty or on any exception.
        Try
            Dim c As Integer = 0
            Dim a As Integer = 0
            Dim vtmp(,) As String
            Dim d As Integer = 0
            Dim f As Integer = 0
            Dim st As structWebRemote_IP_LIST
            Dim mySESSIONUSER, mySESSIONLOGINTIME, mySESSIONLASTTIME As String
            Dim ox As Object
            Dim nIP As String
            Dim dmy As System.Net.IPAddress
            If Not WebRemote_IP_LIST Is Nothing Then
                If WebRemote_IP_LIST.Count > 0 Then
                    ReDim vtmp(WebRemote_IP_LIST.Count - 1, 6)
                    For a = 0 To WebRemote_IP_LIST.Count - 1
                        For f = 0 To 6
                            vtmp(a, f) = ""
                        Next
                    Next
                    For Each ox In Me.WebRemote_IP_LIST.Keys
                        st = DirectCast(Me.WebRemote_IP_LIST(ox.ToString()), structWebRemote_IP_LIST)
                        mySESSIONUSER = "" : mySESSIONLOGINTIME = "" : mySESSIONLASTTIME = ""
                        SyncLock _acceptedConnections
                            For c = 0 To _acceptedConnections.Count - 1
                                nIP = ox.ToString
                                If nIP = "127.0.0.1" Then
                                    dmy = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName()).AddressList(0)
                                    If Not dmy Is Nothing Then
                                        nIP = dmy.ToString()
                                    End If
                                End If


                                If _acceptedConnections.Item(c).IPADDRESS = nIP Then
                                    mySESSIONUSER = _acceptedConnections.Item(c).User
                                    mySESSIONLOGINTIME = _acceptedConnections.Item(c).LoginTime.ToShortDateString()
                                    ' Column 4 receives this value, which holds the login time of
                                    ' day, while columns 5 and 6 come from the IP record's last
                                    ' access.
                                    mySESSIONLASTTIME = Format(_acceptedConnections.Item(c).LoginTime.Hour, "00") & ":" & Format(_acceptedConnections.Item(c).LoginTime.Minute, "00") & ":" & Format(_acceptedConnections.Item(c).LoginTime.Second, "00")
                                    Exit For
                                End If
                            Next c
                        End SyncLock
                        If Not mySESSIONUSER Is Nothing AndAlso mySESSIONUSER.Length > 0 Then
                            vtmp(d, 0) = mySESSIONUSER
                            vtmp(d, 1) = st.PictureNumber.ToString
                            vtmp(d, 2) = st.IP.ToString
                            vtmp(d, 3) = mySESSIONLOGINTIME
                            vtmp(d, 4) = mySESSIONLASTTIME
                            vtmp(d, 5) = st.lastAcess.ToShortDateString()
                            vtmp(d, 6) = Format(st.lastAcess.Hour, "00") & ":" & Format(st.lastAcess.Minute, "00") & ":" & Format(st.lastAcess.Second, "00")
                            d += 1
                        End If
                    Next
                    Return vtmp
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim xx As String = ex.ToString
            xx = xx
            Return Nothing
        End Try
    End Function

    Public Sub StopServer()
        Try
            ' The flag is set before anything is closed, so an accept callback or AcceptSession
            ' call that starts after this point adds nothing.
            _stopServer = True
            If _newConnections IsNot Nothing Then
                SyncLock _newConnections
                    If _newConnections.Count > 0 Then
                        For i = 0 To _newConnections.Count - 1
                            _newConnections.Item(i).Close()
                        Next i
                        _newConnections.Clear()
                    End If
                End SyncLock
            End If
            If _acceptedConnections IsNot Nothing Then
                SyncLock _acceptedConnections
                    If _acceptedConnections.Count > 0 Then
                        For i = 0 To _acceptedConnections.Count - 1
                            _acceptedConnections.Item(i).Close()
                        Next i
                        _acceptedConnections.Clear()
                    End If
                End SyncLock
            End If
            If _verifiedSessionIDs IsNot Nothing Then
                SyncLock _verifiedSessionIDs
                    If _verifiedSessionIDs.Count > 0 Then
                        _verifiedSessionIDs.Clear()
                    End If
                End SyncLock
            End If
            ' With the lists gone, every other method falls back to its Nothing branch (zero
            ' counts, Nothing results, False). Nothing here recreates them or resets _stopServer,
            ' so a stopped instance cannot serve again.
            _newConnections = Nothing
            _acceptedConnections = Nothing
            _verifiedSessionIDs = Nothing
            If _listenerSocket IsNot Nothing Then
                ' Closing the listener completes the pending BeginAccept; OnClientConnect then
                ' sees _stopServer and returns without accepting.
                _listenerSocket.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Forgets every issued session ID that no admitted connection currently uses (case-insensitive
    ''' match), and always returns Nothing. Admitted IDs are copied under that list's lock, which is
    ''' released before the verified list is locked, so the two are never held together. An ID
    ''' handed out by CreateSessionID but not yet presented through AcceptSession is dropped too. A
    ''' new client arriving afterwards then gets NotifySessionIDInvalid unless another rule admits
    ''' it.
    ''' </summary>
    Public Function CleanValidSessionIDs()
        Dim result As Object = Nothing
        Dim sessionIDs As List(Of String) = Nothing
        Dim connectionsToRemove As List(Of String) = Nothing
        Dim found As Boolean = False
        Try
            If Not _verifiedSessionIDs Is Nothing Then
                If _verifiedSessionIDs.Count > 0 Then
                    sessionIDs = New List(Of String)()
                    connectionsToRemove = New List(Of String)()
                    If Not _acceptedConnections Is Nothing Then
                        SyncLock _acceptedConnections
                            If _acceptedConnections.Count > 0 Then
                                For i = 0 To _acceptedConnections.Count - 1
                                    sessionIDs.Add(_acceptedConnections.Item(i).SessionID)
                                Next i
                            End If
                        End SyncLock
                    End If
                    SyncLock _verifiedSessionIDs
                        If Not sessionIDs Is Nothing AndAlso sessionIDs.Count > 0 Then
                            For j = 0 To _verifiedSessionIDs.Count - 1
                                found = False
                                For k = 0 To sessionIDs.Count - 1
                                    If String.Compare(_verifiedSessionIDs.Item(j), sessionIDs.Item(k), True) = 0 Then
                                        found = True
                                        Exit For
                                    End If
                                Next k
                                ' Unused IDs are collected first and removed after the scan,
                                ' because removing inside the indexed loop would shift later
                                ' entries and skip them.
                                If Not found Then
                                    connectionsToRemove.Add(_verifiedSessionIDs.Item(j))
                                End If
                            Next j
                            If Not connectionsToRemove Is Nothing Then
                                If connectionsToRemove.Count > 0 Then
                                    For l = 0 To connectionsToRemove.Count - 1
                                        _verifiedSessionIDs.Remove(connectionsToRemove(l))
                                    Next l
                                End If
                            End If
                        Else
                            ' With no admitted connections, every issued ID is unused, so the
                            ' whole list is cleared.
                            _verifiedSessionIDs.Clear()
                        End If
                    End SyncLock
                End If
            End If
        Catch ex As Exception
        Finally
            If Not sessionIDs Is Nothing Then
                sessionIDs.Clear()
                sessionIDs = Nothing
            End If
            If Not connectionsToRemove Is Nothing Then
                connectionsToRemove.Clear()
                connectionsToRemove = Nothing
            End If
        End Try
        Return result
    End Function

    Public Sub CleanLoginConnections()
        Dim connectionsToRemove As List(Of WebSocketConnection) = Nothing
        Dim timeSpan As TimeSpan
        Try
            If Not _loginConnections Is Nothing Then
                If _loginConnections.Count > 0 Then
                    connectionsToRemove = New List(Of WebSocketConnection)()
                    ' Entries live five seconds from their LoginTime: one logged in at 12:00:00
                    ' survives a call at 12:00:05 (not greater than the span) and is removed at
                    ' 12:00:06. Removed entries are only dropped from the list, not closed.
                    timeSpan = New TimeSpan(0, 0, 5)
                    SyncLock _loginConnections
                        For i = 0 To _loginConnections.Count - 1
                            If Not _loginConnections.Item(i) Is Nothing Then
                                If DateTime.Now.Subtract(_loginConnections.Item(i).LoginTime) > timeSpan Then
                                    connectionsToRemove.Add(_loginConnections.Item(i))
                                End If
                            End If
                        Next i
                        If Not connectionsToRemove Is Nothing Then
                            If connectionsToRemove.Count > 0 Then
                                For j = 0 To connectionsToRemove.Count - 1
                                    _loginConnections.Remove(connectionsToRemove.Item(j))
                                Next j
                            End If
                        End If
                    End SyncLock
                End If
            End If
        Catch ex As Exception
        Finally
            If Not connectionsToRemove Is Nothing Then
                connectionsToRemove.Clear()
                connectionsToRemove = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a handshaken connection joins the admitted list, returning True if it does.
    ''' The checks run in this order: master session ID, then a pending login entry (only when
    ''' Projekt.PasswortVerwaltung is on), then an admitted connection with the same ID, and finally
    ''' a free slot plus an ID issued by CreateSessionID. Only the last rule is bound by MAXCLIENTS,
    ''' and all ID comparisons ignore case. Returns False when stopping, when rejected, or on any
    ''' exception.
    ''' </summary>
    Public Function AcceptSession(ByVal sessionID As String, ByVal connection As WebSocketConnection) As Boolean
        Dim existingIndex As Integer = -1
        Try
            If Not _stopServer Then
                If Not _newConnections Is Nothing Then
                    SyncLock _newConnections
                        ' The connection leaves the pending list whatever the outcome, so a
                        ' rejected one is counted by neither NewConnections nor
                        ' AcceptedConnections.
                        _newConnections.Remove(connection)
                    End SyncLock
                End If
                Dim i As Integer
                If Not _acceptedConnections Is Nothing Then
                    SyncLock _acceptedConnections
                        If Not _masterSessionID Is Nothing AndAlso _masterSessionID <> String.Empty Then
                            If String.Compare(_masterSessionID, sessionID, True) = 0 Then
                                _acceptedConnections.Add(connection)
                                Return True
                            End If
                        End If
                        If Projekt.PasswortVerwaltung Then
                            If Not _loginConnections Is Nothing Then
                                If _loginConnections.Count > 0 Then
                                    SyncLock _loginConnections
                                        For i = 0 To _loginConnections.Count - 1
                                            If Not _loginConnections.Item(i) Is Nothing Then
                                                If String.Compare(_loginConnections.Item(i).SessionID, sessionID, True) = 0 Then
                                                    ' The login entry hands its User and LoginTime to
                                                    ' the new connection and is removed, so the same
                                                    ' session ID cannot be claimed from this list twice.
                                                    connection.User = _loginConnections.Item(i).User
                                                    connection.LoginTime = _loginConnections.Item(i).LoginTime
                                                    _loginConnections.RemoveAt(i)
                                                    _acceptedConnections.Add(connection)
                                                    Return True
                                                End If
                                            End If
                                        Next i
                                    End SyncLock
                                End If
                            End If
                        End If
                        If _acceptedConnections.Count > 0 Then
                            For i = 0 To _acceptedConnections.Count - 1
                                If Not _acceptedConnections.Item(i) Is Nothing Then
                                    If String.Compare(_acceptedConnections.Item(i).SessionID, sessionID, True) = 0 Then
                                        existingIndex = i
                                        Exit For
                                    End If
                                End If
                            Next i
                        End If
                        ' A reconnect with an ID already in use takes over: it inherits User and
                        ' LoginTime, the old connection is closed and removed, and the new one is
                        ' added. The count is unchanged, so this works even at the limit. Example:
                        ' with MAXCLIENTS 1 and one client on ID A, a second connection with A
                        ' replaces it, while one with another verified ID gets
                        ' NotifyClientLimitReached.
                        If existingIndex >= 0 Then
                            connection.User = _acceptedConnections.Item(existingIndex).User
                            connection.LoginTime = _acceptedConnections.Item(existingIndex).LoginTime
                            _acceptedConnections.Item(existingIndex).Close()
                            _acceptedConnections.RemoveAt(existingIndex)
                            _acceptedConnections.Add(connection)
                            Return True
                        Else
                            ' A verified ID only admits a connection while the count is below
                            ' MAXCLIENTS. An unknown ID gets NotifySessionIDInvalid, and a full
                            ' server gets NotifyClientLimitReached without the ID being checked.
                            If _acceptedConnections.Count < MAXCLIENTS Then
                                If Not _verifiedSessionIDs Is Nothing Then
                                    SyncLock _verifiedSessionIDs
                                        If _verifiedSessionIDs.Count > 0 Then
                                            For j = 0 To _verifiedSessionIDs.Count - 1
                                                If String.Compare(_verifiedSessionIDs.Item(j), sessionID, True) = 0 Then
                                                    _acceptedConnections.Add(connection)
                                                    Return True
                                                End If
                                            Next j
                                        End If
                                    End SyncLock
                                End If
                                connection.NotifySessionIDInvalid()
                            Else
                                connection.NotifyClientLimitReached()
                            End If
                        End If
                    End SyncLock
                End If
            End If
        Catch
        End Try
        Return False
    End Function

    Public Function LogoutSession(ByVal sessionID As String) As Boolean
        Dim foundindex As Integer = -1
        Try
            ' Ends a session: removes the first matching issued ID and detaches the first admitted
            ' connection with that ID, both compared case-insensitively. The connection's
            ' SessionID is cleared and it leaves the list, but it is not closed here. Returns True
            ' only when an admitted connection was found. Removing just the issued ID, an empty or
            ' Nothing ID, or a failure gives False.
            If Not sessionID Is Nothing AndAlso sessionID <> String.Empty Then
                If Not _acceptedConnections Is Nothing Then
                    SyncLock _acceptedConnections
                        If Not _verifiedSessionIDs Is Nothing Then
                            SyncLock _verifiedSessionIDs
                                If _verifiedSessionIDs.Count > 0 Then
                                    For i = 0 To _verifiedSessionIDs.Count - 1
                                        If String.Compare(_verifiedSessionIDs.Item(i), sessionID, True) = 0 Then
                                            ' Leaving the loop right after RemoveAt keeps the
                                            ' index from running past the now shorter list, whose
                                            ' bound the For loop fixed at the start.
                                            _verifiedSessionIDs.RemoveAt(i)
                                            Exit For
                                        End If
                                    Next i
                                End If
                            End SyncLock
                        End If
                        If _acceptedConnections.Count > 0 Then
                            For j = 0 To _acceptedConnections.Count - 1
                                If Not _acceptedConnections.Item(j) Is Nothing Then
                                    If String.Compare(_acceptedConnections.Item(j).SessionID, sessionID, True) = 0 Then
                                        foundindex = j
                                        Exit For
                                    End If
                                End If
                            Next j
                        End If
                        If foundindex >= 0 Then
                            _acceptedConnections.Item(foundindex).SessionID = Nothing
                            _acceptedConnections.RemoveAt(foundindex)
                            Return True
                        End If
                    End SyncLock
                End If
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Function ClientLimitReached() As Boolean
        Try
            ' True once the admitted count has reached MAXCLIENTS: with a limit of 3, three
            ' admitted connections give True and two give False. Returns False after StopServer or
            ' on failure.
            If Not _acceptedConnections Is Nothing Then
                SyncLock _acceptedConnections
                    Return (_acceptedConnections.Count >= MAXCLIENTS)
                End SyncLock
            End If
        Catch
        End Try
        Return False
    End Function
    Public ReadOnly Property IPAdresseOnly(ByVal s As Object) As String
        Get
            Try
                ' Keeps the text before the first colon, so an endpoint "host:51234" yields
                ' "host". A string without a colon, or whose colon is the first character, is
                ' returned unchanged. The listener is IPv4 only, so its remote endpoints have the
                ' address:port form.
                If InStr(1, s, ":") > 1 Then s = Left(s, InStr(1, s, ":") - 1)

            Catch ex As Exception
            End Try
            Return s
        End Get
    End Property
    Private Sub ListenForClients()
        If Not _listenerSocket Is Nothing Then
            ' Each call queues exactly one asynchronous accept, whose completion runs
            ' OnClientConnect on a thread-pool thread; without a new call from there, no further
            ' clients would be accepted.
            _listenerSocket.BeginAccept(New AsyncCallback(AddressOf OnClientConnect), Nothing)
        End If
    End Sub

    Private Sub OnClientConnect(ByVal ar As IAsyncResult)
        Dim socket As Socket = Nothing
        Dim connection As WebSocketConnection = Nothing
        Dim client_ip As String
        Try
            If Not _stopServer Then
                If Not _listenerSocket Is Nothing Then
                    ' BeginAccept is re-armed first, so the next accept is queued before this
                    ' connection is handled.
                    ListenForClients()
                    socket = _listenerSocket.EndAccept(ar)
                    ' The client is identified by the address part of its endpoint only, so the
                    ' WhiteList check ignores the port.
                    client_ip = Me.IPAdresseOnly(socket.RemoteEndPoint.ToString)
                    Dim isRemoteClient As Boolean = False
                    ' An empty whitelist admits nobody: with ClientCount 0, every socket falls
                    ' through to the close below.
                    If (WhiteList.ClientCount > 0) Then
                        If WhiteList.IsValid(client_ip) Then
                            ' If the handshake throws, ShakeHands has already closed the socket
                            ' and the outer Catch swallows the exception. No connection object is
                            ' created and ClientConnected is not raised.
                            ShakeHands(socket)
                            LogLine(DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss") & "> new connection from " & socket.RemoteEndPoint.ToString, ServerLogLevel.Subtle)
                            connection = New WebSocketConnection(socket)
                            If Not _newConnections Is Nothing Then
                                SyncLock _newConnections
                                    _newConnections.Add(connection)
                                End SyncLock
                            End If
                            ' ClientDisconnected takes the connection out of the pending and
                            ' admitted lists when it raises Disconnected.
                            AddHandler connection.Disconnected, AddressOf ClientDisconnected
                            RaiseEvent ClientConnected(connection, EventArgs.Empty)
                            isRemoteClient = True
                        Else

                        End If
                    Else

                    End If
                    ' Any socket not handed to a WebSocketConnection is closed here, covering both
                    ' an empty whitelist and an address not on it.
                    If isRemoteClient = False Then
                        Try
                            If socket.Connected Then
                                socket.Close()
                            End If
                            If Not socket Is Nothing Then
                                socket = Nothing
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Catch
        Finally
            socket = Nothing
            connection = Nothing
        End Try
    End Sub

    Private Sub ClientDisconnected(ByVal sender As WebSocketConnection, ByVal e As EventArgs)
        Try
            ' Removes the sender from both lists, each under its own lock. Its session ID stays in
            ' _verifiedSessionIDs until CleanValidSessionIDs or LogoutSession drops it.
            If Not sender Is Nothing Then
                If Not _newConnections Is Nothing Then
                    SyncLock _newConnections
                        If _newConnections.Count > 0 Then _newConnections.Remove(sender)
                    End SyncLock
                End If
                If Not _acceptedConnections Is Nothing Then
                    SyncLock _acceptedConnections
                        If _acceptedConnections.Count > 0 Then _acceptedConnections.Remove(sender)
                    End SyncLock
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RemoveNewConnection(ByVal connection As WebSocketConnection)
        Try
            ' Drops a connection from the pending list without closing it; does nothing after
            ' StopServer.
            If Not _newConnections Is Nothing Then
                SyncLock _newConnections
                    _newConnections.Remove(connection)
                End SyncLock
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AcceptConnection(ByVal connection As WebSocketConnection)
        Try
            ' Admits a connection directly, skipping the session and MAXCLIENTS checks that
            ' AcceptSession applies.
            If Not _acceptedConnections Is Nothing Then
                SyncLock _acceptedConnections
                    _acceptedConnections.Add(connection)
                End SyncLock
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddLoginConnection(ByVal connection As WebSocketConnection)
        Try
            ' Queues a connection whose SessionID, User and LoginTime AcceptSession copies onto
            ' the matching client connection when Projekt.PasswortVerwaltung is on. Once
            ' CleanLoginConnections runs, it must have been claimed within five seconds of its
            ' LoginTime.
            If Not _loginConnections Is Nothing Then
                SyncLock _loginConnections
                    _loginConnections.Add(connection)
                End SyncLock
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function CreateSessionID(ByVal user As String) As String
        Dim sessionID As String = Nothing
        Dim rng As RNGCryptoServiceProvider
        Dim randomBytes(15) As Byte
        Dim byteSessionID As Byte()
        Try
            rng = New RNGCryptoServiceProvider()
            rng.GetBytes(randomBytes)
            ' The ID is 32 upper-case hex digits from 16 random bytes, then the user name, then
            ' the current time as ddMMyyyyHHmmss, all UTF-8 encoded and Base64-wrapped. For a
            ' three-character ASCII user name that is 32 + 3 + 14 = 49 bytes, giving a
            ' 68-character Base64 string.
            sessionID = BitConverter.ToString(randomBytes).Replace("-", "") & user & DateTime.Now.ToString("ddMMyyyyHHmmss")
            byteSessionID = System.Text.Encoding.UTF8.GetBytes(sessionID)
            sessionID = Convert.ToBase64String(byteSessionID)
            ' Registering the ID is what lets AcceptSession admit a new client that presents it
            ' while a slot is free. Any exception makes the method return Nothing.
            If Not _verifiedSessionIDs Is Nothing Then
                SyncLock _verifiedSessionIDs
                    _verifiedSessionIDs.Add(sessionID)
                End SyncLock
            End If
        Catch ex As Exception
            sessionID = Nothing
        Finally
            byteSessionID = Nothing
        End Try
        Return sessionID
    End Function

    Public Function CreateKey() As String
        Dim key As String
        Try
            Dim rng As New RNGCryptoServiceProvider()
            Dim randomByte(0) As Byte
            Dim builder = New StringBuilder()
            Dim i As Integer
            ' Builds a 17-character string (i runs 0 to 16), one random byte per character. Mod
            ' binds tighter than +, so each byte maps into character codes 33 to 124. Example:
            ' byte 200 gives 200 Mod 92 = 16, code 49, the digit 1; byte 0 gives "!".
            For i = 0 To 16
                rng.GetBytes(randomByte)
                builder.Append(Chr(33 + randomByte(0) Mod 92))
            Next i
            key = builder.ToString()
        Catch ex As Exception
            GoTo ex
        End Try
        Return key
ex:
        key = "T>LMD:T0P6JQW<Q>V"
        Return key
    End Function

    Private Sub ShakeHands(ByVal socket As Socket)
        Dim networkStream As NetworkStream = Nothing
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim incommingLine As String = Nothing
        Dim secWebSocketKey As String = Nothing
        Dim lines As String() = Nothing
        Try
            If Not socket Is Nothing Then
                ' The streams wrap the socket without owning it, so closing them in Finally leaves
                ' the socket open for the WebSocketConnection created afterwards.
                networkStream = New NetworkStream(socket)
                reader = New StreamReader(networkStream)
                writer = New StreamWriter(networkStream)
                ' HTTP ends each line of the reply with CRLF (WriteLine writes LF alone under Mono)
                writer.NewLine = vbCrLf
                LogLine("Reading client handshake:", ServerLogLevel.Verbose)
                ' Header lines are read while the reader reports data available. Blank lines are
                ' skipped rather than ending the loop, and every line except the key header is
                ' ignored.
                While reader.Peek() > -1
                    incommingLine = reader.ReadLine()
                    LogLine(incommingLine, ServerLogLevel.Verbose)
                    If Not incommingLine Is Nothing AndAlso incommingLine <> String.Empty Then
                        incommingLine = incommingLine.Trim()
                        If incommingLine.StartsWith("Sec-WebSocket-Key", StringComparison.CurrentCultureIgnoreCase) Then
                            ' Splitting on ":" would cut a value that itself contains a colon, so
                            ' with more than two parts the value is retaken as everything after
                            ' the first colon. Example: "Sec-WebSocket-Key: abc==" gives "abc=="
                            ' after trimming.
                            lines = incommingLine.Split(New Char() {":"c})
                            If Not lines Is Nothing AndAlso lines.Length > 2 Then
                                lines(1) = incommingLine.Substring(incommingLine.IndexOf(":") + 1)
                            End If
                            If Not lines Is Nothing AndAlso lines.Length > 1 Then
                                If Not lines(1) Is Nothing Then
                                    secWebSocketKey = lines(1).Trim()
                                End If
                            End If
                        End If
                    End If
                End While

                ' The reply always confirms the upgrade and names the chat subprotocol, whatever
                ' the client asked for.
                writer.WriteLine("HTTP/1.1 101 Switching Protocols")
                writer.WriteLine("Upgrade: websocket")
                writer.WriteLine("Connection: Upgrade")
                writer.WriteLine("Sec-WebSocket-Accept: " & ComputeSecWebSocketAcceptValue(secWebSocketKey))
                writer.WriteLine("Sec-WebSocket-Protocol: chat")
                writer.WriteLine()
                writer.Flush()
                LogLine("Sending handshake:", ServerLogLevel.Verbose)
                LogLine("HTTP/1.1 101 Switching Protocols", ServerLogLevel.Verbose)
                LogLine("Upgrade: websocket", ServerLogLevel.Verbose)
                LogLine("Connection: Upgrade", ServerLogLevel.Verbose)
                LogLine("Sec-WebSocket-Accept: " & ComputeSecWebSocketAcceptValue(secWebSocketKey), ServerLogLevel.Verbose)
                LogLine("Sec-WebSocket-Protocol: chat", ServerLogLevel.Verbose)
                LogLine(String.Empty, ServerLogLevel.Verbose)
                LogLine("Started listening to client", ServerLogLevel.Verbose)
            End If
        Catch
            ' On any failure the socket is closed before the exception is rethrown, so
            ' OnClientConnect does not have to close it.
            socket.Close()
            Throw
        Finally
            incommingLine = Nothing
            secWebSocketKey = Nothing
            lines = Nothing
            If Not reader Is Nothing Then
                reader.Close()
                reader = Nothing
            End If
            If Not writer Is Nothing Then
                writer.Close()
                writer = Nothing
            End If
            If Not networkStream Is Nothing Then
                networkStream.Close()
                networkStream = Nothing
            End If
        End Try
    End Sub

    '*** Helper Functions

    Private Function ComputeSecWebSocketAcceptValue(ByVal secWebSocketKey As String) As String
        Dim computedSecWebSocketAcceptValue As String = Nothing
        Dim sha1 As SHA1CryptoServiceProvider = Nothing
        Dim toHash As Byte() = Nothing
        Try
            sha1 = New SHA1CryptoServiceProvider()
            ' The accept value is the Base64 form of the SHA-1 hash of the key text followed by
            ' MAGICSTRING. The client recomputes it from the key it sent and drops the connection
            ' if the two differ. Returns Nothing if hashing fails.
            toHash = sha1.ComputeHash(System.Text.Encoding.UTF8.GetBytes(secWebSocketKey + MAGICSTRING))
            computedSecWebSocketAcceptValue = Convert.ToBase64String(toHash)
        Catch ex As Exception
        Finally
            sha1 = Nothing
            toHash = Nothing
        End Try
        Return computedSecWebSocketAcceptValue
    End Function

    Private Sub Log(ByVal str As String, ByVal level As ServerLogLevel)
    End Sub

    Private Sub LogLine(ByVal str As String, ByVal level As ServerLogLevel)
        Log(str, level)
    End Sub

End Class
