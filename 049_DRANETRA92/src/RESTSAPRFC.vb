Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Text
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Public Class RESTSAPRFC
    Dim TCPClient As System.Net.Sockets.TcpClient
    Dim Stream As System.IO.Stream

    Dim Host As String
    Dim Port As Integer
    Dim User As String
    Dim PW As String

    Dim firstContact As Boolean = True
    Dim SessionID As String
    Dim SAPClient As Integer = 110
    Dim SOAPTB As String = ""

    Friend FehlerCode As Integer = 0

#Region "Code kopiert"
    Private Function Connect(Host As String, Port As Integer) As Boolean
        Try
            If My.Computer.Network.IsAvailable Then
                If Not TCPClient Is Nothing Then
                    Try
                        Stream.Close()
                        Stream.Dispose()
                        Stream = Nothing
                    Catch
                        Stream = Nothing
                    End Try

                    Try
                        TCPClient.Close()
                        TCPClient.Dispose()
                        TCPClient = Nothing
                    Catch
                        TCPClient = Nothing
                    End Try
                End If
                'hier wird ein TCP-Client benötigt
                TCPClient = New System.Net.Sockets.TcpClient()
                TCPClient.Connect(Host, Port)
                'Über Stream wird der SOAP-Body geschrieben
                Stream = TCPClient.GetStream()
                Stream.WriteTimeout = 2500
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            FehlerCode = 404
            Return False
        End Try
    End Function

#End Region

#Region "get SOAP String"
    Private Function GetSOAP(aktiv As Boolean, maschine As String, werk As String, Datum As String, Uhrzeit As String, WISE_IP As String) As String
        Dim x_aktiv As String = ""
        Dim x_maschine As String = ""
        Dim x_werk As String = ""
        Dim x_datum As String = ""
        Dim x_uhrzeit As String = ""
        Dim x_WISEIP As String = ""

        If aktiv = True Then x_aktiv = "X"
        If maschine.Length < 9 Then x_maschine = maschine
        If werk.Length < 5 Then x_werk = werk
        If Datum.Length < 9 Then x_datum = Datum
        If Uhrzeit.Length < 7 Then x_uhrzeit = Uhrzeit
        If WISE_IP.Length < 21 Then x_WISEIP = WISE_IP

        Dim sSOAP As String = ""
        If SOAPTB.Length < 5 Then

            Try
                'externes SOAP kann man in der SOAP UI lernen zu erstellen und testen
                sSOAP = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:urn=""urn:sap-com:document:sap:rfc:functions"">"
                sSOAP += "<soapenv:Header/>"
                sSOAP += "<soapenv:Body>"
                sSOAP += "<urn:_-LORVOVIO_-080_007_SET_STATUS>"

                sSOAP += "<IF_AKTIV>" & x_aktiv & "</IF_AKTIV>" 'Maschine aktiv
                sSOAP += "<IF_MASCHINE>" & x_maschine & "</IF_MASCHINE>" 'Maschinen ID was hier gesendet werden muss, muss mit der in der SM30 erstellten Maschine übereinstimmen
                sSOAP += "<IF_WERK>" & x_werk & "</IF_WERK>" 'BO1
                sSOAP += "<IF_DATUM>" & x_datum & "</IF_DATUM>" 'Datum schreiben
                sSOAP += "<IF_ZEIT>" & x_uhrzeit & "</IF_ZEIT>" 'Uhrzeit schreiben
                sSOAP += "<IF_VISAM_ID>" & x_WISEIP & "</IF_VISAM_ID>" 'WISE Starter ID - wird später benötigt
                sSOAP += "</urn:_-LORVOVIO_-080_007_SET_STATUS>"
                sSOAP += "</soapenv:Body>"
                sSOAP += "</soapenv:Envelope>"

            Catch
            End Try
        Else
            sSOAP = SOAPTB
        End If
        Return sSOAP
    End Function

#End Region

