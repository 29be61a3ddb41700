Imports System.Net.Sockets
Imports System.Threading

Public Module HTTP_Server

    Public Class HTTPServer

        ' Server-Instanz
        Public WithEvents cServer As ThreadedServer
        Public RootDirectory As String
        Public StartFile As String


        ''' <summary>
        ''' Daten einer laufeden HTTP Verbindung
        ''' </summary>
        Public Structure HTTPConnection
            ''' <summary>
            ''' HTTPConnection is a Structure, so each copy is independent. The methods take it
            ''' ByRef so that fields set by the callee reach the caller's copy. In a fresh instance
            ''' every String is Nothing, every Integer is 0 and every Boolean is False.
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
            ''' An unset Response_Number is 0, which is none of the ResponseCodes members, so a
            ''' status of 0 means no code was ever chosen.
            ''' </summary>
            Public Response_Number As ResponseCodes
            Public Response_Text As String
            ''' <summary>
            ''' As an Integer this length tops out at 2,147,483,647 bytes. A file of 2 GiB
            ''' (2,147,483,648 bytes) or more does not fit.
            ''' </summary>
            Public Response_ContentLength As Integer
            Public Response_ContentType As String
            Public Response_ServerType As String
            Public Response_Handled As Boolean
            Public Request_PictureNumber As Integer
            Public Request_DestinatonHost As String
        End Structure

        ''' <summary>
        ''' HTTP-Statuscodes
        ''' </summary>
        Public Enum ResponseCodes
            ''' <summary>
            ''' The member values equal the numeric HTTP status codes, so CInt(member) gives the
            ''' number for the status line, for example 404 for HTTP_NOTFOUND.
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

            Return Nothing

        End Function


        ''' <summary>
        ''' Standartseite bei Fehlern zurückgeben
        ''' </summary>
        Public Function Return404() As String

            Return Nothing
        End Function


        ''' <summary>
        ''' Standartseite bei Serverfehler zurückgeben
        ''' </summary>
        ''' <param name="sMessage">Fehlermeldung</param>
        Public Function Return500(ByVal sMessage As String) As String

            Return Nothing

        End Function


        ''' <summary>
        ''' Datei an Client schicken
        ''' </summary>
        ''' <param name="cUserConnection">Aktive UserConnection</param>
        ''' <param name="TConnection">Parameter der laufenden Verbindung</param>
        Public Sub SendHTTPFILE(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection)

        End Sub


        ''' <summary>
        ''' HTML-Text an Client zurückschicken
        ''' </summary>
        ''' <param name="cUserConnection">Aktive UserConnection</param>
        ''' <param name="TConnection">Daten der Verbindung</param>
        ''' <param name="sReponse">anzuzeigender Text</param>
        Public Sub SendHTTPResponse(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection, ByVal sReponse As String)

        End Sub

#Region "Initialisierungsroutinen (WebReq abarbeiten)"

        ''' <summary>
        ''' Webreq-auswerten
        ''' </summary>
        ''' <param name="sRequest">empfangener Request</param>
        ''' <param name="TConnection">Referenz auf Datenblock</param>
        Private Function ListenToHTTPRequest(ByVal sRequest As String, ByRef TConnection As HTTPConnection) As Boolean

            Return True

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
        Private Sub DataReceivedRequest(ByVal cClient As ThreadedClient, ByVal sData As String)


        End Sub


        ''' <summary>
        ''' Response Header aus request Daten auslesen
        ''' </summary>
        ''' <param name="cUserConnection">Verbindung</param>
        ''' <param name="TConnection">Daten</param>
        Private Sub InitNewConnection(ByVal cUserConnection As ThreadedClient, ByRef TConnection As HTTPConnection)

        End Sub

