' Sends hand-built HTTP/1.1 requests over one TcpClient that stays open, and returns each raw
' response with its status line and headers. SetVarsDoConnect must run first: it stores server,
' port and the Basic-Auth value and opens the socket. ReadCommand and WriteCommand build a path
' and body and pass them to SendeAnfrage, which reuses that socket. GetOutOfResponse extracts one
' value from such a response by plain string search.
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' REST-Zugang zum AVASYS-Server über eine TCP-Verbindung (HTTP/1.1, Basic-Auth, JSON).
''' Antworten werden als roher Text mit Statuszeile zurückgegeben ("HTTP/1.1 200 OK ...").
''' errorNumber 999 = Verbindung verloren, der Aufrufer verbindet neu.
''' </summary>
Public Class AvasysRestClass
    Public TCPClient As New TcpClient
    ''' <summary>
    ''' Set only by SendeAnfrage on failure; no method here resets either field.
    ''' </summary>
    Public errorFlag As Boolean = False
    Public errorNumber As Integer = 0

    Private m_Server As String = ""
    Private m_Port As Integer = 8585
    Private m_Auth As String = ""

    Public Sub SetVarsDoConnect(ByVal User As String, ByVal PW As String, ByVal Server As String, ByVal Port As Integer)
        m_Server = Server
        m_Port = Port
        ' The Basic-Auth value is the Base64 of the ASCII text "user:password"; for example, "a:b"
        ' gives "YTpi".
        m_Auth = Convert.ToBase64String(Encoding.ASCII.GetBytes(User & ":" & PW))
        ' A new client on each call, so reconnecting after error 999 does not reuse the old
        ' socket.
        TCPClient = New TcpClient
        TCPClient.ReceiveTimeout = 5000
        TCPClient.Connect(m_Server, m_Port)
    End Sub

    ' Status = True: Zustand des Objekts Steuerbase, sonst Bereich ab Station mit Reserve Einträgen
    Public Function ReadCommand(ByVal Status As Boolean, ByVal Steuerbase As String, ByVal Station As String, ByVal Reserve As String) As String
        If Status Then Return SendeAnfrage("GET", "/" & Uri.EscapeDataString(Steuerbase), "")
        ' Station and Reserve go into the query as given, without escaping.
        Return SendeAnfrage("GET", "/?start=" & Station & "&count=" & Reserve, "")
    End Function

    ' Setzt das Attribut PropertyName (leer: "status") von Steuerbase auf Wert, mit Kommentar und Zeit (UTC) wenn angegeben
    Public Function WriteCommand(ByVal Steuerbase As String, ByVal Wert As String, ByVal Kommentar As String, ByVal Zeit As String, ByVal PropertyName As String) As String
        If PropertyName = "" Then PropertyName = "status"
        ' For example, PropertyName "", Wert "1" and Kommentar "x" give
        ' {"status":"1","comment":"x"}.
        Dim Body As String = "{""" & PropertyName & """:""" & Wert & """"
        If Kommentar <> "" Then Body &= ",""comment"":""" & Kommentar & """"
        If Zeit <> "" Then Body &= ",""until"":""" & Zeit & """"
        Return SendeAnfrage("PUT", "/" & Uri.EscapeDataString(Steuerbase), Body & "}")
    End Function

    ' Wert eines Schlüssels aus dem JSON-Teil der Antwort; Zahl = True liefert nur die Ziffern
    Public Function GetOutOfResponse(ByVal Response As String, ByVal Schlüssel As String, ByVal Zahl As Boolean) As String
        ' The first match anywhere in the text counts, headers included; a missing key gives "-1"
        ' for numbers and "" otherwise.
        Dim i As Integer = Response.IndexOf("""" & Schlüssel & """")
        If i < 0 Then Return If(Zahl, "-1", "")
        Dim Wert As String = Response.Substring(Response.IndexOf(":", i) + 1).TrimStart()
        ' For example, key "value" in {"value": 42,"x":1} leaves "42,..." after the colon, which
        ' is cut at the comma to "42".
        Dim Ende As Integer = Wert.IndexOfAny(New Char() {","c, "}"c, vbCr, vbLf})
        If Ende >= 0 Then Wert = Wert.Substring(0, Ende)
        Wert = Wert.Trim().Trim(""""c)
        If Zahl AndAlso Not IsNumeric(Wert) Then Return "-1"
        Return Wert
    End Function

    Private Function SendeAnfrage(ByVal Methode As String, ByVal Pfad As String, ByVal Body As String) As String
        Try
            Dim Inhalt As Byte() = Encoding.UTF8.GetBytes(Body)
            ' Content-Length counts the UTF-8 bytes of the body, not its characters.
            Dim Kopf As String = Methode & " " & Pfad & " HTTP/1.1" & vbCrLf & "Host: " & m_Server & ":" & m_Port & vbCrLf &
                "Authorization: Basic " & m_Auth & vbCrLf & "Accept: application/json" & vbCrLf &
                "Content-Type: application/json" & vbCrLf & "Content-Length: " & Inhalt.Length & vbCrLf & vbCrLf
            Dim Stream As NetworkStream = TCPClient.GetStream()
            Dim Anfrage As Byte() = Encoding.ASCII.GetBytes(Kopf)
            Stream.Write(Anfrage, 0, Anfrage.Length)
            Stream.Write(Inhalt, 0, Inhalt.Length)

            ' Kopf bis zur Leerzeile lesen, dann Content-Length Bytes
            Dim Antwort As New List(Of Byte)
            ' The header is read one byte at a time up to the blank line, so no body bytes are
            ' consumed here.
            Do Until Antwort.Count >= 4 AndAlso Encoding.ASCII.GetString(Antwort.ToArray(), Antwort.Count - 4, 4) = vbCrLf & vbCrLf
                Dim b As Integer = Stream.ReadByte()
                If b < 0 Then Throw New IO.IOException("Verbindung geschlossen")
                Antwort.Add(CByte(b))
            Loop
            Dim Text As String = Encoding.ASCII.GetString(Antwort.ToArray())
            Dim Länge As Integer = 0
            Dim p As Integer = Text.ToLower.IndexOf("content-length:")
            ' Without a Content-Length header, the length stays 0 and no body is read.
            If p >= 0 Then Länge = CInt(Text.Substring(p + 15, Text.IndexOf(vbCr, p) - p - 15).Trim)
            Dim Daten(Länge - 1) As Byte
            Dim Gelesen As Integer = 0
            Do While Gelesen < Länge
                ' Read may return fewer bytes than requested, so the loop continues until the
                ' whole body has arrived.
                Dim n As Integer = Stream.Read(Daten, Gelesen, Länge - Gelesen)
                If n <= 0 Then Throw New IO.IOException("Verbindung geschlossen")
                Gelesen += n
            Loop
            Return Text & Encoding.UTF8.GetString(Daten)
        Catch ex As Exception
            ' Any failure, including the 5000 ms receive timeout, ends here with 999 and an empty
            ' string.
            errorFlag = True
            errorNumber = 999
            Return ""
        End Try
    End Function
End Class