#Region "BuildRequest"
    Private Function BuildRequestWSDL(User As String, PW As String, aktiv As Boolean, maschine As String, werk As String, Datum As String, Uhrzeit As String, WISE_IP As String) As String
        Dim sSOAP As String = GetSOAP(aktiv, maschine, werk, Datum, Uhrzeit, WISE_IP) 'SOAP aufbauen
        Dim SB As New System.Text.StringBuilder
        Dim Authorization As String = Convert.ToBase64String(Encoding.Default.GetBytes(User & ":" & PW))
        Try

            'Header der RFC muss genau so aussehen (so ist es vom XML gefordert)
            With SB
                .Append("POST " & "/sap/bc/soap/wsdl?services=/LORVOVIO/080_007_SET_STATUS&sap-client=" & SAPClient & " HTTP/1.0" & vbCrLf)
                .Append("Host: " & Host & ":" & Port & vbCrLf)
                .Append("Content-Type: text/xml; charset=utf-8" & vbCrLf)
                .Append("Accept-Encoding: gzip, deflate" & vbCrLf)
                .Append("SOAPAction: ""http: //www.sap.com/_-LORVOVIO_-080_007_SET_STATUS""" & vbCrLf)

                .Append("Authorization: Basic " & Authorization & vbCrLf)

                .Append(vbCrLf)
                .Append(sSOAP)
            End With
        Catch ex As Exception
        End Try

        Return SB.ToString
    End Function

    Private Function BuildRequestRFC(User As String, PW As String, aktiv As Boolean, maschine As String, werk As String, Datum As String, Uhrzeit As String, WISE_IP As String) As String
        Dim sSOAP As String = GetSOAP(aktiv, maschine, werk, Datum, Uhrzeit, WISE_IP) 'SOAP aufbauen
        Dim SB As New System.Text.StringBuilder
        Dim Authorization As String = Convert.ToBase64String(Encoding.Default.GetBytes(User & ":" & PW))
        Try

            'Header der RFC muss genau so aussehen (so ist es vom XML gefordert)
            With SB
                .Append("POST " & "/sap/bc/soap/rfc?services=/LORVOVIO/080_007_SET_STATUS&sap-client=" & SAPClient & " HTTP/1.1" & vbCrLf)
                .Append("Host: " & Host & ":" & Port & vbCrLf)
                .Append("Connection: keep-alive" & vbCrLf)

                .Append("Content-Type: text/xml; charset=utf-8" & vbCrLf)
                .Append("Content-Length: " & System.Text.Encoding.UTF8.GetByteCount(sSOAP) & vbCrLf)
                .Append("Accept-Encoding: identity" & vbCrLf)
                .Append("SOAPAction: ""http: //www.sap.com/_-LORVOVIO_-080_007_SET_STATUS""" & vbCrLf)
                'Das Authorization muss beim erten mal in das Header gesetzt werden
                If firstContact = True Then
                    .Append("Authorization: Basic " & Authorization & vbCrLf)
                    'Nach dem ersten kontakt wird nicht mehr das Authorization, sondern die SessionID gesendet 
                Else
                    .Append(SessionID & vbCrLf)
                End If
                .Append(vbCrLf)
                .Append(sSOAP)
            End With
        Catch ex As Exception
        End Try

        Return SB.ToString
    End Function
#End Region

