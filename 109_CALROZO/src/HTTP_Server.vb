' Serves files from a folder over HTTP/1.1, with one request per TCP connection. ThreadedServer
' accepts sockets on a background thread and wraps each one in a ThreadedClient. That client reads
' on its own thread until a blank line ends the headers, then raises DataReceived through the
' server. HTTPServer handles that event: it parses the request line into an HTTPConnection record,
' maps the path under RootDirectory, sends the headers plus the file or an error page, and closes
' the connection. StartServer must run before any client connects, because it creates the listener
' and the Clients table that OnClientConnect locks.
Imports System.Net.Sockets
Imports System.Threading

Public Module HTTP_Server

    Public Class HTTPServer

        ' Server-Instanz
        Public WithEvents cServer As ThreadedServer
        ''' <summary>
        ''' Base folder that request paths are resolved against. The constructor sets it, and
        ''' InitNewConnection reads it for each request.
        ''' </summary>
        Public RootDirectory As String
        ''' <summary>
        ''' File name appended when a request path names an existing directory, so "/" maps to
        ''' RootDirectory\index.html.
        ''' </summary>
        Public StartFile As String


        ''' <summary>
        ''' Daten einer laufeden HTTP Verbindung
        ''' </summary>
        Public Structure HTTPConnection
            ''' <summary>
            ''' One record per request, built fresh in DataReceivedRequest. The request line fills
            ''' method, filename and version, InitNewConnection fills the local path and response
            ''' fields, and the other header fields are not assigned by this code.
            ''' </summary>
            Public Request_Method As String
            Public Request_Accept As String
            Public Request_AcceptLanguage As String
            Public Request_Encoding As String
            Public Request_HTTPVersion As String
            Public Request_Useragent As String
            Public Request_Host As String
            Public Request_Cookie As String
            Public Request_Referer As String
            Public Request_ConnectionType As String
            Public Request_Filename As String
            Public Request_LocalFilename As String
            Public Request_LocalIsDir As Boolean
            ''' <summary>
            ''' Decides in DataReceivedRequest whether the file or an error page is sent, and its
            ''' integer value becomes the status code in the status line.
            ''' </summary>
            Public Response_Number As ResponseCodes
            Public Response_Text As String
            Public Response_ContentLength As Integer
            Public Response_ContentType As String
            Public Response_ServerType As String
            ''' <summary>
            ''' Set to True by both send methods once their bytes have been written to the stream.
            ''' </summary>
            Public Response_Handled As Boolean
            Public Request_PictureNumber As Integer
            Public Request_DestinatonHost As String
        End Structure

        ''' <summary>
        ''' HTTP-Statuscodes
        ''' </summary>
        Public Enum ResponseCodes
            ''' <summary>
            ''' The numeric values are written directly into the status line through CInt, so they
            ''' must stay the real HTTP codes.
            ''' </summary>
            HTTP_OK = 200
            HTTP_NOTFOUND = 404
            HTTP_SERVERERROR = 500
        End Enum



        ''' <summary>
        ''' Statusmeldung an Oberfläche
        ''' </summary>
        Public Event StatusUpdate(ByVal sMessage As String)

        ''' <summary>
        ''' Daten von Client empfangen
        ''' </summary>
        Public Event DataReceived(ByVal sData As String, ByVal sClient As String)

        ''' <summary>
        ''' Webrequest empfangen
        ''' </summary>
        Public Event ON_HTTP_GET(ByVal cClient As ThreadedClient, ByVal sRequestString As String)

        ''' <summary>
        ''' Neuen Client registrieren
        ''' </summary>
        Public Event ClientConnected(ByVal sClient As String)

        ''' <summary>
        ''' Client hat Verbindung getrennt
        ''' </summary>
        Public Event ClientDisConnected(ByVal sClient As String)


        ''' <summary>
        ''' Dateiname nach Mime-Type durchsuchen
        ''' </summary>
        ''' <param name="sFile">zu durchsuchende Datei</param>
        Public Function GetMimeType(ByVal sFile As String) As String
            ' GetExtension keeps the leading dot and ToLower makes the match case-insensitive,
            ' e.g. "Logo.PNG" gives ".png" and then image/png. A name without an extension yields
            ' "" and falls to octet-stream.
            Select Case IO.Path.GetExtension(sFile).ToLower
                Case ".htm", ".html" : Return "text/html"
                Case ".js" : Return "application/javascript"
                Case ".css" : Return "text/css"
                Case ".png" : Return "image/png"
                Case ".gif" : Return "image/gif"
                Case ".jpg", ".jpeg" : Return "image/jpeg"
                Case ".ico" : Return "image/x-icon"
                Case ".xml" : Return "text/xml"
                Case Else : Return "application/octet-stream"
            End Select
        End Function


        ''' <summary>
        ''' Standartseite bei Fehlern zurückgeben
        ''' </summary>
        Public Function Return404() As String
            ' Only the body; the caller must already have set status 404 and its text in the
            ' connection record.
            Return "<html><body><h1>404 Not Found</h1></body></html>"
        End Function


        ''' <summary>
        ''' Standartseite bei Serverfehler zurückgeben
        ''' </summary>
        ''' <param name="sMessage">Fehlermeldung</param>
        Public Function Return500(ByVal sMessage As String) As String
            ' The exception message is inserted as-is between the heading and the closing tags.
            Return "<html><body><h1>500 Internal Server Error</h1>" & sMessage & "</body></html>"
        End Function


        ''' <summary>
        ''' Datei an Client schicken
        ''' </summary>
        ''' <param name="cUserConnection">Aktive UserConnection</param>
        ''' <param name="TConnection">Parameter der laufenden Verbindung</param>
        Public Sub SendHTTPFILE(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection)
            ' The size is taken from disk before the file is read so the headers can go out first.
            ' A file that vanished or exceeds Integer range throws here, and DataReceivedRequest
            ' turns that into a 500.
            TConnection.Response_ContentLength = CInt(New IO.FileInfo(TConnection.Request_LocalFilename).Length)
            ' Headers and blank line first; SendFile then writes the raw bytes with no further
            ' framing.
            cUserConnection.SendData(Kopfzeilen(TConnection))
            cUserConnection.SendFile(TConnection.Request_LocalFilename)
            TConnection.Response_Handled = True
        End Sub


        ''' <summary>
        ''' HTML-Text an Client zurückschicken
        ''' </summary>
        ''' <param name="cUserConnection">Aktive UserConnection</param>
        ''' <param name="TConnection">Daten der Verbindung</param>
        ''' <param name="sReponse">anzuzeigender Text</param>
        Public Sub SendHTTPResponse(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection, ByVal sReponse As String)
            ' Counts UTF-8 bytes, not characters, because SendData encodes UTF-8; "ä" counts as 2.
            TConnection.Response_ContentLength = Text.Encoding.UTF8.GetByteCount(sReponse)
            ' Fallback only, since InitNewConnection and the error path already set a type.
            If TConnection.Response_ContentType Is Nothing Then TConnection.Response_ContentType = "text/html"
            cUserConnection.SendData(Kopfzeilen(TConnection) & sReponse)
            TConnection.Response_Handled = True
        End Sub

        ''' <summary>
        ''' Statuszeile und Kopfzeilen der Antwort, mit Leerzeile
        ''' </summary>
        Private Function Kopfzeilen(ByRef TConnection As HTTPConnection) As String
            ' Builds, e.g., "HTTP/1.1 404 Not Found" followed by the headers and an empty line.
            ' "Connection: close" matches the handler closing the socket after every response.
            Return "HTTP/1.1 " & CInt(TConnection.Response_Number) & " " & TConnection.Response_Text & vbCrLf &
                "Server: " & TConnection.Response_ServerType & vbCrLf &
                "Content-Type: " & TConnection.Response_ContentType & vbCrLf &
                "Content-Length: " & TConnection.Response_ContentLength & vbCrLf &
                "Connection: close" & vbCrLf & vbCrLf
        End Function

