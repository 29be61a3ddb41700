Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Public Class Visam_TCPIP_Server
    Implements IDisposable

    Private WithEvents client As Visam_TCPIP_Client
    Dim sessionTable As Hashtable
    Public Shared LogWriter As TextWriter = Nothing
    Dim idCount As Integer
    Dim loopIndex As Integer
    Dim foundPos As Integer
    Dim commaPos As Integer
    Dim clientNumber As Integer
    Dim clientIndex As Integer
    Dim idUpper As Integer
    Dim requestRegex As Regex
    Dim postRegex As Regex
    Dim headerRegex As Regex
    Dim lineStartRegex As Regex
    Dim hexValueRegex As Regex
    Dim lineEndRegex As Regex
    Private Shared threadList As ArrayList = New ArrayList()
    Private listenThread As Thread
    Private listener As TcpListener
    Private clients As Hashtable
    Private receiveBuffer As Byte()
    Private receiveByte As Byte
    Private receiveLength As Integer
    Private Shared stopped As Boolean = False
    Private workerThread As Thread
    Private isRunning As Boolean
    Private isBusy As Boolean
    Private pendingList As ArrayList
    Private pendingTable As Hashtable
    Private isConnected As Boolean
    Private isClosing As Boolean
    Private Structure ClientRecord
        Public Name As String
        Public Address32 As ModGlobal.PVADR32
        Public Address As ModGlobal.PVADR
        Public IsEnabled As Boolean
        Public Description As String
        Public Key As String
        Public Note As String
    End Structure
    ' Konstruktor mit Port (ServerClass)
    Public Sub New(ByVal Port As Integer)
        ' Standard-Klasse aufrufen
        MyBase.New()
        ' Client-TCP/IP-Server erstellen und auf Port lauschen
        listener = New TcpListener(System.Net.IPAddress.Any, Port)
        ' Server starten
        listener.Start()
        ' Speicher für Threads reservieren
        clients = New Hashtable()
        ' Threadliste anlegen
        threadList = New ArrayList(Port)
        ' Verbindungen suchen
        stopped = False
        listenThread = New Thread(AddressOf Me.WatchClients)
        ' Thread starten
        listenThread.Start()
        ' Optimierung via RegEx
        lineStartRegex = New Regex("^([\r\n])", RegexOptions.None)
        ' Matches a line feed, one or two hex digits, "=", then the value up to the next CR or LF;
        ' "\n1F=abc" gives "1F" and "abc".
        hexValueRegex = New Regex(ChrW(10) & "([0-9A-Fa-f]{1,2})=([^" & ChrW(10) & ChrW(13) & "]+)", RegexOptions.None)
        lineEndRegex = New Regex("\z" & ChrW(13) & ChrW(10), RegexOptions.None)
        ' Groups are method, path, query after an optional "?", protocol, optional first header
        ' line and the remainder; "GET /a?x=1 HTTP/1.1\r\nHost: h\r\n" gives "GET", "/a", "x=1",
        ' "HTTP/1.1", "Host: h".
        requestRegex = New Regex("^([^ ]+) ([^ ?]+)\??(.*?) (HTTP/.*)\r\n(?:(.*?)\r\n|)([\s\S]*)", RegexOptions.None)
        headerRegex = New Regex("^(.*?): (.*?)$", RegexOptions.None)
        Exit Sub
    End Sub
    ' Eigenschaft, ob Server läuft oder nicht läuft
    Public Shared ReadOnly Property ServerStopped() As Boolean
        Get
            Return stopped
        End Get
    End Property
    Public Sub StopServer()
        ' Threads höflich auffordern, sich zu beenden
        stopped = True
        Exit Sub
    End Sub
    Public Function GetClientCount() As Integer
        ' Anzahl zurückgeben
        Return clients.Count
    End Function
    Public Function GetClientList() As String
        Dim A As String = String.Empty
        ' Über die Auflistung iterieren und die Namen einzeln auflisten
        Dim i As Integer = 0
        For Each oClient As Visam_TCPIP_Client In clients.Keys
            Console.WriteLine(oClient.GetUsername())
            ' Gives "1.alice 2.bob " with a trailing space, or an empty string with no clients;
            ' order follows the Hashtable and is not fixed.
            i += 1 : A &= CStr(i) & "." & oClient.GetUsername() & " "
        Next
        Return A
    End Function
    Private Sub WatchClients()
        ' The flag is polled once per pass with a one-second pause, so shutdown of the clients can
        ' start up to about a second after StopServer.
        While stopped = False
            ' Alle Threads durchschauen
            For Each oClient As Visam_TCPIP_Client In clients.Keys
                Thread.Sleep(0)
            Next
            ' Nach jedem Alle-Thread-Durchlauf Powerpause
            Threading.Thread.Sleep(1000)
        End While
        ' Wenn Server beendet wird, dann auch alle Threads stoppen
        For Each oClient As Visam_TCPIP_Client In clients.Keys
            ' StopClient does not remove entries, so the table is not modified during this loop
            ' and still holds the clients afterwards.
            StopClient(oClient)
        Next
        Exit Sub
    End Sub
    Private Sub StopClient(ByVal a As Visam_TCPIP_Client)
        With a
            ' Verbindungen korrekt abbrechen
            .Thread.Abort()
            .Socket.Close()
        End With
        Exit Sub
    End Sub
    Private Sub RemoveClient(ByVal a As Visam_TCPIP_Client)
        ' Client aus der Liste entfernen
        Me.CloseClient(a)
        Exit Sub
    End Sub
    Private Sub CloseClient(ByRef a As Visam_TCPIP_Client)
        ' Wenn Client IN der Liste ist, DANN Socket schließen, ENDE
        If clients.ContainsKey(a) Then
            ' Zugehöriger Thread wird hier nicht beendet
            a.Socket.Close()
            ' Client aus der Liste löschen
            clients.Remove(a)
            Exit Sub
        End If
        Exit Sub
    End Sub
    Private Sub CleanupClients()
        ' Threads nicht verwendet?
        For Each oClient As Visam_TCPIP_Client In New ArrayList(clients.Keys)
            Me.StopClient(oClient)
            Me.RemoveClient(oClient)
        Next
        Exit Sub
    End Sub
    Private Function ParseAddress(ByVal a As String) As ModGlobal.PVADR
        ' Umwandeln des Strings in PVADR
        Dim abc() As String = a.Split(".")
        For ii As Integer = abc.GetLowerBound(0) To abc.GetUpperBound(0)
            ' Daten einlesen
            Select Case ii
                Case 0 : ParseAddress.Stadt = CType(CDbl(abc(ii)), Byte)
                Case 1 : ParseAddress.Strasse = CType(CDbl(abc(ii)), Byte)
                Case 2 : ParseAddress.Etage = CType(CDbl(abc(ii)), Byte)
                Case Else : ParseAddress.Raum = CType(CDbl(abc(ii)), Integer)
            End Select
        Next
        Exit Function
    End Function
    Private Sub AssignClient(ByVal a As ModGlobal.PVADR, ByVal b As String, ByVal c As Boolean)
        ' Liste mit bekannten Visu-Clients
        client = New Visam_TCPIP_Client(0, "HTTP_AUS", 0, "HTTP_AUS", 0, a)
        ' ProcessRequest branches on this value, so its behaviour depends on the list size seen at
        ' the last assignment; before any assignment it is 0.
        idCount = CInt(UBound(FB.txt_idlist))
        ' Only addresses with Stadt 1 and Strasse 1 are looked up by name in the id list.
        If a.Stadt = 1 And a.Strasse = 1 Then
            For loopIndex = 0 To idCount
                ' Neuen Client suchen anhand Name
                foundPos = InStr(FB.txt_idlist(loopIndex), b)
                If foundPos <> 0 Then
                    ' Nummer suchen
                    commaPos = InStr(FB.txt_idlist(loopIndex), ",")
                    ' Adresse zuweisen
                    If commaPos <> 0 Then
                        ' The number is the text before the first comma; "12,Name" gives 12. The
                        ' first entry containing the name wins, and a matching entry without a
                        ' comma leaves the default client in place.
                        clientNumber = CInt(Left(FB.txt_idlist(loopIndex), commaPos - 1))
                        ' Visu-Client übertragen
                        client = New Visam_TCPIP_Client(a.Raum, ModGlobal.TxTx(9, 0, clientNumber, 11, 0, 55, 0, 28, " "), 0, b, c, a)
                        client.SystemTag = True
                        Exit Sub
                    End If
                    Exit Sub
                End If
            Next
        End If
        ' Benutzerdefinierten Client suchen
        clientIndex = -1
        idUpper = CInt(UBound(FB.txt_idlist))
        For loopIndex = 0 To idUpper
            ' Client suchen
        Next
        If clientIndex = -1 Then
            clientIndex = 6666
        Else
            client = New Visam_TCPIP_Client(a.Raum, "Aktiv!", 0, b, c, a)
        End If
        Exit Sub
    End Sub
    Private Sub ProcessRequest(ByRef a As Visam_TCPIP_Client, ByVal b As ModGlobal.PVADR32, ByVal c As String, ByVal d As Boolean, ByVal e As Boolean)
        ' The patterns below are all uppercase, so the request text is uppercased first to match
        ' any spelling.
        c = c.ToUpper
        If a.ClientAdresse.Stadt = 1 AndAlso a.ClientAdresse.Strasse >= 12 Then
            If Me.idCount = 6 AndAlso c = Chr(13) & Chr(10) Then
                ' Visu in diesen Client schieben
                Me.AssignClient(a.ClientAdresse, a.UserName, False)
                Exit Sub
            End If
        End If
        If Me.idCount = 1 AndAlso c = Chr(13) & Chr(10) Then
            ' Visu in diesen Client schieben
            Me.AssignClient(a.ClientAdresse, a.UserName, False)
            Exit Sub
        End If
        If Me.idCount >= 8 AndAlso c Like "ROW(*):*" Then
            ' Visu in diesen Client schieben
            Me.AssignClient(a.ClientAdresse, a.UserName, False)
            Exit Sub
        End If
        ' Für den Fall, dass frisch angemeldete Clients immer auf die Startseite
        ' zurückgeleitet werden!
        If Me.idCount = 0 AndAlso c = Chr(13) & Chr(10) Then
            ' Visu in diesen Client schieben
            Me.AssignClient(a.ClientAdresse, a.UserName, False)
            Exit Sub
        End If
        ' Klare Links, nur klare Kommandos!
        If a.UserName <> Cfg_unknown Then
            If a.FirstAccess = False Then
                ' Each command is checked separately; "MENU_LOCK*" cannot match "MENU_UNLOCK"
                ' because the prefixes differ. The lengths passed are 9, 11, 13 and 15.
                If c Like "MENU_LOCK*" Then
                    ' Virtuelles Menu sperren
                    MMbgf_IF.preHPCdnEZ(a.UserName, "MENU_LOCK".Length, True)
                End If
                If c Like "MENU_UNLOCK*" Then
                    ' Virtuelles Menu entsperren
                    MMbgf_IF.preHPCdnEZ(a.UserName, "MENU_UNLOCK".Length, False)
                End If
                If c Like "ELEVATOR_LOCK*" Then
                    ' Aufzug sperren
                    MMbgf_IF.nZnHrsIAZN(a.UserName, "ELEVATOR_LOCK".Length, True)
                End If
                If c Like "ELEVATOR_UNLOCK*" Then
                    ' Aufzug entsperren
                    MMbgf_IF.nZnHrsIAZN(a.UserName, "ELEVATOR_UNLOCK".Length, False)
                End If
                ' A known client that has already been seen is reassigned here even when no
                ' command matched.
                Me.AssignClient(a.ClientAdresse, a.UserName, False)
                Exit Sub
            End If
        End If
        ' Sonderfunktion LOGIN
        If c Like "*LAYER=LOGIN*" Then
            ' Login-Formular im Browser aufrufen
            For loopIndex = 0 To a.Query.Length - 9
                ' Suchstring aufbauen
                If a.Query.Substring(loopIndex, 9) = "USERNAME=" Then
                    ' Pointer positionieren
                    commaPos = loopIndex
                    ' Suchstring auswerten
                    Do While clientNumber <> 0
                        ' InStr is 1-based and searches from position 8; it returns 0 when no
                        ' carriage return follows.
                        If clientNumber = 7 Then clientNumber = InStr(clientNumber + 1, a.Query, ChrW(13))
                        If clientNumber <> 0 Then
                            ' Neuen Client erstellen
                            a = New Visam_TCPIP_Client(clientNumber, a.Username, a.LastChannel, a.IP, a.ClientAdresse.Stadt = 1)
                            Me.AssignClient(a.ClientAdresse, a.Username, False)
                            ' Gefunden, aussteigen
                            Exit Sub
                        End If
                    Loop
                End If
            Next
        End If
        ' Hier Controls mit name einlesen
        For loopIndex = 0 To c.Length - ("<b name=""" & Chr58 & """>").Length
            ' Text auf dieses Wort überprüfen
            If c.Substring(loopIndex, ("<b name=""" & Chr58 & """>").Length) = ("<b name=""" & Chr58 & """>").ToUpper Then
                ' Name in 'foundPos' hinterlegen
                foundPos = InStr(loopIndex, c, Quote)
                ' Prüfen, ob ein Name dort steht
                If c.Substring(foundPos, 7) <> "</B><B>" & ChrW(36) Then
                    If a.FirstAccess = False Then
                        ' OPC-Text einsetzen
                        c = c.Replace("{" & c.Substring(foundPos, InStr(foundPos, c, "</B>") - foundPos), "{" & c.Substring(foundPos + 7, InStr(foundPos + 7, c, "</B>") - (foundPos + 7)))
                    End If
                End If
            End If
        Next
        Exit Sub
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Since the flag is Shared, StopServer is skipped when any instance already stopped.
        If stopped = False Then
            Me.StopServer()
        End If
        listener.Stop()
        ' Alle Threads beenden!
        For Each oClient As Visam_TCPIP_Client In New ArrayList(clients.Keys)
            ' Threads nacheinander abschießen!
            oClient.Thread.Abort()
        Next
        Exit Sub
    End Sub
    Private Sub EndClient(ByVal a As Visam_TCPIP_Client)
        ' Thread aus der Liste entfernen
        Me.CloseClient(a)
    End Sub
End Class