#End Region

        ''' <summary>
        ''' Server starten
        ''' </summary>
        Public Sub StartServer()

        End Sub
        ''' <summary>
        ''' Server beenden
        ''' </summary>
        Public Sub StopServer()

        End Sub


        ''' <summary>
        ''' Initialisieren
        ''' </summary>
        Public Sub New(ByVal port As Integer, ByVal useEncryption As Boolean)

            Me.RootDirectory = RootDirectory
            Me.StartFile = StartFile

            ' cServer is declared WithEvents, so assigning it wires up any Handles cServer.*
            ' methods for this instance. Assigning a new server later unhooks them from the old
            ' one.
            cServer = New ThreadedServer()

        End Sub


    End Class

    ''' <summary>
    ''' ThreadedServer keeps the listener, the table of clients and its own thread, and reports
    ''' activity only through its four events.
    ''' </summary>
    Public Class ThreadedServer

        Public isRunning As Boolean
        Public LocalPort As Integer
        Public listener As TcpListener
        ''' <summary>
        ''' Hashtable is untyped, so entries come back as Object and need a cast. Reading a key that
        ''' is not present yields Nothing rather than an exception.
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

        End Sub

        ''' <summary>
        ''' Server beenden
        ''' </summary>
        Public Sub StopServer()

        End Sub

        ''' <summary>
        ''' Connection schließen
        ''' </summary>
        ''' <param name="cClient"> Verbindung</param>
        Public Sub CloseClient(ByVal cClient As ThreadedClient)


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

        End Sub


#Region "Serverinterne Funktion für die Abarbeitung von Daten/Fehlern etc"

        ''' <summary>
        ''' Daten Empfangen (Clients übergeben)
        ''' </summary>
        ''' <param name="sender">Datensender</param>
        ''' <param name="data">Datensatz</param>
        Public Sub OnDataReceived(ByVal sender As ThreadedClient, ByVal data As String)


        End Sub

        ''' <summary>
        ''' Neuer Client anmelden
        ''' </summary>
        ''' <param name="sender">Client</param>
        Public Sub OnClientConnect(ByVal sender As ThreadedClient)

        End Sub


        ''' <summary>
        ''' Client hat Verbindung getrennt
        ''' </summary>
        ''' <param name="sender">ex Client</param>
        Public Sub OnClientDisconnect(ByVal sender As ThreadedClient)


        End Sub

#End Region


    End Class

    ''' <summary>
    ''' Each ThreadedClient owns one TcpClient and one thread that is started in New. cServer points
    ''' back to the server that created it.
    ''' </summary>
    Public Class ThreadedClient

        ' TCP-Verbindung
        Public Connected As Boolean
        Public Client As TcpClient
        Public cServer As ThreadedServer
        Public ClientThread As Thread
        Public sExtraData As String
        ''' <summary>
        ''' Storing a Structure here boxes it, so the field holds a copy. Later changes to the
        ''' original structure are not seen through this field.
        ''' </summary>
        Public sExtraValues As ValueType

        Public Event ClientConnect(ByVal cSender As ThreadedClient)
        Public Event DataReceived(ByVal sender As ThreadedClient, ByVal data As String)
        Public Event ClientClose(ByVal sender As String)

        ''' <summary>
        ''' The new thread starts inside the constructor, so handlers attached with AddHandler after
        ''' New returns may miss anything the thread does first.
        ''' </summary>
        Public Sub New(ByVal ConSocket As TcpClient, ByVal ConServer As ThreadedServer)

            ' cServer and Client must be assigned before the thread starts. GetDataFromClient runs
            ' on that thread and can read them as soon as Start is called.
            cServer = ConServer
            Client = ConSocket
            ClientThread = New Thread(AddressOf GetDataFromClient)
            ' A new Thread is a foreground thread unless IsBackground is set, so each open client
            ' keeps the process alive until its thread ends.
            ClientThread.Start()


        End Sub


        ''' <summary>
        ''' Daten vom Client empfangen
        ''' </summary>
        Private Sub GetDataFromClient()


        End Sub


        ''' <summary>
        ''' Clientverbindung schließen
        ''' </summary>
        Public Sub CloseClientConnection()


        End Sub

        ''' <summary>
        ''' Daten an Client senden
        ''' </summary>
        ''' <param name="Data">String mit zu sendenden Daten</param>
        Public Sub SendData(ByVal Data As String)

        End Sub

        ''' <summary>
        ''' Datei versenden
        ''' </summary>
        ''' <param name="sFilename">Kompletter Pfad der zu versendenden Datei</param>
        Public Sub SendFile(ByVal sFilename As String)


        End Sub

    End Class


End Module