#Region "Initialisierungsroutinen (WebReq abarbeiten)"

        ''' <summary>
        ''' Webreq-auswerten
        ''' </summary>
        ''' <param name="sRequest">empfangener Request</param>
        ''' <param name="TConnection">Referenz auf Datenblock</param>
        Private Function ListenToHTTPRequest(ByVal sRequest As String, ByRef TConnection As HTTPConnection) As Boolean
            ' The first line is the request line, e.g. "GET /css/a%20b.css?v=2 HTTP/1.1", which
            ' yields GET, "/css/a b.css" and HTTP/1.1.
            Dim Zeilen() As String = sRequest.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Dim Anfrage() As String = Zeilen(0).Split(" "c)
            ' With fewer than three parts nothing is parsed and False is returned, so the caller
            ' sends no reply but still closes the connection.
            If Anfrage.Length < 3 Then Return False
            TConnection.Request_Method = Anfrage(0).ToUpper
            ' The query string is cut off before unescaping, so an escaped "?" inside the path
            ' survives as part of the name.
            TConnection.Request_Filename = Uri.UnescapeDataString(Anfrage(1).Split("?"c)(0))
            TConnection.Request_HTTPVersion = Anfrage(2)
            ' Only GET proceeds; any other method gets no response, just the close.
            Return TConnection.Request_Method = "GET"
        End Function


        Private Sub UpdateStatus(ByVal sMessage As String)

        End Sub


        ''' <summary>
        ''' HTTP-Verbindung annehmen
        ''' </summary>
        ''' <param name="cClient">Verbindung</param>
        Private Sub ConnectRequest(ByVal cClient As ThreadedClient)


        End Sub

        ''' <summary>
        ''' Verbindung schließen
        ''' </summary>
        ''' <param name="cClient">Referenz auf UserVerbindung</param>
        Private Sub DisConnectRequest(ByVal cClient As ThreadedClient)

        End Sub

        ''' <summary>
        ''' Daten auswerten
        ''' </summary>
        ''' <param name="cClient">Referenz auf UserVerbindung</param>
        ''' <param name="sData">empfangene Daten</param>
        Private Sub DataReceivedRequest(ByVal cClient As ThreadedClient, ByVal sData As String) Handles cServer.DataReceived
            ' Runs on the client's reading thread, because RaiseEvent calls handlers
            ' synchronously.
            Dim TConnection As New HTTPConnection
            Try
                If ListenToHTTPRequest(sData, TConnection) Then
                    InitNewConnection(cClient, TConnection)
                    ' InitNewConnection sets either OK or NOTFOUND, so every other case is a 404
                    ' page.
                    If TConnection.Response_Number = ResponseCodes.HTTP_OK Then
                        SendHTTPFILE(cClient, TConnection)
                    Else
                        SendHTTPResponse(cClient, TConnection, Return404)
                    End If
                End If
            Catch ex As Exception
                ' Reached by any exception in parsing, mapping or sending. If this send also
                ' fails, the exception leaves the handler and the client's read loop catches it,
                ' which then closes the socket itself.
                TConnection.Response_Number = ResponseCodes.HTTP_SERVERERROR
                TConnection.Response_Text = "Internal Server Error"
                TConnection.Response_ContentType = "text/html"
                SendHTTPResponse(cClient, TConnection, Return500(ex.Message))
            End Try
            ' Every request ends its connection. Closing also sets Connected to False, which stops
            ' the client's read loop.
            cServer.CloseClient(cClient)
        End Sub


        ''' <summary>
        ''' Response Header aus request Daten auslesen
        ''' </summary>
        ''' <param name="cUserConnection">Verbindung</param>
        ''' <param name="TConnection">Daten</param>
        Private Sub InitNewConnection(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection)
            ' Der Dateiname der Anfrage unter RootDirectory; ein Ordner gibt seine StartFile
            TConnection.Request_LocalFilename = IO.Path.Combine(RootDirectory, TConnection.Request_Filename.TrimStart("/"c))
            ' The leading slash was stripped above because Path.Combine returns the second path
            ' alone when it is rooted; "/img/a.png" becomes Root\img\a.png.
            TConnection.Request_LocalIsDir = IO.Directory.Exists(TConnection.Request_LocalFilename)
            ' A directory request is redirected to its StartFile, e.g. "/docs" to
            ' Root\docs\index.html; if that file is missing the request becomes a 404.
            If TConnection.Request_LocalIsDir Then TConnection.Request_LocalFilename = IO.Path.Combine(TConnection.Request_LocalFilename, StartFile)
            TConnection.Response_ServerType = "CALROZO"
            ' Only existence decides the status. If the file disappears before sending, the
            ' failure surfaces as a 500.
            If IO.File.Exists(TConnection.Request_LocalFilename) Then
                TConnection.Response_Number = ResponseCodes.HTTP_OK
                TConnection.Response_Text = "OK"
                TConnection.Response_ContentType = GetMimeType(TConnection.Request_LocalFilename)
            Else
                TConnection.Response_Number = ResponseCodes.HTTP_NOTFOUND
                TConnection.Response_Text = "Not Found"
                TConnection.Response_ContentType = "text/html"
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Server starten
        ''' </summary>
        Public Sub StartServer()
            ' Starts accepting connections; DataReceivedRequest is already wired through the
            ' WithEvents field.
            cServer.StartServer()
        End Sub
        ''' <summary>
        ''' Server beenden
        ''' </summary>
        Public Sub StopServer()
            cServer.StopServer()
        End Sub


        ''' <summary>
        ''' Initialisieren
        ''' </summary>
        Public Sub New(ByVal port As Integer, ByVal useEncryption As Boolean)

            ' die Webseiten des Editors (<Projekt>\DotNet\HTML) liegen im Ordner HTML des Projekts
            Me.RootDirectory = IO.Path.Combine(m_ProjectFolder, "HTML")
            Me.StartFile = "index.html"

            ' Only created and configured here, not started; assigning the WithEvents field
            ' attaches DataReceivedRequest to its DataReceived event.
            cServer = New ThreadedServer()
            cServer.LocalPort = port

        End Sub


    End Class

    Public Class ThreadedServer

        ''' <summary>
        ''' Loop condition of ListenForConnections; StopServer clears it before stopping the
        ''' listener.
        ''' </summary>
        Public isRunning As Boolean
        Public LocalPort As Integer
        Public listener As TcpListener
        ''' <summary>
        ''' Keyed by the ThreadedClient object itself. StartServer creates it, and the connect and
        ''' disconnect handlers lock it because they run on different client threads.
        ''' </summary>
        Public Clients As Hashtable
        Public ServerThread As Thread
        ''' <summary>
        ''' Statusmeldung an Oberfläche
        ''' </summary>
        Public Event StatusUpdate(ByVal sMessage As String)

        ''' <summary>
        ''' Daten von Client empfangen
        ''' </summary>
        Public Event DataReceived(ByVal cFrom As ThreadedClient, ByVal data As String)

        ''' <summary>
        ''' Neuen Client registrieren
        ''' </summary>
        Public Event ClientConnected(ByVal cSender As ThreadedClient)

        ''' <summary>
        ''' Client hat Verbindung getrennt
        ''' </summary>
        Public Event ClientDisConnected(ByVal cSender As ThreadedClient)


        ''' <summary>
        ''' Server starten
        ''' </summary>
        Public Sub StartServer()
            Clients = New Hashtable
            ' Listens on all local addresses; LocalPort must be set before this call.
            listener = New TcpListener(Net.IPAddress.Any, LocalPort)
            listener.Start()
            isRunning = True
            ServerThread = New Thread(AddressOf ListenForConnections)
            ' Background, so the accept thread does not keep the process alive.
            ServerThread.IsBackground = True
            ServerThread.Start()
        End Sub

        ''' <summary>
        ''' Server beenden
        ''' </summary>
        Public Sub StopServer()
            ' Cleared first so the exception that listener.Stop causes in AcceptTcpClient ends the
            ' accept loop instead of repeating it.
            isRunning = False
            Try
                listener.Stop()
                ' Iterates a snapshot because each closed client's thread removes itself from
                ' Clients through OnClientDisconnect. Any exception, such as calling this before
                ' StartServer, is swallowed.
                For Each c As ThreadedClient In New ArrayList(Clients.Values)
                    c.CloseClientConnection()
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Connection schließen
        ''' </summary>
        ''' <param name="cClient"> Verbindung</param>
        Public Sub CloseClient(ByVal cClient As ThreadedClient)
            cClient.CloseClientConnection()
        End Sub


        ''' <summary>
        ''' Keyvariable 
        ''' </summary>
        Default Public ReadOnly Property IPAdresseOnly(ByVal s As Object) As String

            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Wartet auf eingehende Client und startet diese
        ''' </summary>
        Public Sub ListenForConnections()
            Try
                Do While isRunning
                    ' AcceptTcpClient blocks until a peer connects. The new client starts its own
                    ' thread and registers itself, so the local reference is not kept.
                    Dim c As New ThreadedClient(listener.AcceptTcpClient(), Me)
                Loop
            Catch ex As Exception
            End Try
        End Sub


