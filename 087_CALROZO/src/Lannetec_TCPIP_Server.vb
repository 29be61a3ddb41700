' Runs a TCP server on a background thread that admits only addresses accepted by WhiteList, and
' keeps each admitted client in a hashtable under a random numeric ID. Text from a client raises
' TextErhalten, which runs AuftragBearbeiten to parse the receive buffer into read requests
' starting with ? and write requests starting with !. Leseantwort32 answers the reads and
' Schreibauftrag applies the writes. Reads marked as events are stored in _ereignislist and
' _ereignislistHash; a second thread in UpdateClient re-reads them each second and pushes an
' answer only when it has changed. Idle clients are dropped during accepts and by GetClientCount,
' and OnDisconnected removes a client together with its subscriptions. StopServer or Dispose stop
' the listener, which ends the accept loop and closes all clients.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Public Class Lannetec_TCPIP_Server 'TCP_Server
    Implements System.IDisposable

    'Präfixliste der gueltigen Anforderungsdatentypen
    '! 16Bit Daten schreiben
    '? 16bit Daten lesen / nur Adressbereich angeben
    '§ 16bit Daten lesen / normale Antwort
    '<> Fehlercode 

    Private TCP_Server_Th As Threading.Thread   'ServerThread
    ''' <summary>
    ''' Created on the accept thread inside AufAnfragenWarten, not in the constructor. StopServer
    ''' and Dispose stop it, so a blocked AcceptTcpClient throws and the accept loop ends.
    ''' </summary>
    Private TCP_Server As TcpListener           'SocketListener
    ''' <summary>
    ''' Maps each client's ID string to its Lannetec_TCPIP_Client. The ID comes from
    ''' MakeUniqueClientID and is also the first part of every key in _ereignislistHash;
    ''' UpdateClient uses it to find the client to push changed values to.
    ''' </summary>
    Private TCP_Server_Clients As New Hashtable 'Liste der verbundenen Clients

    Private byBanner() As Byte
    Private BannerLaenge As Byte

    ''' <summary>
    ''' Port after clamping in New; it is read only when the accept thread creates the listener.
    ''' </summary>
    Private mPort As Integer

    ''' <summary>
    ''' Clamps the port and starts the accept thread at once, so the listener opens on that thread
    ''' after New has returned.
    ''' </summary>
    Public Sub New(ByVal Port As Integer)

        ' Out-of-range ports are forced into 1..65000, e.g. 0 or -5 becomes 1000 and 70000 becomes
        ' 65000.
        If Port <= 0 Then Port = 1000
        If Port > 65000 Then Port = 65000
        mPort = Port
        ' m_bStop is Shared, so resetting it here also clears a stop flag set through any other
        ' instance.
        m_bStop = False
        TCP_Server_Th = New Thread(AddressOf AufAnfragenWarten)
        TCP_Server_Th.IsBackground = True ' wartet in AcceptTcpClient; hält das Programm beim Beenden nicht auf
        TCP_Server_Th.Start()

    End Sub

    'Hashtabelle Auftragspuffer

    Private WithEvents client As Lannetec_TCPIP_Client
    Private m_htAuftragspuffer As New Hashtable

    Dim T0 As Integer
    Dim T1 As Integer
    Dim T2 As Integer
    Dim T3 As Integer
    Dim T4 As Integer
    Dim T5 As Integer
    Dim T6 As Integer


    ''' <summary>
    ''' Matches a read request of the form ?a/b/c/d§e/f/g/h with optional spaces between tokens,
    ''' e.g. "?1/2/0/16 §3/4/0/16"; the next two patterns match each address half alone, with its ?
    ''' or § prefix.
    ''' </summary>
    Private m_rgxLese As New Regex("[?][ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?§[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+")
    Private m_rgxRemAdr As New Regex("[?][ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+")
    Private m_rgxAntwAdr As New Regex("§[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+")
    ''' <summary>
    ''' Matches a write header "!a/b/c/d #", with optional spaces allowed before the closing #.
    ''' </summary>
    Private m_rgxSchreib As New Regex("[!][ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?/[ ]*?[\d]+[ ]*?[#]")
    Private m_rgxDaten As Regex = Nothing
    Private m_rgxLeseAntw As Regex = Nothing


    ''' <summary>
    ''' Shuts down by setting the stop flags and stopping the listener. The accept loop then leaves
    ''' through its exception handler, and its Finally closes every client.
    ''' </summary>
    Public Sub StopServer()
        m_bStop = True
        ' Stopping the listener makes the pending AcceptTcpClient on the accept thread throw, and
        ' that is what actually ends the loop; m_bStop alone is only checked after a connection
        ' has been handled.
        TCP_Server.Stop()
        ' Ends UpdateClient's loop at its next check, which comes within about 4 ms because of
        ' that loop's sleep.
        _UpdateClientStop = True
        ' Short pause that gives the update thread a chance to see the flag and clear
        ' _updateThreadRunning before the check below.
        Thread.Sleep(10)
        If _updateThreadRunning Then
            Try
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reports the Shared m_bStop, so it reflects a stop on any instance, including one set by the
    ''' accept loop when BeendenFlag was seen.
    ''' </summary>
    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            Return m_bStop
        End Get
    End Property


    ''' <summary>
    ''' Sweeps out dead or idle clients and returns how many remain. The Catch falls through without
    ''' a Return, so an exception yields 0.
    ''' </summary>
    Public Function GetClientCount() As Integer
        Try
            If TCP_Server_Clients.Count > 0 Then
                Dim bDeleteMe As Boolean
                SyncLock TCP_Server_Clients
                    Dim i As IDictionaryEnumerator = TCP_Server_Clients.GetEnumerator
                    Do While i.MoveNext

                        bDeleteMe = False
                        '-------------------GC
                        If CType(i.Value, Lannetec_TCPIP_Client) Is Nothing Then
                            bDeleteMe = True
                        Else
                            If CType(i.Value, Lannetec_TCPIP_Client).IsAlive = False Then bDeleteMe = True
                        End If

                        'Falls der Client seit 30 Sekunden nicht mehr sendet...einfach wegwerfen
                        Dim ts As System.TimeSpan

                        ' The idle test uses a 31-second limit here, much stricter than the 3700
                        ' seconds applied when a new client connects.
                        ts = System.DateTime.Now - CType(i.Value, Lannetec_TCPIP_Client).LastTimestamp
                        ' Example: a LastTimestamp 40 s ago gives TotalSeconds 40 > 31, so the
                        ' client is closed and dropped even though IsAlive is True.
                        If ts.TotalSeconds > 31 Then bDeleteMe = True

                        '-------------------GC
                        If bDeleteMe Then
                            Try
                                CType(i.Value, Lannetec_TCPIP_Client).CloseConnection()
                            Catch ex As Exception
                            End Try
                            If DebugTCP Then DebugMeldung("TCP-S: Client connection[" & TCP_Server_Clients.Count.ToString & "] timeout ID=" & CType(i.Value, Lannetec_TCPIP_Client).ID, DebugFlags.DebugEvents)
                            Try
                                TCP_Server_Clients.Remove(CType(i.Value, Lannetec_TCPIP_Client).ID)
                            Catch ex As Exception
                            End Try
                            ' Leaves after one removal, because removing from a Hashtable
                            ' invalidates its enumerator. Each call therefore drops at most one
                            ' stale client, and repeated calls finish the cleanup.
                            Exit Do
                        End If
                    Loop
                End SyncLock
            End If

            Return TCP_Server_Clients.Count
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Builds one line per client as "IP : ID" followed by CRLF, under the table lock; returns an
    ''' empty string when no client is registered.
    ''' </summary>
    Public Function GetClientList() As String
        GetClientList = ""
        If TCP_Server_Clients.Count > 0 Then
            SyncLock TCP_Server_Clients
                Dim i As IDictionaryEnumerator = TCP_Server_Clients.GetEnumerator
                Do While i.MoveNext
                    GetClientList &= CType(i.Value, Lannetec_TCPIP_Client).IPAdresseOnly & " : " & CType(i.Value, Lannetec_TCPIP_Client).ID & ControlChars.CrLf
                Loop
            End SyncLock
        End If
    End Function


    Public Shared tw As IO.TextWriter = Nothing
    ''' <summary>
    ''' Shared across instances. It is set by StopServer, Dispose and the accept loop on
    ''' BeendenFlag, and cleared by New.
    ''' </summary>
    Private Shared m_bStop As Boolean = False 'Stoppen des THREADS durch MAINPROGRAMM

    Private _updateThread As Thread
    ''' <summary>
    ''' True from the moment AuftragBearbeiten starts UpdateClient until that thread's Finally runs;
    ''' it keeps a second update thread from being started while one is marked running.
    ''' </summary>
    Private _updateThreadRunning As Boolean

    ''' <summary>
    ''' Read by UpdateClient's loop condition and set by StopServer.
    ''' </summary>
    Private _UpdateClientStop As Boolean = False


    ''' <summary>
    ''' _ereignislist and _ereignislistHash hold the same EventVDF entries. The list gives index
    ''' order, so UpdateClient can write a changed copy back; the hash, keyed by client ID plus ":"
    ''' plus answer address, detects duplicates. Both are changed only under SyncLock
    ''' _ereignislistHash.
    ''' </summary>
    Private _ereignislist As Collections.ArrayList = New Collections.ArrayList
    Private _ereignislistHash As Collections.Hashtable = New Collections.Hashtable

    ''' <summary>
    ''' Per-request parse flags, reset at each pass of AuftragBearbeiten's loop. They are instance
    ''' fields rather than per-client values, so handler calls for different clients share them.
    ''' </summary>
    Private EreignisAuftragFlag As Boolean = False
    Private ArrayAuftragFlag As Boolean = False

    ''' <summary>
    ''' One event subscription: which client, which source address, the answer address to echo, and
    ''' the last answer text sent. UpdateClient compares against that last text to decide whether to
    ''' push again.
    ''' </summary>
    Private Structure EventVDF
        Public cSocketID As String
        Public sPV As PVADR32
        Public dPV As PVADR
        Public ArrayFlag As Boolean
        Public sLeseAnfrage As String
        Public sLeseAntwort As String
        Public sAntwortAdr As String
    End Structure

    Delegate Sub StatusInvoker(ByVal Meldung As String)


    ''' <summary>
    ''' Accept loop on the server thread. Each accepted socket is wrapped and checked against
    ''' WhiteList, then either registered with its two event handlers or closed at once.
    ''' </summary>
    Private Sub AufAnfragenWarten()

        Try

            ' The listener is opened here rather than in New, so a bind failure ends this thread
            ' through the SocketException handler without reaching the caller.
            TCP_Server = New TcpListener(mPort)
            TCP_Server.Start()

            If DebugTCP Then DebugMeldung("TCP-S: Server started", DebugFlags.DebugEvents)

            Do

                ' Blocks until a connection arrives. When StopServer or Dispose stops the
                ' listener, this call throws, the loop ends and Finally closes every client. The
                ' WithEvents field is reused for each accept, so client_Disconnected follows only
                ' the latest connection.
                client = New Lannetec_TCPIP_Client(TCP_Server.AcceptTcpClient)

                ' Scheitert die Prüfung eines Clients, wird nur er abgewiesen; der Server wartet weiter
                Try
                ' A client is admitted only when WhiteList exists, has at least one entry, and
                ' IsValid accepts the client's address. Every other case logs the refusal and
                ' closes the socket.
                If Not WhiteList Is Nothing Then
                    If WhiteList.ClientCount > 0 Then
                        If WhiteList.IsValid(client.IPAdresseOnly) Then

                            ' The handlers are attached to this object itself, so they stay with
                            ' it after the client field is reassigned to the next connection.
                            AddHandler client.Disconnected, AddressOf OnDisconnected
                            AddHandler client.TextErhalten, AddressOf AuftragBearbeiten

                            ' The ID must be set before Add, since it is the table key.
                            MakeUniqueClientID(client)

                            SyncLock TCP_Server_Clients
                                TCP_Server_Clients.Add(client.ID, client)
                            End SyncLock

                            If DebugTCP Then DebugMeldung("TCP-S:  Client " & client.IPAdresseOnly & " connected", DebugFlags.DebugEvents)

                            ' A sweep with a 3700-second idle limit, run only when at least two
                            ' clients are registered. Like GetClientCount, it removes at most one
                            ' entry per accept, because Exit Do follows the Remove.
                            If TCP_Server_Clients.Count > 1 Then
                                Dim bDeleteMe As Boolean
                                SyncLock TCP_Server_Clients
                                    Dim i As IDictionaryEnumerator = TCP_Server_Clients.GetEnumerator
                                    Do While i.MoveNext

                                        bDeleteMe = False
                                        '-------------------GC
                                        If CType(i.Value, Lannetec_TCPIP_Client) Is Nothing Then
                                            bDeleteMe = True
                                        Else
                                            If CType(i.Value, Lannetec_TCPIP_Client).IsAlive = False Then bDeleteMe = True
                                        End If

                                        'Falls der Client seit über einer Stunde nicht mehr sendet...einfach wegwerfen
                                        Dim ts As System.TimeSpan
                                        ts = System.DateTime.Now - CType(i.Value, Lannetec_TCPIP_Client).LastTimestamp
                                        ' Example: a client last active 3800 s ago exceeds 3700
                                        ' and is dropped; one idle for 60 s survives here but not
                                        ' in GetClientCount.
                                        If ts.TotalSeconds > 3700 Then bDeleteMe = True
                                        '-------------------GC
                                        If bDeleteMe Then
                                            Try
                                                CType(i.Value, Lannetec_TCPIP_Client).CloseConnection()
                                            Catch ex As Exception
                                            End Try
                                            If DebugTCP Then DebugMeldung("TCP-S: Client connection[" & TCP_Server_Clients.Count.ToString & "] timeout ID=" & CType(i.Value, Lannetec_TCPIP_Client).ID, DebugFlags.DebugEvents)
                                            Try
                                                TCP_Server_Clients.Remove(CType(i.Value, Lannetec_TCPIP_Client).ID)
                                            Catch ex As Exception
                                            End Try
                                            Exit Do
                                        End If
                                    Loop
                                End SyncLock
                            End If
                        Else
                            If DebugTCP Then DebugMeldung("TCP-S:  NOT in WHITELIST ,  " & client.IPAdresseOnly & " declined", DebugFlags.DebugEvents)
                            Try
                                client.CloseConnection()
                            Catch ex As Exception
                            End Try
                            Try
                                client = Nothing
                            Catch ex As Exception
                            End Try
                        End If
                    Else
                        If DebugTCP Then DebugMeldung("TCP-S:  NO WHITELIST DEFINED,  " & client.IPAdresseOnly & " declined", DebugFlags.DebugEvents)
                        Try
                            client.CloseConnection()
                        Catch ex As Exception
                        End Try
                        Try
                            client = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    If DebugTCP Then DebugMeldung("TCP-S:  NO WHITELIST DEFINED,  " & client.IPAdresseOnly & " declined", DebugFlags.DebugEvents)
                    Try
                        client.CloseConnection()
                    Catch ex As Exception
                    End Try
                    Try
                        client = Nothing
                    Catch ex As Exception
                    End Try
                End If
                Catch ex As Exception
                    ' Only the client whose check failed is closed; the outer loop keeps
                    ' accepting.
                    client.CloseConnection()
                End Try


                ' BeendenFlag is seen only after a connection has been handled, since
                ' AcceptTcpClient blocks until then.
                If BeendenFlag Then m_bStop = True

            Loop Until m_bStop

        Catch ex As System.Net.Sockets.SocketException

        Catch ex As Exception

        Finally
            ' Runs on every exit from the loop, normal or by exception: closes all registered
            ' clients and empties the table.
            Try
                SyncLock TCP_Server_Clients
                    Dim i As IDictionaryEnumerator = TCP_Server_Clients.GetEnumerator
                    Do While i.MoveNext
                        CType(i.Value, Lannetec_TCPIP_Client).CloseConnection()
                    Loop

                    TCP_Server_Clients.Clear()
                End SyncLock
            Catch ex As Exception
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Draws random IDs in 0..999999 until one is not yet a key in TCP_Server_Clients.
    ''' </summary>
    Private Sub MakeUniqueClientID(ByVal client As Lannetec_TCPIP_Client)
        Do
            client.ID = New Random().Next(0, 1000000).ToString
        Loop While TCP_Server_Clients.ContainsKey(client.ID)
    End Sub


    ''' <summary>
    ''' Handler for a client's Disconnected event: drops every event subscription of that client,
    ''' then the client itself.
    ''' </summary>
    Private Sub OnDisconnected(ByVal client As Lannetec_TCPIP_Client)

        Try
            If DebugTCP Then DebugMeldung("TCP-S: Client " & client.IPAdresseOnly & " closed", DebugFlags.DebugEvents)

            'suche alle Events mit dem betroffenen Client
            Try
                If _ereignislistHash.Count > 0 Then
                    SyncLock _ereignislistHash
                        Dim BreakLoop As Boolean = False
                        Dim ce As EventVDF
                        Dim i As Integer
                        Dim sKey As String

                        ' Restarts the scan after each RemoveAt, because removing shifts later
                        ' indexes and changes Count; the loop ends when a full pass finds no entry
                        ' for this client. Example: with entries for IDs A, B, A, the first pass
                        ' removes index 0, the second removes the new index 1, and the third finds
                        ' none.
                        Do
                            BreakLoop = False
                            For i = 0 To _ereignislist.Count - 1
                                ce = CType(_ereignislist.Item(i), EventVDF)
                                If ce.cSocketID = client.ID Then
                                    ' Same key format that Leseantwort32 uses when it adds the
                                    ' entry, so the hash and the list stay in step.
                                    sKey = ce.cSocketID & ":" & ce.sLeseAnfrage
                                    _ereignislistHash.Remove(sKey)
                                    _ereignislist.RemoveAt(i)
                                    BreakLoop = True    'Liste hat sich geändert!Länge falsch
                                    Exit For
                                End If
                            Next i
                        Loop While BreakLoop
                    End SyncLock
                End If
            Catch ex As Exception
                Dim s As String
                s = ex.ToString
                s = s
            End Try

            SyncLock TCP_Server_Clients
                TCP_Server_Clients.Remove(client.ID)
            End SyncLock

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Consumes complete requests from the front of client.Empfangspuffer, one per pass, until the
    ''' buffer is empty or an incomplete or invalid request stops it. Reads look like
    ''' "?gr/pv/off/bits§answer address" and writes like "!gr/pv/off/bits#v1;v2;...;". Version and
    ''' LC queries end with Z.
    ''' </summary>
    Private Sub AuftragBearbeiten(ByRef client As Lannetec_TCPIP_Client)
        Try

            Dim bLeseAuftrag As Boolean = False
            Dim bSchreibAuftrag As Boolean = False
            Dim Doppelpunktposition As Integer, _
                tmps As String, _
                tmps1 As String, _
                LeseAntwortAdresse As ModGlobal.PVADR32, _
                aAdr() As String, _
                SchreibDaten As String


            Do
                If client.Empfangspuffer.Length = 0 Then Exit Sub
                ' Input longer than 8192 characters is treated as overflow and discarded in full.
                If client.Empfangspuffer.Length > 8192 Then 'buffer überläuft
                    client.Empfangspuffer = String.Empty
                    If DebugTCP Then DebugMeldung("TCP-S: Buffer too long, cleaning InputBuffer", DebugFlags.DebugEvents)
                End If

                ' Flags are cleared before each request so a modifier seen in the previous request
                ' does not carry over.
                EreignisAuftragFlag = False
                ArrayAuftragFlag = False

                SyncLock client.Empfangspuffer

                    ' Dispatches on the first character: ? is a read or query, ! is a write or
                    ' version announcement, and anything else is junk to skip.
                    Select Case client.Empfangspuffer.Substring(0, 1)
                        Case "?" 'LESEN EREIGNIS ARRAY LISTE
                            Dim ppp As Integer
                            ' Version query: "?V" anywhere in the buffer is answered once a Z has
                            ' arrived. The number is Major*100 + Minor*10 + Revision of the
                            ' executing assembly, e.g. 2.3.x.5 gives 235 and the reply "§V235Z".
                            If InStr(1, client.Empfangspuffer, "?V") > 0 Then
                                ppp = InStr(1, client.Empfangspuffer, "Z")
                                If ppp > 0 Then
                                    Dim vvv As String = (System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major * 100 + _
                                    System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor * 10 + _
                                    System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Revision).ToString()
                                    Dim Antwort As String
                                    Antwort = "§V" & vvv & "Z"
                                    client.SendString(Antwort)
                                    EreignisAuftragFlag = False
                                    ArrayAuftragFlag = False
                                    ' The counter wraps to 0 after 100000.
                                    TCP_Server_AufträgeLesen += 1
                                    If TCP_Server_AufträgeLesen > 100000 Then TCP_Server_AufträgeLesen = 0
                                    ' ppp is the 1-based position of Z, so Right keeps exactly the
                                    ' text after it; e.g. "?VZ!..." with Z at 3 keeps everything
                                    ' from the !.
                                    If ppp < client.Empfangspuffer.Length Then
                                        client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - ppp)
                                        Continue Do
                                    Else
                                        client.Empfangspuffer = String.Empty
                                        Exit Sub
                                    End If
                                End If
                            End If
                            ' Same pattern for "?LC": the reply is §LC, then the text of
                            ' client.LZ, then Z.
                            If InStr(1, client.Empfangspuffer, "?LC") > 0 Then
                                ppp = InStr(1, client.Empfangspuffer, "Z")
                                If ppp > 0 Then
                                    Dim Antwort As String = ""

                                    Antwort = "§LC" & client.LZ.ToString & "Z"
                                    client.SendString(Antwort)
                                    EreignisAuftragFlag = False
                                    ArrayAuftragFlag = False
                                    TCP_Server_AufträgeLesen += 1
                                    If TCP_Server_AufträgeLesen > 100000 Then TCP_Server_AufträgeLesen = 0
                                    If ppp < client.Empfangspuffer.Length Then
                                        client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - ppp)
                                        Continue Do
                                    Else
                                        client.Empfangspuffer = String.Empty
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' Strips the request modifiers: ?EA sets both event and array, ?E sets
                            ' event only, and ?A sets array only, and each of them sets
                            ' client.Version to 125. A remaining plain ? is then removed so the
                            ' address starts at the first character.
                            If client.Empfangspuffer.Substring(0, 3) = "?EA" Then
                                EreignisAuftragFlag = True
                                ArrayAuftragFlag = True
                                client.Version = 125
                                client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 3)
                            Else
                                If client.Empfangspuffer.Substring(0, 2) = "?E" Then
                                    EreignisAuftragFlag = True
                                    client.Version = 125
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 2)
                                End If

                                If client.Empfangspuffer.Substring(0, 2) = "?A" Then
                                    ArrayAuftragFlag = True
                                    client.Version = 125
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 2)
                                End If

                                If client.Empfangspuffer.Substring(0, 1) = "?" Then
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 1)
                                End If

                            End If

                            ' An event read needs the update thread; it is started only if none is
                            ' marked running.
                            If EreignisAuftragFlag Then
                                If Not _updateThreadRunning Then
                                    Try
                                        _updateThreadRunning = True
                                        _updateThread = New Threading.Thread(AddressOf UpdateClient)
                                        _updateThread.Start()
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If


                            ' Position of the § that separates the source address from the answer
                            ' address; without it the whole buffer is dropped.
                            Doppelpunktposition = InStr(client.Empfangspuffer, "§") 'Paragraph
                            If Doppelpunktposition > 0 Then
                                tmps = ""
                                tmps = Left(client.Empfangspuffer, Doppelpunktposition - 1)
                                tmps1 = ""
                                aAdr = Split(tmps, "/")
                                ' Fewer than four slash fields means no usable address, and the
                                ' buffer is discarded.
                                If aAdr.Length >= 4 Then 'PVADR
                                    If Not aAdr(0) Is Nothing Then
                                        LeseAntwortAdresse.GR = Convert.ToInt32(aAdr(0))
                                    End If
                                    If Not aAdr(1) Is Nothing Then
                                        LeseAntwortAdresse.PV = Convert.ToInt32(aAdr(1))
                                    End If
                                    If Not aAdr(2) Is Nothing Then
                                        ' The third field is an array index for array reads and an
                                        ' offset otherwise.
                                        If ArrayAuftragFlag Then
                                            LeseAntwortAdresse.ArrayIndex = Convert.ToInt32(aAdr(2))
                                        Else
                                            LeseAntwortAdresse.Offset = Convert.ToInt32(aAdr(2))
                                        End If

                                    End If
                                    If Not aAdr(3) Is Nothing Then
                                        LeseAntwortAdresse.BitAnzahl = Convert.ToInt32(aAdr(3))
                                    End If
                                    '-----------------------------------
                                    Dim anzahlWorte As Integer = LeseAntwortAdresse.BitAnzahl \ 16
                                    Dim ExpectedText As Integer = 0

                                    tmps1 = ""
                                    ' Drops everything up to and including the §, so the buffer
                                    ' now starts with the answer address.
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - Doppelpunktposition)
                                    Dim zeichenPos As Integer
                                    ' The answer address runs until the next ! or ?, which opens
                                    ' the following request.
                                    For zeichenPos = 1 To client.Empfangspuffer.Length
                                        Select Case Mid(client.Empfangspuffer, zeichenPos, 1)
                                            Case "!", "?"
                                                ExpectedText = zeichenPos
                                                Exit For
                                        End Select
                                    Next

                                    ' Example: "10/20/0/16?1/2/0/16§..." gives ExpectedText 11 and
                                    ' answer address "10/20/0/16", and the buffer keeps "?1/2/..."
                                    ' for the next pass. With no marker, or with the marker as the
                                    ' last character, the rest is taken whole and the buffer is
                                    ' emptied.
                                    If ExpectedText > 0 Then
                                        If ExpectedText < client.Empfangspuffer.Length Then
                                            tmps1 = Left(client.Empfangspuffer, ExpectedText - 1)
                                            client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - ExpectedText + 1)
                                        Else
                                            tmps1 = client.Empfangspuffer
                                            client.Empfangspuffer = String.Empty
                                        End If
                                    Else
                                        tmps1 = client.Empfangspuffer
                                        client.Empfangspuffer = String.Empty
                                    End If
                                    ' Sends the read answer and, for event reads, registers the
                                    ' subscription that UpdateClient refreshes.
                                    Leseantwort32(client, LeseAntwortAdresse, tmps1, ArrayAuftragFlag, EreignisAuftragFlag)
                                Else
                                    client.Empfangspuffer = String.Empty
                                    Exit Sub
                                End If
                            Else
                                'Kein "§" gefunden
                                client.Empfangspuffer = String.Empty
                                Exit Sub
                            End If


                            '------------------------------------CLIENT WILL DEM SERVER WAS SCHREIBEN!!!!!!!
                        Case "!" 'SCHREIBANFORDERUNG
                            ' The original text is kept so an incomplete write can be put back
                            ' unchanged and retried when more data arrives.
                            Dim srcBackup As String = client.Empfangspuffer
                            ' "!V<n>Z" announces the client version. Example "!V124Z": pos1 is 1,
                            ' pos2 is 6, and vs = Mid(buffer, 3, 3) = "124", so Version becomes
                            ' 124. An unparsable number leaves Version at 125.
                            If client.Empfangspuffer.Substring(0, 2) = "!V" Then
                                client.Version = 125
                                Dim pos1, pos2 As Integer
                                Dim vs As String = ""

                                pos1 = InStr(client.Empfangspuffer, "!V") + 0

                                pos2 = InStr(pos1 + 2, client.Empfangspuffer, "Z")

                                If pos1 > 0 And pos2 > pos1 Then vs = Mid(client.Empfangspuffer, pos1 + 2, pos2 - pos1 - 2).Trim

                                Try
                                    If vs.Length > 0 Then
                                        client.Version = CInt(vs)
                                    End If
                                Catch ex As Exception
                                End Try

                                ' Keeps only the text after the Z and starts the next pass.
                                If client.Empfangspuffer.Length > pos2 Then
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - pos2)
                                Else
                                    client.Empfangspuffer = ""
                                End If
                                Continue Do
                            End If

                            ' !A marks an array write; the third address field is then treated as
                            ' an array index in Schreibauftrag.
                            If client.Empfangspuffer.Substring(0, 2) = "!A" Then
                                ArrayAuftragFlag = True
                                client.Version = 125
                                client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 2)
                            End If

                            If client.Empfangspuffer.Substring(0, 1) = "!" Then
                                client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - 1)
                            End If

                            ' The # ends the address header; without one the buffer is discarded.
                            Doppelpunktposition = InStr(client.Empfangspuffer, "#") 'RAUTE
                            If Doppelpunktposition > 0 Then

                                'prüfung auf LANNETEC typ
                                Dim vis32pos As Integer = InStr(client.Empfangspuffer, "/15 #")
                                ' A header whose bit field is 15, written "/15 #", carries a
                                ' version number up to the next ;. Example "1/2/3/15 #130;":
                                ' vis32pos is 6, vis32endpos is 14, and Mid(buffer, 11, 3) =
                                ' "130", so Version becomes 130 and only the text after ; is kept.
                                ' No write is made for such a header.
                                Dim visnr As String = ""

                                If vis32pos > 0 Then
                                    Dim vis32endpos As Integer = InStr(vis32pos + 2, client.Empfangspuffer, ";")
                                    visnr = Mid(client.Empfangspuffer, vis32pos + 5, vis32endpos - vis32pos - 5).Trim

                                    Try
                                        If visnr.Length > 0 Then
                                            client.Version = CInt(visnr)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    If client.Empfangspuffer.Length > vis32endpos Then
                                        client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - vis32endpos)
                                    Else
                                        client.Empfangspuffer = ""
                                    End If

                                    Continue Do
                                End If

                                ' Splits the text into the header before # and the data after it;
                                ' the buffer now holds only the data and any following requests.
                                tmps = ""
                                tmps = Left(client.Empfangspuffer, Doppelpunktposition - 1)
                                tmps1 = ""
                                tmps1 = Right(client.Empfangspuffer, client.Empfangspuffer.Length - Doppelpunktposition)
                                client.Empfangspuffer = tmps1
                                aAdr = Split(tmps, "/")
                                If aAdr.Length >= 4 Then 'PVADR
                                    Dim SchreibAdresse As ModGlobal.PVADR

                                    If Not aAdr(0) Is Nothing Then
                                        ' Write addresses use Int16 fields, so each number must
                                        ' fit in -32768..32767; otherwise the conversion throws
                                        ' and the outer handler clears the buffer.
                                        SchreibAdresse.GR = Convert.ToInt16(aAdr(0))
                                    End If
                                    If Not aAdr(1) Is Nothing Then
                                        SchreibAdresse.PV = Convert.ToInt16(aAdr(1))
                                    End If
                                    If Not aAdr(2) Is Nothing Then
                                        SchreibAdresse.Offset = Convert.ToInt16(aAdr(2))
                                    End If
                                    If Not aAdr(3) Is Nothing Then
                                        SchreibAdresse.BitAnzahl = Convert.ToInt16(aAdr(3))
                                    End If
                                    '-----------------------------------

                                    Dim BytesExpected As Integer = SchreibAdresse.BitAnzahl \ 16
                                    Dim tmpstr_SchreibStroke As String = String.Empty


                                    Dim f As Integer = 0

                                    ' Counts ; separators until BytesExpected values have been
                                    ' seen. Example: data "5;6;7;!..." with 48 bits reaches the
                                    ' third ; at 6, so the stroke is "5;6;7;" and the buffer keeps
                                    ' "!...".
                                    For i As Integer = 1 To client.Empfangspuffer.Length
                                        If Mid(client.Empfangspuffer, i, 1) = ";" Then
                                            f += 1
                                            If f >= BytesExpected Then
                                                tmpstr_SchreibStroke = Left(client.Empfangspuffer, i)
                                                SchreibDaten = Right(client.Empfangspuffer, client.Empfangspuffer.Length - i)
                                                If SchreibDaten.Length > 0 Then
                                                    client.Empfangspuffer = SchreibDaten
                                                Else
                                                    client.Empfangspuffer = String.Empty
                                                End If

                                                Exit For
                                            End If
                                        End If
                                    Next


                                    Dim srWriteReq As Boolean = False

                                    ' Too few values so far: the whole request is restored and the
                                    ' handler returns to wait for more text. fd counts the
                                    ' distinct seconds in which this happened, with fc holding the
                                    ' last second seen; on the third such second the buffer is
                                    ' dropped instead. A complete request resets fd.
                                    If f < BytesExpected Then
                                        If fc <> DateTime.Now.Second Then fc = DateTime.Now.Second : fd += 1
                                        If fd < 3 Then
                                            client.Empfangspuffer = srcBackup
                                            If DebugTCP Then DebugMeldung("TCP-S: Values Missing during write request", DebugFlags.DebugEvents)
                                        Else
                                            If DebugTCP Then DebugMeldung("TCP-S: Values Missing during write request, aborting", DebugFlags.DebugEvents)
                                            client.Empfangspuffer = ""
                                            fd = 0
                                        End If
                                        Exit Sub
                                    Else
                                        fd = 0
                                    End If


                                    ' Checks run in priority order, and only the first match sends
                                    ' its code. Bits under 16 or not a multiple of 16 (e.g. 24)
                                    ' give <>3. A nonzero offset on a non-array write, or any
                                    ' negative offset, gives <>6. For non-array writes, PV plus
                                    ' the value count over 256 gives <>8 (e.g. PV 250 with 8
                                    ' values is 258). The rights and empty-data checks below are
                                    ' separate, so one request may get more than one code.
                                    If SchreibAdresse.BitAnzahl < 16 Then
                                        srWriteReq = True
                                        client.SendString("<>3")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>3: " & tmps, DebugFlags.DebugEvents)

                                        '<>3:  Lesefehler Anzahl Bits
                                        '<>4:  Schreibfehler Anzahl Bits
                                    ElseIf (SchreibAdresse.BitAnzahl Mod 16) > 0 Then
                                        srWriteReq = True
                                        client.SendString("<>3")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>3: " & tmps, DebugFlags.DebugEvents)
                                    ElseIf SchreibAdresse.Offset <> 0 AndAlso ArrayAuftragFlag = False Then
                                        srWriteReq = True
                                        client.SendString("<>6")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>6: " & tmps, DebugFlags.DebugEvents)
                                    ElseIf SchreibAdresse.Offset < 0 Then
                                        srWriteReq = True
                                        client.SendString("<>6")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>6: " & tmps, DebugFlags.DebugEvents)
                                    ElseIf ((BytesExpected + SchreibAdresse.PV) > 256) AndAlso ArrayAuftragFlag = False Then
                                        srWriteReq = True
                                        client.SendString("<>8")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>8: " & tmps, DebugFlags.DebugEvents)
                                    End If

                                    'Schreibrechte???

                                    If WhiteList.GetRights_CALROZO(client.IPAdresseOnly, SchreibAdresse.GR) <> "W" Then
                                        ' Only a rights value of "W" for this client's address and
                                        ' GR permits writing.
                                        srWriteReq = True
                                        client.SendString("<>14")
                                        If DebugTCP Then DebugMeldung("TCP-S: <> NO RIGHTS: " & tmps, DebugFlags.DebugEvents)
                                    End If

                                    ' Also rejected when no value text was cut out of the data.
                                    If tmpstr_SchreibStroke.Length < 1 Then
                                        srWriteReq = True
                                        client.SendString("<>2")
                                        If DebugTCP Then DebugMeldung("TCP-S: <>2: " & tmps, DebugFlags.DebugEvents)
                                    End If

                                    ' Any error discards the whole buffer, including requests that
                                    ' followed, and counts the write as dropped; the counter wraps
                                    ' after 100000.
                                    If srWriteReq Then 'ERROR
                                        client.Empfangspuffer = String.Empty
                                        If DebugTCP Then DebugMeldung("TCP-S: BAD WRITE REQUEST", DebugFlags.DebugEvents)
                                        TCP_Server_AufträgeVerworfen += 1
                                        If TCP_Server_AufträgeVerworfen > 100000 Then TCP_Server_AufträgeVerworfen = 0
                                    Else
                                        If DebugTCP Then DebugMeldung("TCP-S WR <-(" & client.IPAdresseOnly & "):" & client.Empfangspuffer, DebugFlags.DebugEvents)
                                        ' The stroke still ends with ;, which Schreibauftrag
                                        ' strips before splitting.
                                        Schreibauftrag(SchreibAdresse, tmpstr_SchreibStroke, ArrayAuftragFlag)
                                    End If
                                Else
                                    'Keine PVADR
                                    client.Empfangspuffer = String.Empty
                                    Exit Sub
                                End If

                            Else
                                'Kein "#" gefunden
                                client.Empfangspuffer = String.Empty
                                Exit Sub
                            End If


                        ' Junk before a request: skips to whichever of ! or ? comes first and
                        ' retries, and clears the buffer when neither is present. Example:
                        ' "xy?1/..." keeps "?1/...".
                        Case Else
                            If DebugTCP Then DebugMeldung("TCP-S: " & client.IPAdresseOnly & " sends BYTEGARBAGE " & client.Empfangspuffer, DebugFlags.DebugEvents)
                            Dim pos1 As Integer = InStr(1, client.Empfangspuffer, "!")
                            Dim pos2 As Integer = InStr(1, client.Empfangspuffer, "?")

                            If pos1 = 0 AndAlso pos2 = 0 Then
                                client.Empfangspuffer = ""
                            ElseIf pos1 > 0 AndAlso pos2 > 0 Then
                                If pos1 < pos2 Then
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - pos1 + 1)
                                Else
                                    client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - pos2 + 1)
                                End If
                            Else
                                If pos1 > 0 Then client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - pos1 + 1)
                                If pos2 > 0 Then client.Empfangspuffer = Right(client.Empfangspuffer, client.Empfangspuffer.Length - pos2 + 1)
                            End If


                    End Select

                    ' Stops when the buffer is used up; otherwise the next request is parsed in
                    ' the same call.
                    If client.Empfangspuffer.Length <= 0 Then Exit Do

                End SyncLock

            Loop


        Catch ex As Exception
            ' Any parse exception drops the whole buffer; no reply is sent to the client from
            ' here.
            client.Empfangspuffer = String.Empty
            Dim s As String
            s = ex.ToString
            s = s
            If DebugTCP Then DebugMeldung("TCP-S: <>11: Exception Handler:" & ex.ToString, DebugFlags.DebugEvents)
        End Try

        '-----------------------------------
    End Sub

    'Aufruf durch Updatethread in Thread Context
    Private Sub UpdateClient()
        ' Runs on the update thread. Once per wall-clock second, detected when the seconds value
        ' changes and checked every 4 ms, it re-reads each subscribed address and sends "R<answer
        ' address>#E...Z" or "#EA" to its client, but only when the text differs from the last one
        ' sent. The loop ends on BeendenFlag or _UpdateClientStop, and Finally clears
        ' _updateThreadRunning so a later event request can start it again.
        Try
            Dim r1 As Integer = DateAndTime.Second(DateAndTime.Now)

            Do While BeendenFlag = False And _UpdateClientStop = False
                If r1 <> DateAndTime.Second(DateAndTime.Now) Then
                    r1 = DateAndTime.Second(DateAndTime.Now)
                    '****************************************************************************
                    Try
                        If Not _ereignislistHash Is Nothing Then
                            If _ereignislistHash.Count > 0 Then
                                Dim xx As Integer
                                Dim ce As EventVDF
                                Dim sLeseAntwort As String
                                Dim sAnwortadresse As String
                                Dim ValueCount As Integer
                                Dim ArrayFlag As Boolean
                                Dim sAntwort As System.Text.StringBuilder
                                Dim bFoundVDFAddrArray1 As String
                                SyncLock _ereignislistHash
                                For xx = 0 To _ereignislist.Count - 1
                                    ce = CType(_ereignislist.Item(xx), EventVDF)

                                    sAnwortadresse = ce.sAntwortAdr
                                    ' CInt on a Double rounds half to even: 40 bits gives 2.5 and
                                    ' so 2 values, and 24 bits gives 1.5 and so 2 values. The read
                                    ' path does not require a multiple of 16.
                                    ValueCount = CInt(ce.sPV.BitAnzahl / 16)
                                    '------------------------------
                                    ArrayFlag = ce.ArrayFlag
                                    If ArrayFlag Then
                                        sAnwortadresse &= "#EA"
                                    Else
                                        sAnwortadresse &= "#E"
                                    End If

                                    sAntwort = New System.Text.StringBuilder(sAnwortadresse)
                                    'AdressKey
                                    bFoundVDFAddrArray1 = Format$(ce.sPV.GR, "000") & Format$(ce.sPV.PV, "000")
                                    If Not ht_ARRAY.ContainsKey(bFoundVDFAddrArray1) Then ArrayFlag = False

                                    If ArrayFlag Then
                                        Dim Arrayvariable As ht_ARRAY_Content_Structure = New ht_ARRAY_Content_Structure
                                        Arrayvariable = CType(ht_ARRAY.Item(bFoundVDFAddrArray1), ht_ARRAY_Content_Structure)
                                        Dim yy As Integer
                                        For yy = ce.sPV.ArrayIndex To ce.sPV.ArrayIndex + ValueCount - 1
                                            ' Indexes past the end of INT_ARRAY are skipped, so
                                            ' the answer can hold fewer values than requested.
                                            If yy < Arrayvariable.INT_ARRAY.Length Then
                                                sAntwort = sAntwort.Append(Arrayvariable.INT_ARRAY(yy).ToString)
                                                sAntwort = sAntwort.Append(";")
                                            End If
                                        Next
                                    Else
                                        'Sichern der PVADR da sie als ReferenceSTructure daherkommt!
                                        Dim ix As Integer = ce.sPV.GR
                                        Dim yx As Integer = ce.sPV.PV
                                        Dim iy As Integer = 0
                                        Dim iz As Short = 0
                                        Do While iy < ValueCount
                                            iz = VDF(ix, yx).Wert
                                            sAntwort = sAntwort.Append(iz.ToString)
                                            sAntwort = sAntwort.Append(";")
                                            yx += 1
                                            ' PV wraps past 255 into the next GR, e.g. two values
                                            ' from GR 2 and PV 255 read 2/255, then 3/0.
                                            If yx > 255 Then yx = 0 : ix += 1
                                            iy += 1
                                        Loop

                                    End If
                                    sLeseAntwort = "R" & sAntwort.ToString & "Z"
                                    ' EventVDF is a structure, so ce is a copy, and the changed
                                    ' answer has to be written back into the list by index to be
                                    ' remembered. The hash entry keeps its own separate copy.
                                    If sLeseAntwort <> ce.sLeseAntwort Then
                                        SyncLock _ereignislistHash
                                            ce.sLeseAntwort = sLeseAntwort
                                            _ereignislist.Item(xx) = ce
                                        End SyncLock
                                        Try
                                            Dim cx As Lannetec_TCPIP_Client
                                            ' Looks the client up by the stored ID. If the client
                                            ' is gone, Item returns Nothing and the send fails
                                            ' into the handler below.
                                            cx = CType(TCP_Server_Clients.Item(ce.cSocketID), Lannetec_TCPIP_Client)
                                            cx.SendString(sLeseAntwort)
                                        Catch ex As Exception
                                            Dim s As String
                                            s = ex.ToString()
                                            s = s
                                        End Try
                                    End If
                                Next
                                End SyncLock
                            End If
                        End If
                    Catch ex As Exception
                        Dim s As String
                        s = ex.ToString()
                        s = s
                    End Try


                End If
                ' The short sleep keeps the seconds check from spinning.
                Thread.Sleep(4)
            Loop

            _updateThreadRunning = False
        Catch ex As ThreadAbortException
            Dim s As String
            s = ex.ToString
            s = s
        Catch ex As Exception
            Dim s As String
            s = ex.ToString
            s = s
        Finally
            _updateThreadRunning = False
        End Try
    End Sub


    ''' <summary>
    ''' Reads the first four integers, each optionally negative, into GR, PV, Offset and BitAnzahl
    ''' in that order, e.g. "?3/45/-1/32" gives 3, 45, -1 and 32. Fewer than four numbers, or one
    ''' outside Int16, gives an empty PVADR.
    ''' </summary>
    Private Function StrToPV(ByVal StringToParse As String) As ModGlobal.PVADR
        Const PATTERN As String = "-?[\d]+"
        Dim rgxZahl As Regex
        Dim res As Match
        StrToPV = New ModGlobal.PVADR
        Try
            rgxZahl = New Regex(PATTERN)
            res = rgxZahl.Match(StringToParse)
            StrToPV.GR = Convert.ToInt16(res.Value)
            res = res.NextMatch()
            StrToPV.PV = Convert.ToInt16(res.Value)
            res = res.NextMatch()
            StrToPV.Offset = Convert.ToInt16(res.Value)
            res = res.NextMatch()
            StrToPV.BitAnzahl = Convert.ToInt16(res.Value)
            Return StrToPV
        Catch
            Return New ModGlobal.PVADR
        End Try
    End Function


    ''' <summary>
    ''' fc holds the last second in which an incomplete write was seen, and fd counts how many
    ''' distinct such seconds have passed; both are shared by all clients of this server.
    ''' </summary>
    Dim fc As Integer
    Dim fd As Integer
    ''' <summary>
    ''' Applies a validated write. The value text is split on ;, and the address is written as array
    ''' elements, as one 32-bit pair, as a single 16-bit value, or as a longer run.
    ''' </summary>
    Private Sub Schreibauftrag(ByVal adr As ModGlobal.PVADR, ByVal daten As String, ByVal Arrayflag As Boolean)
        Dim speicher() As String
        Try
            ' With CALLARO_TCP_READONLY set, every write is ignored.
            If CALLARO_TCP_READONLY = True Then Exit Sub

            If daten Is Nothing OrElse daten.Length < 1 Then Exit Sub


            ' Drops the trailing ; so Split does not produce an empty last element, e.g. "5;6;"
            ' becomes two values.
            If daten.Substring(daten.Length - 1, 1) = ";" Then daten = daten.Substring(0, daten.Length - 1) 'abschliessenden Strich durch sqlverstümmelung kaputt
            speicher = Split(daten, ";")

            If speicher.Length = 0 Then Exit Sub

            ' An array write whose GR/PV key has no ht_ARRAY entry becomes a plain write, with the
            ' offset folded into PV; e.g. PV 10 and offset 2 write at PV 12.
            If Arrayflag Then
                Dim arrayKey As String = Format$(adr.GR, "000") & Format$(adr.PV, "000")
                If ht_ARRAY.ContainsKey(arrayKey) Then
                    'ok
                Else
                    Arrayflag = False
                    adr.PV += adr.Offset
                End If
            End If

            If Arrayflag Then
                ' Array writes go element by element as 16-bit values at consecutive indexes,
                ' starting at the offset. A value that fails to convert is skipped without
                ' stopping the rest.
                adr.ArrayIndex = adr.Offset : adr.Offset = 0 : adr.BitAnzahl = 16
                Dim aidx As Integer = adr.ArrayIndex
                Dim aenz As Integer = 0
                For aenz = 0 To speicher.Length - 1
                    Try
                        adr.ArrayIndex = aidx + aenz
                        SchreibePV16(System.Convert.ToInt16(speicher(aenz)), adr, adr.ArrayIndex)
                    Catch x As Exception
                    End Try
                Next
            Else

                Dim wvar16 As Int16 = 0
                ' Two values go out as one SchreibePV32 call, and only when either differs from
                ' the current cells at PV and PV+1.
                If speicher.Length = 2 Then
                    If VDF(adr.GR, adr.PV).Wert <> CInt(speicher(0)) OrElse _
                       VDF(adr.GR, adr.PV + 1).Wert <> CInt(speicher(1)) Then
                        SchreibePV32(CInt(speicher(0)), CInt(speicher(1)), adr)
                    End If
                ElseIf speicher.Length = 1 Then
                    ' A single value is written only when it differs from the cell; a value
                    ' outside Int16 throws on this assignment, and nothing is written.
                    wvar16 = CInt(speicher(0))
                    adr.BitAnzahl = 16
                    If VDF(adr.GR, adr.PV).Wert <> wvar16 Then SchreibePV16(wvar16, adr, -1)
                Else

                    ' Three or more values go to schreibepvxx in one call; a value that fails to
                    ' convert stays 0 in drf.
                    Dim drf(speicher.Length - 1) As Integer
                    Dim cp As Integer
                    For cp = 0 To speicher.Length - 1
                        Try
                            drf(cp) = Convert.ToInt16(speicher(cp))
                        Catch
                        End Try
                    Next
                    schreibepvxx(adr.GR, adr.PV, drf.Length, drf, 1)
                End If

            End If
        Catch ex As Exception
            Dim s As String
            s = ex.ToString
            s = s
        End Try

    End Sub


    ''' <summary>
    ''' Answers one read. It checks rights, gathers the values, and sends "§&lt;answer address&gt;#"
    ''' (or "#A" for array reads) followed by the values; for event reads it also records the
    ''' subscription.
    ''' </summary>
    Private Sub Leseantwort32(ByRef client As Lannetec_TCPIP_Client, _
                              ByVal remotePV As PVADR32, _
                              ByVal strAntwortadr As String, _
                              ByVal ArrayFlag As Boolean, _
                              ByVal EreignisFlag As Boolean)

        Dim LeseAntwort As System.Text.StringBuilder, LeseAntwortAnforderung As String = "", LeseKey As String = ""

        ' LeseKey is used only in the debug text.
        LeseKey = remotePV.GR.ToString() & "/" & remotePV.PV.ToString & "/"

        If ArrayFlag Then
            LeseKey &= remotePV.ArrayIndex.ToString() & "/" & remotePV.BitAnzahl.ToString()
        Else
            LeseKey &= remotePV.Offset.ToString() & "/" & remotePV.BitAnzahl.ToString()
        End If

        '-------------------------------------------------------------
        Try

            ' A read needs rights R or W for this address and GR; anything else is answered with
            ' <>13 and stops here.
            Dim Rechte As String = WhiteList.GetRights_CALROZO(client.IPAdresseOnly, remotePV.GR)
            If Rechte <> "R" AndAlso Rechte <> "W" Then
                client.SendString("<>13")
                If DebugTCP Then DebugMeldung("TCP-S: <> NO RIGHTS: " & client.IPAdresseOnly & " " & LeseKey, DebugFlags.DebugEvents)
                Exit Sub
            End If

            Dim BytesExpected As Integer
            Dim bFoundVDFAddrArray1 As String
            Dim ValuesArray() As Short
            Dim i As Integer
            Dim Arrayvariable As ht_ARRAY_Content_Structure
            Dim ix As Integer, iy As Integer
            Dim iii As Integer

            ' Same half-to-even rounding as in UpdateClient, so 24 bits gives 2 values.
            BytesExpected = CInt(remotePV.BitAnzahl / 16)

            If ArrayFlag Then
                LeseAntwortAnforderung = "§" & strAntwortadr & "#A"
            Else
                LeseAntwortAnforderung = "§" & strAntwortadr & "#"
            End If

            LeseAntwort = New System.Text.StringBuilder(LeseAntwortAnforderung)

            ' Fixed-size buffer of BytesExpected values. Any slot not filled below stays 0, so
            ' short array reads are padded with zeros, whereas UpdateClient omits them. With 0
            ' values the array is empty and no values are sent.
            ReDim ValuesArray(BytesExpected - 1)

            bFoundVDFAddrArray1 = Format$(remotePV.GR, "000") & Format$(remotePV.PV, "000")
            If Not ht_ARRAY.ContainsKey(bFoundVDFAddrArray1) Then ArrayFlag = False
            If ArrayFlag Then
                Arrayvariable = New ht_ARRAY_Content_Structure
                Arrayvariable = CType(ht_ARRAY.Item(bFoundVDFAddrArray1), ht_ARRAY_Content_Structure)
                i = 0
                For iii = remotePV.ArrayIndex To remotePV.ArrayIndex + BytesExpected - 1
                    If iii < Arrayvariable.INT_ARRAY.Length Then
                        If i < ValuesArray.Length Then
                            Try
                                ValuesArray(i) = CShort(Arrayvariable.INT_ARRAY(iii))
                            Catch ax As Exception
                                Dim s As String
                                s = ax.ToString
                                s = s
                            End Try
                            i += 1
                        End If
                    End If
                Next
            Else
                ix = remotePV.GR
                iy = remotePV.PV
                i = 0
                For iii = 0 To BytesExpected - 1
                    Try
                        ValuesArray(i) = VDF(ix, iy).Wert
                    Catch ax As Exception
                        Dim s As String
                        s = ax.ToString
                        s = s
                    End Try
                    i += 1
                    iy += 1
                    ' PV wraps into the next GR after 255, as in UpdateClient.
                    If iy > 255 Then iy = 0 : ix += 1
                Next
            End If


            ' The compressed form is offered only to clients above Version 123 and only for more
            ' than 8 values. It is used only if it is at least three elements shorter, so 20
            ' values need an encoded length of 17 or less.
            Dim blnInputCompressed As Boolean = False
            ' ---------------------RLE-Protokoll 
            If BytesExpected > 8 AndAlso client.Version > 123 Then
                Dim cInput() As Short = RLEEncode_INT16(ValuesArray)
                If cInput.Length < (ValuesArray.Length - 2) Then
                    ' A P right after the # marks the values as encoded by RLEEncode_INT16; the
                    ' list then ends with Z.
                    LeseAntwort.Append("P")
                    Dim ch As Integer
                    For ch = 0 To cInput.Length - 1
                        LeseAntwort = LeseAntwort.Append(cInput(ch).ToString)
                        LeseAntwort = LeseAntwort.Append(";")
                    Next
                    LeseAntwort = LeseAntwort.Append("Z")
                    blnInputCompressed = True
                End If
                cInput = Nothing
            End If
            ' ---------------------RLE-Protokoll-Ende

            If blnInputCompressed = False Then
                For i = 0 To ValuesArray.Length - 1
                    LeseAntwort = LeseAntwort.Append(ValuesArray(i).ToString)
                    LeseAntwort = LeseAntwort.Append(";")
                Next
                ' Clients at Version 123 or below get neither compression nor the closing Z.
                If client.Version > 123 Then LeseAntwort = LeseAntwort.Append("Z")
            End If
            ValuesArray = Nothing

            Dim Antwort As String
            Antwort = LeseAntwort.ToString
            LeseAntwort = Nothing

            If DebugTCP Then DebugMeldung("TCP-S RD -> (" & client.IPAdresseOnly & "):" & Antwort, DebugFlags.DebugEvents)
            client.SendString(Antwort)

            ' Records the subscription so UpdateClient keeps sending changes. The key is client ID
            ' plus answer address, so a repeated request with the same answer address keeps the
            ' first entry. The stored answer starts with §, while UpdateClient builds R answers,
            ' so the first update pass for a new entry always sends once.
            If EreignisFlag Then
                Dim cvx16 As EventVDF = New EventVDF
                cvx16.cSocketID = client.ID
                cvx16.sPV = remotePV
                cvx16.sAntwortAdr = strAntwortadr
                cvx16.sLeseAnfrage = strAntwortadr
                cvx16.sLeseAntwort = Antwort
                cvx16.ArrayFlag = ArrayFlag


                Dim UniquekeyEreignisList As String = cvx16.cSocketID.ToString() & ":" & cvx16.sLeseAnfrage
                SyncLock _ereignislistHash
                Dim dbl As Boolean = False
                If _ereignislistHash.Count > 0 Then
                    If _ereignislistHash.ContainsKey(UniquekeyEreignisList) Then dbl = True
                End If

                If dbl = False Then
                    _ereignislistHash.Add(UniquekeyEreignisList, cvx16) 'HASH
                    _ereignislist.Add(cvx16) 'ARRAY
                End If
                End SyncLock

            End If
            Antwort = Nothing
            LeseAntwortAnforderung = Nothing

        Catch ex As Exception
            ' Any failure while building or sending the answer is replied to with <>11.
            client.SendString("<>11")
            If DebugTCP Then DebugMeldung("TCP-S:<>11: Exception Handler", DebugFlags.DebugEvents)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' Stops the listener the same way StopServer does, then closes and forgets every client
    ''' directly.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        m_bStop = True

        Try
            If Not TCP_Server Is Nothing Then TCP_Server.Stop()
            Dim cx As IDictionaryEnumerator = TCP_Server_Clients.GetEnumerator()
            Do While cx.MoveNext()
                Try
                    CType(cx.Value, Lannetec_TCPIP_Client).CloseConnection()
                Catch
                End Try
            Loop
            TCP_Server_Clients.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles only the connection currently held in the WithEvents client field, which is the
    ''' latest one accepted, and only logs. Removal from the table is done by OnDisconnected, which
    ''' is attached to each client.
    ''' </summary>
    Private Sub client_Disconnected(ByVal Sender As CALROZO.Lannetec_TCPIP_Client) Handles client.Disconnected
        If DebugTCP Then DebugMeldung("TCP-S:  Client " & Sender.IPAdresseOnly & " " & Sender.ID.ToString & " disconnected", DebugFlags.DebugEvents)
    End Sub

End Class