#Region "SendRequest - GetRespone"
    Private Function ReadHttpResponse() As Byte()
        Dim Buffer(10000) As Byte
        Dim Data As New MemoryStream()
        Dim HeaderEnd As Integer = -1
        Dim BodyLen As Integer = -1
        Do
            Dim ReadLen As Integer = Stream.Read(Buffer, 0, Buffer.Length)
            If ReadLen <= 0 Then Exit Do
            Data.Write(Buffer, 0, ReadLen)
            If HeaderEnd = -1 Then
                Dim Text As String = System.Text.Encoding.ASCII.GetString(Data.ToArray())
                HeaderEnd = Text.IndexOf(vbCrLf & vbCrLf)
                If HeaderEnd <> -1 Then
                    Dim LenMatch As Match = Regex.Match(Text.Substring(0, HeaderEnd), "^Content-Length:\s*(\d+)", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
                    If LenMatch.Success Then BodyLen = CInt(LenMatch.Groups(1).Value)
                End If
            End If
            If HeaderEnd <> -1 Then
                If BodyLen = -1 Then Exit Do
                If Data.Length >= HeaderEnd + 4 + BodyLen Then Exit Do
            End If
        Loop
        Return Data.ToArray()
    End Function

    Private Function SendRequestGetResponse(aktiv As Boolean, maschine As String, werk As String, useRFC As Boolean, Datum As String, Uhrzeit As String, WISE_IP As String) As String
        Dim Request As String = ""
        Request = BuildRequestRFC(User, PW, aktiv, maschine, werk, Datum, Uhrzeit, WISE_IP)
        Dim Response As String = ""
        Try
            'Konvertierung in ByteArray führt zu UTF8
            Dim RequestBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(Request)
            If TCPClient.Connected Then
                Try
                    Stream.Write(RequestBytes, 0, RequestBytes.Length)
                    'Wichtig zum flushen ansonsten kann man keine Antwort bekommen
                    Stream.Flush()
                Catch ex As Exception
                    FehlerCode = 999
                    TCPClient.Close()
                    Return Nothing
                End Try

                'Response wird von der Sap zurückgeparsed nach erfoglreichem senden wird das Ergebinis zurückgegeben
                System.Threading.Thread.Sleep(25)
                Dim ResponseBytes() As Byte = ReadHttpResponse()
                Dim ResponseLen As Integer = ResponseBytes.Length

                'Umwandeln in lesbaren Text
                Response = System.Text.Encoding.UTF8.GetString(ResponseBytes, 0, ResponseLen)
                'Wenn Keep-Alive nicht aus dem WSDL verschwunden ist der Aufruf beim erstenmal auch hier nötig damit die Session dauerhaft bleibt
                'also muss zum Beispiel alle 15 min ein Reconnect stattfinden
                If firstContact = True Then
                    'Das Cookie wir ausgelese und im Header gesetzt zb Set-Cookie: cookiename=cookievalue; path=/ 
                    'Klassische Session ID, dieses muss später beim Aufruf im Header gesetzt werden, und kann dann auch für Keep-Alive verwendet werden, bei klassischen RESTAPI
                    SetCookie(Response)
                    firstContact = False
                End If
                Return Response
            End If
        Catch ex As Exception
        End Try
        Return Response
    End Function
#End Region

#Region "Check Response"
    Private Function CheckResponse(response As String) As Boolean
        Dim retValue As Boolean = False
        Try
            '200 OK                  Die Anfrage wurde erfolgreich ausgeführt
            '202 Accepted            Die Anfrage wurde angenommen, wird aber nur asynchron verarbeitet
            '304 Not Modified        gecachte Seite ist noch gültig
            '400 Bad request         Syntaktisch nicht korrekte Anfrage
            '401 Unauthorized        Die Anfrage erfordert Authentifizierung
            '403 Forbidden           Zugriff auf die Ressource wurde verboten, z. B. durch Schlüsselkonvertierung
            '404 Not Found           Die angeforderte Ressource existiert nicht
            '500 Server error        Interner Serverfehler
            '501 Not Implemented    Funktionalität nicht vorhanden
            '503 Service not avail   Temporär nicht verfügbar (z. B. wegen Überlastung)

            Dim from As String = ""
            Dim until As String = ""
            Dim fromPos As Integer = 0
            Dim untilPos As Integer = 0
            Dim betweenLength As Integer = 0
            from = "HTTP/1.1 200 OK"
            fromPos = response.IndexOf(from)

            If fromPos = -1 Then
                FehlerCode = 400
                Return False
            End If

            from = "<EF_ERROR>"
            until = "</EF_ERROR>"

            fromPos = response.IndexOf(from)
            untilPos = response.IndexOf(until)
            betweenLength = from.Length

            Dim fehlertxt As String = ""
            If fromPos <> -1 And untilPos <> -1 Then fehlertxt = response.Substring(fromPos, (untilPos) + until.Length - fromPos)

            fehlertxt = fehlertxt.Replace(from, " ")
            fehlertxt = fehlertxt.Replace(until, " ")
            fehlertxt = fehlertxt.Trim()
            from = "<EF_MESSAGE>"
            until = "</EF_MESSAGE>"

            fromPos = response.IndexOf(from)
            untilPos = response.IndexOf(until)
            betweenLength = from.Length

            Dim message As String = ""
            If fromPos <> -1 And untilPos <> -1 Then message = response.Substring(fromPos, (untilPos) + until.Length - fromPos)
            message = message.Replace(from, " ")
            message = message.Replace(until, " ")
            'message ist da wo die Worte drin stehen
            'Wenn beides leer ist (Error und Message leer sind) können wir mit True rückmelden alles ok
            message = message.Trim()
            If (message.Trim().Length = 0) And (fehlertxt.Trim().Length = 0) Then
                retValue = True
            End If
        Catch ex As Exception
        End Try
        Return retValue
    End Function
#End Region

#Region "setGlobalVar"
    Public Sub SetGlobalVars(ByVal HostVar As String, ByVal PortVar As Integer, ByVal UserVar As String, ByVal PWVar As String, ByVal SAPMandant As String)
        User = UserVar
        PW = PWVar
        Host = HostVar
        Port = PortVar
        SAPClient = CInt(SAPMandant)
    End Sub
#End Region

#Region "Cookie bauen"
    Private Sub SetCookie(ByVal response As String)
        Dim from As String = "set-cookie:"
        Dim fromPos As Integer = response.IndexOf(from, StringComparison.OrdinalIgnoreCase) + from.Length
        Dim untilPos As Integer = response.IndexOf(";", fromPos)

        SessionID = "Cookie: " & response.Substring(fromPos, untilPos - fromPos)
        fromPos = response.IndexOf(from, untilPos, StringComparison.OrdinalIgnoreCase)
        If fromPos <> -1 Then
            fromPos += from.Length
            untilPos = response.IndexOf(";", fromPos)
            SessionID = SessionID & "; " & response.Substring(fromPos, untilPos - fromPos)
        End If
    End Sub
#End Region

#Region "SendVarsToSAP"
    Public Function SendVarsToSAP(aktiv As Boolean, maschine As String, werk As String, useRFC As Boolean, Datum As String, Uhrzeit As String, WISE_IP As String) As Boolean
        Dim sResponse As String = ""
        Dim bResult As Boolean = False
        Try
            sResponse = SendRequestGetResponse(aktiv, maschine, werk, useRFC, Datum, Uhrzeit, WISE_IP)
            bResult = CheckResponse(sResponse)

        Catch ex As Exception

        End Try
        Return bResult
    End Function
#End Region

#Region "verbindung checken"

    Public Function checkConnectionElseConnect() As Boolean
        Try
            If TCPClient.Connected = True Then
                Return True
            Else
                firstContact = True
                If Not Connect(Host, Port) Then
                    Return False
                End If
                Return True
            End If
        Catch ex As Exception
            firstContact = True
            If Not Connect(Host, Port) Then
                Return False
            End If
            Return True
        End Try
    End Function
#End Region
End Class