#Region "Serverinterne Funktion für die Abarbeitung von Daten/Fehlern etc"

        ''' <summary>
        ''' Daten Empfangen (Clients übergeben)
        ''' </summary>
        ''' <param name="sender">Datensender</param>
        ''' <param name="data">Datensatz</param>
        Public Sub OnDataReceived(ByVal sender As ThreadedClient, ByVal data As String)
            ' Forwards on the client's thread to HTTPServer.DataReceivedRequest.
            RaiseEvent DataReceived(sender, data)
        End Sub

        ''' <summary>
        ''' Neuer Client anmelden
        ''' </summary>
        ''' <param name="sender">Client</param>
        Public Sub OnClientConnect(ByVal sender As ThreadedClient)
            SyncLock Clients
                ' Indexer assignment adds or overwrites, so a repeated registration does not throw
                ' as Add would.
                Clients(sender) = sender
            End SyncLock
            RaiseEvent ClientConnected(sender)
        End Sub


        ''' <summary>
        ''' Client hat Verbindung getrennt
        ''' </summary>
        ''' <param name="sender">ex Client</param>
        Public Sub OnClientDisconnect(ByVal sender As ThreadedClient)
            SyncLock Clients
                ' Removing a key that is absent does nothing.
                Clients.Remove(sender)
            End SyncLock
            RaiseEvent ClientDisConnected(sender)
        End Sub

#End Region


    End Class

    Public Class ThreadedClient

        ' TCP-Verbindung
        Public Connected As Boolean
        Public Client As TcpClient
        Public cServer As ThreadedServer
        Public ClientThread As Thread
        Public sExtraData As String
        Public sExtraValues As ValueType

        Public Event ClientConnect(ByVal cSender As ThreadedClient)
        Public Event DataReceived(ByVal sender As ThreadedClient, ByVal data As String)
        Public Event ClientClose(ByVal sender As String)

        Public Sub New(ByVal ConSocket As TcpClient, ByVal ConServer As ThreadedServer)

            cServer = ConServer
            Client = ConSocket
            ' A foreground thread (IsBackground left False), unlike the server's accept thread.
            ClientThread = New Thread(AddressOf GetDataFromClient)
            ClientThread.Start()


        End Sub


        ''' <summary>
        ''' Daten vom Client empfangen
        ''' </summary>
        Private Sub GetDataFromClient()
            ' Eine Anfrage reicht bis zur Leerzeile hinter den Kopfzeilen
            Dim Puffer(4095) As Byte
            ' Collects text across reads until the header terminator arrives.
            Dim Anfrage As String = ""
            Connected = True
            cServer.OnClientConnect(Me)
            Try
                Do
                    ' Blocks until data arrives. It returns 0 when the peer closes and throws once
                    ' the socket is closed locally, and both end the loop.
                    Dim n As Integer = Client.GetStream.Read(Puffer, 0, Puffer.Length)
                    If n < 1 Then Exit Do
                    Anfrage &= Text.Encoding.UTF8.GetString(Puffer, 0, n)
                    ' The blank line after the headers completes a request. Everything gathered so
                    ' far, including any bytes after the blank line, is handed on as one string.
                    If Anfrage.Contains(vbCrLf & vbCrLf) Then
                        cServer.OnDataReceived(Me, Anfrage)
                        Anfrage = ""
                    End If
                Loop While Connected
            Catch ex As Exception
            End Try
            ' Runs whichever way the loop ended, then unregisters the client from the server's
            ' table.
            CloseClientConnection()
            cServer.OnClientDisconnect(Me)
        End Sub


        ''' <summary>
        ''' Clientverbindung schließen
        ''' </summary>
        Public Sub CloseClientConnection()
            ' Cleared before closing so the read loop's Loop While condition ends it even if Read
            ' returns data.
            Connected = False
            Client.Close()
        End Sub

        ''' <summary>
        ''' Daten an Client senden
        ''' </summary>
        ''' <param name="Data">String mit zu sendenden Daten</param>
        Public Sub SendData(ByVal Data As String)
            ' UTF-8 here matches the byte count used for Content-Length in SendHTTPResponse.
            Dim b() As Byte = Text.Encoding.UTF8.GetBytes(Data)
            Client.GetStream.Write(b, 0, b.Length)
        End Sub

        ''' <summary>
        ''' Datei versenden
        ''' </summary>
        ''' <param name="sFilename">Kompletter Pfad der zu versendenden Datei</param>
        Public Sub SendFile(ByVal sFilename As String)
            ' Loads the whole file into memory and writes it in one call after the headers.
            Dim b() As Byte = IO.File.ReadAllBytes(sFilename)
            Client.GetStream.Write(b, 0, b.Length)
        End Sub

    End Class


End Module
