' Acts as a host channel driver that talks to an MQTT broker over a plain TcpClient and serves one
' job per DRANETRA_Auftrag call, after DRANETRA_INIT has stored the channel settings and the INI
' options. Each job copies the host's words into MyArray and runs GoforGold, which on the first
' job or after a lost connection calls connectToBroker; that method sends CONNECT and re-enters
' GoforGold so the same job is still served. A job either turns the value words from MyArray(30)
' into text and publishes it to the job's topic, or subscribes to that topic once, drains the
' socket through Refresh and getMessages, and converts the latest stored text for the topic back
' into MyArray. Received payloads are split by topic in messageHandling and kept in
' messageStorageList, which stays index-aligned with TopicList, both holding a sentinel at index
' 0. QoS 1 and 2 publishes are tracked in QoSContainer until acknowledged or resent, and results
' and errors go back to the host through the HostCallBack object.
Imports System.Text

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Callback object to the host; connectToBroker, Publish, Refresh and the error paths call it
    ''' without a Nothing check, so HostCallBack must be assigned before the first job runs.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status 'Hostcallback
    ''' <summary>
    ''' Working copy of the current job's words; the value starts at index 30 (index 31 too for
    ''' 32-bit types, more words for text), is read when publishing and overwritten when reading,
    ''' and the whole array goes back to the host through DRANETRA_AuftragFertig.
    ''' </summary>
    Private MyArray(300) As Int16
    Private incoming(300) As Int16
    Private m_AuftragNR As Int16
    Private m_KanalNR As Int16
    ''' <summary>
    ''' False makes the next GoforGold call reset everything and reconnect; connectToBroker sets it
    ''' after sending CONNECT, and each failed Connected check or exception in GoforGold's connected
    ''' branch clears it again.
    ''' </summary>
    Public initDone As Boolean = False 'initialization already done
    ''' <summary>
    ''' Number of extra connect attempts connectToBroker makes, taken from iVKKInit(4) plus one in
    ''' DRANETRA_INIT.
    ''' </summary>
    Private Fehlertoleranz As Int16
    Private Ergebnis As String
    ''' <summary>
    ''' Progress marker set before risky steps so GoforGold's general error handler can report where
    ''' it stopped, as error code 9000 plus this value; helpers such as checkQoSContainer,
    ''' messageHandling and Subscribe overwrite it with their own markers.
    ''' </summary>
    Private Zeile As Int16
    Private Counter As Integer = 0
    Private gsServerName, gsTopicName, gsGlobalName As String

    Const Version As String = "v1.2.0 MQTT"

    'OWN variables
    Private RefreshList As New List(Of Byte)

    'MQTT variables
    Private ClientMQTT As New System.Net.Sockets.TcpClient
    Private mqttStream As System.Net.Sockets.NetworkStream
    Private useSSLStream As Boolean = False
    ''' <summary>
    ''' Set by getMessages when a CONNACK carries a refusal code; it keeps connectToBroker from
    ''' connecting until resetAllVars clears it.
    ''' </summary>
    Private connackError As Boolean = False
    Private connackErrorMsg As String = ""
    Private allTopics As New List(Of String)
    Private selectedListitem As String = ""
    ''' <summary>
    ''' Packet identifier for the next QoS 1 or 2 publish; CPublish sends it as the low byte with a
    ''' zero high byte and wraps it from 250 back to 1.
    ''' </summary>
    Private MessagesSend As Integer = 1
    ''' <summary>
    ''' Subscribed topics; index 0 holds a sentinel, and a topic's index is also its slot in
    ''' messageStorageList and one less than the packet identifier it was subscribed with.
    ''' </summary>
    Private TopicList As New List(Of String)
    Private lastCommand As String
    ''' <summary>
    ''' Time of the last PINGREQ sent, not of a response; GoforGold sends a new one once a minute
    ''' has passed since it.
    ''' </summary>
    Private lastPingResp As DateTime
    ''' <summary>
    ''' When True a published real uses a comma as decimal separator, otherwise a point; set from
    ''' the PunktToKomma key in readIni.
    ''' </summary>
    Private PointToKomma As Boolean = False

    'Will message Informations
    Private willFlag As Boolean = False
    Private willTopic As String = Nothing
    Private willMessage As String = Nothing
    Private willRetained As Boolean = False
    Private willQoS As Integer = 0

    ''' <summary>
    ''' Latest payload text per subscribed topic, kept parallel to TopicList; Subscribe adds "no
    ''' message" as the placeholder until a publish for that topic arrives.
    ''' </summary>
    Private messageStorageList As New List(Of String)

    Private asyncReadBuffer(4096) As Byte
    Public BeendenFlag As Boolean = False
    ''' <summary>
    ''' Outgoing QoS 1 and 2 publishes waiting for acknowledgement; getMessages updates their state
    ''' and checkQoSContainer removes or resends them.
    ''' </summary>
    Private QoSContainer As New List(Of QoSMessage)()
    ''' <summary>
    ''' Milliseconds after which an unacknowledged QoS publish is resent; the ReSendMsgTime key can
    ''' change it.
    ''' </summary>
    Private ResendQoSMessageAfter As Integer = 1500
    ''' <summary>
    ''' Holds the start of a packet that did not fit into the last read so getMessages can put it in
    ''' front of the next data; a zero in its first or second byte means nothing is held.
    ''' </summary>
    Private ByteBufferNextRead(10) As Byte

    'connect params
    Private clientID As String = "skjdahfasdgfkjhsdfj"
    Private username As String = Nothing
    Private password As String = Nothing

    ''' <summary>
    ''' One outgoing QoS 1 or 2 publish; ID is the packet identifier as text and
    ''' lastCommandFromServer moves from "none" to "puback", "pubrec" or "pubcomp" as
    ''' acknowledgements arrive.
    ''' </summary>
    Private Structure QoSMessage

        Public ID As String
        Public msg As String
        Public topic As String
        Public QoSLevel As Integer
        Public lastCommandFromServer As String
        Public timeStamp As DateTime
        Public retain As Boolean

        Public Sub setQoSMsg(ByVal MsgID As String, ByVal Message As String, ByVal topicMsg As String, ByVal QoS As Integer, ByVal retainMsg As Boolean, ByVal lastServerAnswer As String)
            ID = MsgID
            msg = Message
            QoSLevel = QoS
            topic = topicMsg
            lastCommandFromServer = lastServerAnswer
            ' The send time stamped here is what checkQoSContainer compares with
            ' ResendQoSMessageAfter.
            timeStamp = DateTime.Now
            retain = retainMsg
        End Sub

    End Structure

    ''' <summary>
    ''' Input for CConnect: a Nothing user name or password leaves the matching connect flag clear
    ''' and omits that field, and will fields are only written when WillFlagInt is set.
    ''' </summary>
    Private Structure ConnectParam

        Public clientIdInt As String
        Public UserNameInt As String
        Public PWInt As String

        Public WillRetainInt As Boolean

        Public WillQoSInt As Integer
        Public WillFlagInt As Boolean

        Public WillTopicInt As String
        Public WillMessageInt As String
        Public cleanSessionInt As Boolean
        Public keepAliveInt As Integer

        Public Sub setParamAll(ByVal clientid As String,
                               ByVal UserName As String,
                               ByVal PW As String,
                               ByVal willRetain As Boolean,
                               ByVal willQoS As Integer,
                               ByVal willFlag As Boolean,
                               ByVal willTopic As String,
                               ByVal willMessage As String,
                               ByVal cleanSession As Boolean,
                               ByVal keepAlive As Integer)
            clientIdInt = clientid
            UserNameInt = UserName
            PWInt = PW
            WillRetainInt = willRetain
            WillQoSInt = willQoS
            WillFlagInt = willFlag
            WillTopicInt = willTopic
            WillMessageInt = willMessage
            cleanSessionInt = cleanSession
            keepAliveInt = keepAlive
        End Sub

        ''' <summary>
        ''' Fills only the client identifier and defaults: no credentials, no will, clean session
        ''' and a keep-alive of 120 seconds.
        ''' </summary>
        Public Sub setParamNeeded(ByVal clientid As String)
            clientIdInt = clientid
            UserNameInt = Nothing
            PWInt = Nothing
            WillRetainInt = False
            WillQoSInt = 0
            WillFlagInt = False
            WillTopicInt = Nothing
            WillMessageInt = Nothing
            cleanSessionInt = True
            keepAliveInt = 120
        End Sub

    End Structure


    ''' <summary>
    ''' The host's status object; see m_DRANETRA_Status for why it must be assigned before any job.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = DRANETRA_Type.Version
        End Get
    End Property
    ''' <summary>
    ''' The job currently being served; DRANETRA_Auftrag overwrites its fields on each call and
    ''' GoforGold and its helpers read them.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' ServerName is the broker as host or host:port, TopicName carries the MQTT client identifier
    ''' with optional credentials, GlobalName is the MQTT topic, Datenbereich selects QoS and
    ''' retain, and Auftragstyp together with the value word selects publish or read.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim VarTyp As Int16
        Dim AuffrischModus As Int16
        Dim Datenbereich As Int16
        Dim Station As Int16
        Dim VarZeit As Int16
        Dim ServerName, TopicName, GlobalName As String
        Dim Auftragstyp As Int16
    End Structure

    Public Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure

    Public Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Integer
        Dim Status As Integer
    End Structure

    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean

    Public FehlerStation(256) As FehlerStationType
    Public Verbindung(255) As VerbindungType

    ''' <summary>
    ''' Called once before any job: records the channel, debug flag and retry count and loads the
    ''' INI settings; the MQTT connection itself is only opened by the first job, because initDone
    ''' is still False then.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        ' Sentinels at index 0 keep TopicList and messageStorageList aligned; resetAllVars clears
        ' both and adds them again on the first job.
        TopicList.Add("<----!---->")
        messageStorageList.Add("<----!---->")

        m_KanalNR = KanalNR

        ' Bit 0 of word 19 switches on debug messages through DRANETRA_Fehler during
        ' initialization.
        If (iVKKInit(19) And 1) <> 0 Then
            DebugMode = True
        End If

        iVKKInit(9) = 0 'Status auf - beträchtlich - setzen (kein Refresh)
        IsRunning = False
        BinNochDran = False
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        End If

        ' For example iVKKInit(4) = 2 gives Fehlertoleranz 3, so connectToBroker tries four times
        ' in all with 100 ms pauses between tries.
        Fehlertoleranz = iVKKInit(4) + 1
        lastPingResp = DateTime.Now
        Try
            ' A missing or unreadable INI file leaves the defaults in place.
            readIni()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        'Die eigentliche Arbeit an einem Auftrag wird hier erledigt.
        'Wird von anderswo "aufgerufen", sobald vom Übergeordneten Rahmen
        'ein Auftrag angefordert wird!  Daten sind aufbereitet.
        'Der Treiber hat soviel Zeit zur Bearbeitung wie er will,
        'darf aber nicht wesentlich über 500 msec hinausgehen, da sonst das Laufzeitsystem "merkt", dass der Server "lahmliegt".
        'Typische Repetierat für den Treiber/Server ist die "Idle-Fähigkeit" von MOMOS V2 DDE!!!
        'DRANETRA_Auftrag() wird "nur aufgerufen", wenn eine Kommunikation mit diesem Server vonnöten ist!!!


        m_AuftragNR = AuftragNR

        ' Word layout taken from the host: index 1 job type, 13 and 14 GR and PV, 15 variable
        ' type, 23 data area (QoS and retain), 24 offset, 25 count of value words, 26 refresh
        ' mode; the value words start at 30.
        gAuftrag.Station = 0

        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.AuffrischModus = iVKKDat(26)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        ' The whole array is copied so MyArray keeps the host's layout when it is handed back;
        ' MyArray has 301 slots, index 0 to 300.
        For Index As Int16 = 0 To UBound(iVKKDat)
            MyArray(Index) = iVKKDat(Index)
        Next

        ' Unlike INIT, the debug flag is recomputed on each job from bit 0 of word 29, so it can
        ' be switched per job.
        If (iVKKDat(29) And 1) <> 0 Then DebugMode = True Else DebugMode = False

        ' The job is served synchronously; results and errors reach the host only through the
        ' callback object while this call runs.
        GoforGold()
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Sends DISCONNECT while the socket still reports connected, then closes the client; any
    ''' exception is dropped so shutdown never raises to the host.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        'Beendet die Verarbeitung des Servers!
        Try
            BeendenFlag = True

            Disconnect(ClientMQTT, mqttStream)
            ClientMQTT.Close()

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub



    ''' <summary>
    ''' Reads optional settings from DRANETRA_89.INI; each key may appear anywhere in the text, and
    ''' its value runs from just after the key to the next CRLF, trimmed.
    ''' </summary>
    Private Sub readIni()

        Dim sWillTopic As String = ""
        Dim sWillMsg As String = ""
        Dim iWillQoS As Integer = 0
        Dim bPointToKomma As Boolean = False

        Dim keyword As String = ""
        Try
            Dim strEXEFile As String = ""
            Dim strLogFile As String = ""
            'Steht gleich im gleichen verzeichnis, wie die VM89.exe
            strEXEFile = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName
            ' Folder of the executing assembly's first module, with a trailing backslash added
            ' when missing.
            strLogFile = System.IO.Path.GetDirectoryName(strEXEFile)
            If Not strLogFile.EndsWith("\") Then strLogFile &= "\"

            ' A missing file throws here and the outer Catch keeps every default.
            Dim sr As New System.IO.StreamReader(strLogFile & "DRANETRA_89.INI")
            Dim inhalt As String = sr.ReadToEnd()
            sr.Close()

            Dim keywordStartPos As Int32 = 0
            Dim keywordEndPos As Int32 = 0
            Dim keywordLength As Int32 = 0

            'willtopic holen
            Try
                keyword = "willTopic:"
                ' The start is computed before the presence check but only used when IndexOf finds
                ' the key; a key on the last line without a CRLF gives an end of -1, a negative
                ' length and an exception, so that value keeps its default.
                keywordStartPos = inhalt.IndexOf(keyword) + keyword.Length

                If inhalt.IndexOf(keyword) > -1 Then
                    keywordEndPos = inhalt.IndexOf(vbCrLf, keywordStartPos)
                    keywordLength = keywordEndPos - keywordStartPos
                    sWillTopic = inhalt.Substring(keywordStartPos, keywordLength).Trim

                End If
            Catch
            End Try

            'Willmessage holen
            Try
                keyword = "willMsg:"
                keywordStartPos = inhalt.IndexOf(keyword) + keyword.Length

                If inhalt.IndexOf(keyword) > -1 Then
                    keywordEndPos = inhalt.IndexOf(vbCrLf, keywordStartPos)
                    keywordLength = keywordEndPos - keywordStartPos
                    sWillMsg = inhalt.Substring(keywordStartPos, keywordLength).Trim
                End If
            Catch
            End Try

            'willQoS holen
            Try
                keyword = "willQoS:"
                keywordStartPos = inhalt.IndexOf(keyword) + keyword.Length

                If inhalt.IndexOf(keyword) > -1 Then
                    keywordEndPos = inhalt.IndexOf(vbCrLf, keywordStartPos)
                    keywordLength = keywordEndPos - keywordStartPos
                    ' Implicit string-to-integer conversion; non-numeric text throws and willQoS
                    ' stays 0.
                    iWillQoS = inhalt.Substring(keywordStartPos, keywordLength)
                End If
            Catch
            End Try

            Try
                keyword = "PunktToKomma:"
                keywordStartPos = inhalt.IndexOf(keyword) + keyword.Length

                If inhalt.IndexOf(keyword) > -1 Then
                    keywordEndPos = inhalt.IndexOf(vbCrLf, keywordStartPos)
                    keywordLength = keywordEndPos - keywordStartPos
                    ' Any integer other than 0, such as "PunktToKomma: 1", turns on the comma
                    ' separator; non-numeric text falls to the Catch and keeps it off.
                    Select Case CInt(inhalt.Substring(keywordStartPos, keywordLength).Trim)
                        Case 0
                            bPointToKomma = False
                        Case Else
                            bPointToKomma = True
                    End Select

                End If
            Catch ex As Exception
                bPointToKomma = False
            End Try

            Try
                keyword = "ReSendMsgTime:"
                keywordStartPos = inhalt.IndexOf(keyword) + keyword.Length

                If inhalt.IndexOf(keyword) > -1 Then
                    keywordEndPos = inhalt.IndexOf(vbCrLf, keywordStartPos)
                    keywordLength = keywordEndPos - keywordStartPos
                    ' For example "ReSendMsgTime: 3000" followed by CRLF gives a resend delay of
                    ' 3000 ms; unparsable text restores 1500.
                    ResendQoSMessageAfter = CInt(inhalt.Substring(keywordStartPos, keywordLength).Trim)
                End If

            Catch ex As Exception
                ResendQoSMessageAfter = 1500
            End Try

            ' The will is only armed when both topic and message are non-empty; it is never
            ' retained and takes the configured QoS.
            If sWillTopic.Length > 0 And sWillMsg.Length > 0 Then
                willFlag = True
                willTopic = sWillTopic
                willMessage = sWillMsg
                willRetained = False
                willQoS = iWillQoS
            End If

            If bPointToKomma Then PointToKomma = True Else PointToKomma = False
            Exit Sub

        Catch ex As Exception
            'Datei nicht vorhanden => default server values are vaild

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' XORs every UTF-16 code of s with 129; because XOR with the same key undoes itself, the same
    ''' call both encodes and decodes. For example "A" (65) becomes character 192, and 192 gives
    ''' back 65. Returns Nothing when s is Nothing, because s.Length then throws into the Catch.
    ''' </summary>
    Public Function XOREncryptDecrypt(s As String) As String

        Try
            Dim _xorKey As Integer = 129
            Dim c As Char
            Dim builder = New System.Text.StringBuilder(s)
            Dim result As New System.Text.StringBuilder(s.Length)
            For n As Integer = 0 To s.Length - 1
                c = builder(n)
                c = ChrW(AscW(c) Xor _xorKey)
                result.Append(c)
            Next
            Return result.ToString
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Opens the TCP connection to the broker named in gAuftrag.ServerName and, on success, sends
    ''' CONNECT and re-enters GoforGold so the current job is served within this same call.
    ''' </summary>
    Private Sub connectToBroker()
        Dim s As String = gAuftrag.ServerName
        Dim i As Integer
        Dim iPort As Integer
        Dim iPortLength As Integer

        s = s.Trim
        iPort = 1883
        ' Only a colon after the first character counts; "broker:8883" gives host "broker" and
        ' port 8883, a name without a colon uses 1883, and a non-numeric port throws out of this
        ' method to GoforGold's handler.
        If s.IndexOf(":") > 0 Then
            iPortLength = s.IndexOf(":") + 1
            iPort = s.Substring(iPortLength)
            s = s.Remove(iPortLength - 1, s.Length - iPortLength + 1)
            s = s.Trim
        End If

        ' Each failed attempt closes the client and retries after 100 ms until Fehlertoleranz
        ' retries are used up; the method then gives up without touching initDone, which GoforGold
        ' afterwards sets True.
        Do While Not connackError
            Try
                ' A new TcpClient is created on each try because Close disposes the previous one.
                ClientMQTT = New System.Net.Sockets.TcpClient
                If Not ClientMQTT.Client.Connected Then
                    ClientMQTT.Connect(s, iPort)
                    If initDone = False Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & s, 0, MyArray)
                    End If
                End If
            Catch
                ClientMQTT.Close()
                If (i < Fehlertoleranz) Then
                    i += 1
                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ")" & " retry: " & i.ToString, 0, MyArray)
                    Sleep(100)
                    Continue Do
                Else
                    i = 0
                    IsRunning = False
                    Ergebnis = ""
                    ' After the last retry IsRunning is cleared and the failure is reported, with
                    ' code 1000, only in debug mode.
                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Can not connect to " & s, 1000, MyArray)
                    Exit Sub
                End If
            End Try
            Exit Do
        Loop

        If Not connackError Then
            ' returnByte receives the CONNECT packet and then the broker's reply from connect; its
            ' size here limits neither.
            Dim returnByte(220) As Byte

            If Not initDone Then
                Zeile = 7
                If ClientMQTT.Client.Connected Then
                    Select Case iPort
                        Case 1883

                            mqttStream = ClientMQTT.GetStream


                        Case Else
                            mqttStream = ClientMQTT.GetStream
                    End Select
                End If
                Zeile = 8
                ' TopicName holds the client identifier, optionally followed by Chr(255), a user
                ' name, Chr(255) and the XOR-encoded password; fewer than three parts leave the
                ' credential fields as they were.
                Dim MQTTClientID As String = gAuftrag.TopicName

                Try
                    If InStr(1, MQTTClientID, Chr(255)) > 0 Then

                        Dim tempArray = Split(MQTTClientID, Chr(255))
                        If tempArray.Length > 2 Then
                            MQTTClientID = tempArray(0)
                            username = tempArray(1)
                            password = XOREncryptDecrypt(tempArray(2))
                        End If
                    End If

                    ' Empty credentials become Nothing so CConnect omits them; when username is
                    ' already Nothing its Length throws and the Catch assigns only clientID.
                    If username.Length < 1 Then username = Nothing
                    If password.Length < 1 Then password = Nothing
                    clientID = MQTTClientID
                Catch
                    clientID = MQTTClientID
                End Try

                Dim connectParameter As ConnectParam = Nothing

                ' CONNECT uses no will, a clean session and a keep-alive of 120 seconds, which the
                ' once-a-minute PINGREQ in GoforGold stays inside.
                connectParameter.setParamAll(clientID, username, password,
                                             False,
                                             0,
                                             False, Nothing, Nothing,
                                             True,
                                             120)

                ' connect writes CONNECT, waits 50 ms and passes the reply to getMessages, which
                ' sets connackError and its text on a refusal.
                connect(connectParameter, returnByte, ClientMQTT)
                Zeile = 10
                initDone = True

                ' The nested call sees initDone True and serves the job; when it returns, this
                ' method and the outer GoforGold unwind without serving the job again.
                Call GoforGold()

            End If
        Else
            ' Reports the refusal text stored by getMessages with code 1, only in debug mode.
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, connackErrorMsg, 1, MyArray)
        End If

        Zeile = 6

    End Sub

    ''' <summary>
    ''' Sends one ICMP echo request through a raw socket and returns True only if a reply of at
    ''' least 24 bytes arrives within the timeout and its bytes 12 to 15, read as a dotted address,
    ''' equal ipAddr.
    ''' </summary>
    Private Function PingStation(ByVal ipAddr As String) As Boolean
        Dim len, count As Integer
        Dim AL As ArrayList
        Dim Endpoint As System.Net.IPEndPoint
        Dim socket As System.Net.Sockets.Socket

        'Standardwert für Windows Plattformen
        Dim TimeOut As Integer = 100000

        ' Socket.Select takes microseconds, so this waits 500 ms on Windows CE and 200 ms
        ' elsewhere; the initial 100000 is replaced in both branches.
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            ' Aktuell unterstützte CE Geräte benötigten unbedingt längere Timeout-Zeiten, um zu funktionieren
            TimeOut = 500000
        Else
            Const FASTNET As Integer = 200000
            TimeOut = FASTNET
            ' Aktuell unterstützte Windows (95 bis Vista) benötigten unbedingt kürzere Timeout-Zeiten, um nicht zu lange auf
            ' Nicht-Erreichbarkeit zu warten. Windows XP hatte einen Defaultwert von 100000 und das Programm wäre unter Windows XP kaum lauffähig
            ' gewesen. (geändert, um das obere Performanceproblem zu beheben, weil die Geräte mit Windows 2000 sonst nicht erreichbar sind)
        End If

        Dim Buffer() As Byte
        Dim EchoBuffer(240) As Byte

        Const PING_LENGTH As Integer = 16
        ' Hier einfacher Non-Broadcast Typ-8 Code Ping Request

        Dim PingPacket() As Byte = {8, 0, &HF7, &HFF, 0, 0, 0, 0, 0, 0, 0, 0 _
                                    , 0, 0, 0, 0}

        Buffer = PingPacket

        Try
            AL = New ArrayList
            Endpoint = New System.Net.IPEndPoint(System.Net.IPAddress.Parse(ipAddr), 7)
            ' Non-Broadcast Ping an Rechner ipaddr
            socket = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Raw, System.Net.Sockets.ProtocolType.Icmp)
            ' Setzen der Optionen
            AL.Add(socket)
            ' kreieren des Winsock API Aufrufes zum Senden des Pakets
            count = socket.SendTo(Buffer, Buffer.GetLength(0), Net.Sockets.SocketFlags.None, Endpoint)
            ' Select für Timeout
            Net.Sockets.Socket.Select(AL, Nothing, Nothing, TimeOut)

            ' Select removes sockets that are not readable from the list, so an empty list means
            ' no reply arrived within the timeout.
            If AL.Count > 0 Then
                ' Socket holen
                len = socket.Receive(EchoBuffer, 240, Net.Sockets.SocketFlags.None)
                ' Socket wieder löschen
                socket = Nothing
                ' A raw receive includes the IPv4 header, so bytes 12 to 15 are the sender's
                ' address; shorter replies, another sender or any non-socket exception fall
                ' through to End Function, which returns the default False.
                If len >= PING_LENGTH + 8 Then
                    ' IP zum Vergleich generieren
                    Dim terminalIP As String
                    terminalIP = EchoBuffer(12).ToString & "." & EchoBuffer(13).ToString & "." & EchoBuffer(14).ToString & "." & EchoBuffer(15).ToString
                    ' Aus dem Empfangspuffer können einige
                    ' Informationen gefischt werden
                    ' Offset 12..15 gleiche IP-Adresse
                    If terminalIP = ipAddr Then
                        ' Wenn die IP.Adressen übereinstimmen => OK
                        Return True
                    End If
                End If
            Else
                socket = Nothing
                Return False
            End If
        Catch e As System.Net.Sockets.SocketException
            Return False
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Returns the client to its state before the first job: clears topics, stored messages, the
    ''' publish counter and connackError, re-adds the index-0 sentinels and closes stream and
    ''' socket; an exception ends the reset at that step, so closing a stream that was never opened
    ''' also skips closing the client.
    ''' </summary>
    Private Sub resetAllVars()
        Try
            RefreshList.Clear()
            allTopics.Clear()
            selectedListitem = ""
            MessagesSend = 1
            TopicList.Clear()
            messageStorageList.Clear()
            TopicList.Add("<----!---->")
            messageStorageList.Add("<----!---->")

            initDone = False
            connackError = False

            useSSLStream = False
            mqttStream.Close()
            ClientMQTT.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Socket.Connected only reflects the last socket operation, so a zero-byte non-blocking send
    ''' refreshes it before GoforGold checks it; errors are ignored and the previous blocking mode
    ''' is restored.
    ''' </summary>
    Private Sub updateConnectStatus()
        Dim alwaysBlocking As Boolean = ClientMQTT.Client.Blocking
        Try
            Dim keepaliveByte(1) As Byte
            ClientMQTT.Client.Blocking = False
            ClientMQTT.Client.Send(keepaliveByte, 0, System.Net.Sockets.SocketFlags.None)
        Catch ex As Exception
        End Try
        ClientMQTT.Client.Blocking = alwaysBlocking

    End Sub

    ''' <summary>
    ''' Serves one job: reconnects when initDone is False, otherwise publishes the value words or
    ''' subscribes and reads, then reports through DRANETRA_AuftragFertig; an unexpected error is
    ''' reported as 9000 plus Zeile in debug mode, and Finally clears IsRunning and Ergebnis on
    ''' every exit.
    ''' </summary>
    Public Sub GoforGold()
        Dim newMessage As Boolean
        Dim cl As Boolean = True
        Try
            ' cl is True, so the second case is the connected state.
            Select Case initDone
                Case False
' Also the target of each GoTo in the connected branch, so a lost connection is rebuilt within the
' same job.
reconnectBroker:
                    resetAllVars()
                    connectToBroker()
                Case cl
                    Try
                        updateConnectStatus()
                    Catch
                    End Try

                    Dim returnByte(220) As Byte
                    Zeile = 11
                    If initDone Then
                        Dim incResult As Integer = 1
                        Dim Topic As String = gAuftrag.GlobalName
                        Dim Typ As Integer = gAuftrag.Auftragstyp
                        Dim Datenbereich As Integer = gAuftrag.Datenbereich
                        Dim retain As Boolean = False
                        'Datenbereiche
                        'RETAIN
                        ' mit/1
                        ' wie - ohne retain
                        '2=TRACE - retain
                        ' mit/1
                        ' wie - ohne retain  0: AUFBEREITET-wie 1: AUFBEREITET-mit 2:  ROHDATEN-wie 3:  ROHDATEN-mit
                        'BIT 9:  0:  AUFBEREITET-wie
                        '1:  AUFBEREITET-mit
                        '2:  ROHDATEN-wie
                        '3:  ROHDATEN-mit
                        Select Case Datenbereich
                            ' The data area selects QoS and retain: 0, 1, 2 give QoS 0, 1, 2 with
                            ' retain, 3, 4, 5 give QoS 0, 1, 2 without retain, anything else QoS 0
                            ' with retain; for example 4 publishes or subscribes with QoS 1 and no
                            ' retain.
                            Case 0
                                Datenbereich = 0
                                retain = True
                            Case 1
                                Datenbereich = 1
                                retain = True
                            Case 2
                                Datenbereich = 2
                                retain = True
                            Case 3
                                Datenbereich = 0
                                retain = False
                            Case 4
                                Datenbereich = 1
                                retain = False
                            Case 5
                                Datenbereich = 2
                                retain = False
                            Case Else
                                Datenbereich = 0
                                retain = True
                        End Select

                        'Auftragstyp
                        '0 = lesen               0; lesen autom. Anmeldung  1; lesen manuell Anmeldung  2; lesen manuelle Anmeldung  14; lesen manuelle Anmeldung

                        '1 = schreiben           127; schreiben (Antwort?)
                        'vom MOMOS werden nur folgende Typen übergeben:
                        'CONST MOMOSBITC_READ  = 0
                        'CONST MOMOSBITC_WRITE = 1
                        Select Case Typ
                            ' Type 2 always reads and type 3 always publishes; any other type
                            ' publishes when the first value word is non-zero and reads when it is
                            ' zero, so a type 1 job with MyArray(30) = 5 publishes "5", while the
                            ' value 0 makes the same job read instead.
                            Case 2
                                incResult = 1
                            Case 3
                                incResult = 0
                            Case Else
                                incResult = 1
                                If MyArray(30) = 0 Then
                                    incResult = 1
                                Else
                                    incResult = 0
                                End If
                        End Select

                        Select Case incResult
                            Case 0
                                Try 'to publish
                                    Dim byteVar(2) As Byte
                                    Dim byteResult As String = ""
                                    Dim result As New System.Text.StringBuilder
                                    Zeile = 12

                                    Try
                                        Select Case gAuftrag.VarTyp
                                            ' MyArray holds Int16 values, so the text is the
                                            ' signed value, for example -1 for a word of all ones.
                                            Case 0, 3 'int,word (0 - 65355)
                                                Dim tempInt As Integer = MyArray(30)
                                                If tempInt > 32767 Then
                                                    tempInt = -(tempInt - 32767)
                                                End If
                                                result.Append(tempInt.ToString)
                                            Case 1 'bool
                                                If MyArray(30) = 0 Then
                                                    result.Append("0")
                                                Else
                                                    result.Append("1")
                                                End If
                                            Case 2 'byte
                                                result.Append(CStr(MyArray(30)))
                                            Case 4 'dint
                                                Dim lowerWord As Int16 = MyArray(30)
                                                Dim upperWord As Int16 = MyArray(31)
                                                Dim twoBytes(4) As Byte
                                                I2B(lowerWord, twoBytes(0), twoBytes(1))
                                                I2B(upperWord, twoBytes(2), twoBytes(3))
                                                ' The lower word comes first, little-endian:
                                                ' MyArray(30) = 1 and MyArray(31) = 1 give bytes 01
                                                ' 00 01 00 and the text "65537".
                                                Dim tempLong As Integer = (BitConverter.ToInt32(twoBytes, 0))
                                                result.Append(tempLong)
                                            Case 5 'real
                                                Dim lowerWord As Int16 = MyArray(30)
                                                Dim upperWord As Int16 = MyArray(31)
                                                Dim tempByte1(2), tempByte2(2), outBytes(4) As Byte
                                                tempByte1 = BitConverter.GetBytes(lowerWord)
                                                tempByte2 = BitConverter.GetBytes(upperWord)
                                                tempByte1.CopyTo(outBytes, 0)
                                                tempByte2.CopyTo(outBytes, 2)
                                                ' Same word order as dint, reinterpreted as a 32-bit
                                                ' float; for example words 0 and 16256 (&H3F80) give
                                                ' 1.
                                                Dim tempSingle As Single = (BitConverter.ToSingle(outBytes, 0))

                                                Dim tempS As String = tempSingle.ToString
                                                ' Single.ToString follows the current culture, so
                                                ' the separator is forced to a point, or to a comma
                                                ' when PointToKomma is set.
                                                If Not PointToKomma Then
                                                    If tempS.IndexOf(",") > -1 Then
                                                        tempS = tempS.Replace(",", ".")
                                                    End If
                                                Else
                                                    If tempS.IndexOf(".") > -1 Then
                                                        tempS = tempS.Replace(".", ",")
                                                    End If
                                                End If
                                                result.Append(tempS)

                                            ' Each word carries two characters, high byte first: a
                                            ' word of &H4142 yields "AB"; gAuftrag.Anzahl words
                                            ' are read, and trailing spaces vanish in the later
                                            ' Trim.
                                            Case 6, 8 'char[n], string[n]
                                                Dim i As Integer
                                                For i = 0 To CInt(gAuftrag.Anzahl) - 1
                                                    If MyArray(30).ToString.Length > 0 Then
                                                        byteVar = BitConverter.GetBytes(MyArray(30 + i))
                                                        result.Append(Chr(byteVar(1)))
                                                        result.Append(Chr(byteVar(0)))
                                                    Else
                                                        Counter += 1
                                                        Exit Sub
                                                    End If
                                                Next
                                            Case 7
                                                ' Unsigned 16-bit view of the word: -1 becomes 65535
                                                ' and -32768 becomes 32768.
                                                Dim tempInt As Integer = MyArray(30)
                                                If tempInt < 0 Then

                                                    tempInt = 65535 + tempInt + 1
                                                End If


                                                result.Append(tempInt)
                                            Case Else 'all others (int8, uint8, ...)
                                                ' Other types concatenate the decimal text of
                                                ' gAuftrag.Anzahl words with no separator, so words
                                                ' 1 and 23 give "123".
                                                For i As Integer = 0 To CInt(gAuftrag.Anzahl) - 1
                                                    result.Append(MyArray(30 + i))
                                                Next

                                        End Select

                                    Catch
                                    End Try

                                    byteResult = result.ToString
                                    ' An empty result after trimming skips both the publish and
                                    ' the completion report, and the job just ends.
                                    byteResult = byteResult.Trim

                                    If byteResult.Length > 0 Then
                                        ' The value is also stored locally under the topic, if it
                                        ' is subscribed, so a later read job on the same topic
                                        ' sees it without waiting for the broker.
                                        messageHandling(2, Topic, byteResult)

                                        Try
                                            If ClientMQTT.Client.Connected Then

                                                ' The mapped data area is passed as QoS.
                                                Publish(Topic, byteResult, retain, Datenbereich)

                                                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "write: " & Topic & "= " & byteResult & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 0, MyArray)
                                                ' Completion is reported only after Publish returned
                                                ' while the socket reported connected.
                                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Else
                                                ' Error codes here follow one rule: 111, 121 and 131
                                                ' mean the socket was not connected and lead to an
                                                ' immediate reconnect; 110, 112, 120 and 130 mean an
                                                ' exception, which ends the job without a completion
                                                ' report.
                                                initDone = False
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - reconnecting to broker: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 111, MyArray)
                                                GoTo reconnectBroker
                                            End If
                                        Catch ex As Exception
                                            ' initDone stays False, so the next job reconnects
                                            ' first.
                                            initDone = False
                                            Counter += 1
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - reconnecting to broker: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 110, MyArray)
                                            Exit Sub
                                        End Try
                                    End If
                                    Zeile = 13
                                Catch ex As Exception
                                    initDone = False
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - publish: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 112, MyArray)
                                    Counter += 1
                                    Exit Sub
                                End Try


                                ' The write path ends here without reading the socket, so incoming
                                ' packets and QoS resends wait for the next read job.
                                IsRunning = False
                                Exit Sub

                            Case 1

                                ' Topics already in TopicList are not subscribed again; Subscribe
                                ' adds the topic before sending, so a failed send is not repeated
                                ' unless a reset clears the list.
                                If Not TopicList.Contains(gAuftrag.GlobalName) Then 'Schau checken, ob die Ziel-Topic schon subscribed ist
                                    Zeile = 15
                                    Try 'to subsribe to needed Topic
                                        If ClientMQTT.Client.Connected Then
                                            Subscribe(gAuftrag.GlobalName, Datenbereich, ClientMQTT)
                                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "subscribe: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 0, MyArray)
                                        Else
                                            initDone = False
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - reconnecting to broker: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 121, MyArray)
                                            GoTo reconnectBroker
                                        End If
                                    Catch ex As Exception
                                        initDone = False
                                        Counter += 1
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - subscribing: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 120, MyArray)
                                        Exit Sub
                                    End Try
                                End If

                        End Select

                        Dim refreshResult As String = ""
                        Zeile = 16
                        Try
                            If ClientMQTT.Client.Connected Then
                                Zeile = 17
                                ' Refresh drains the socket, processes each packet through
                                ' getMessages and handles QoS resends.
                                refreshResult = Refresh(ClientMQTT, mqttStream, newMessage)
                                Dim currentTime As TimeSpan = DateTime.Now - lastPingResp
                                ' Minutes is the minutes part of the span, so a PINGREQ goes out
                                ' once at least 60 seconds have passed since the last one.
                                If currentTime.Minutes > 0 Then
                                    Pingreq(ClientMQTT)
                                    lastPingResp = DateTime.Now
                                End If
                            Else
                                Zeile = 18
                                initDone = False
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - reconnecting to broker: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 131, MyArray)
                                GoTo reconnectBroker
                            End If
                        Catch ex As Exception
                            initDone = False
                            Counter += 1
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error - refreshing: " & gAuftrag.GlobalName & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 130, MyArray)
                            Exit Sub
                        End Try


                        Try 'to handle incoming message
                            Zeile = 19
                            Dim messageIN As String = ""

                            Zeile = 20
                            ' Fetches the latest stored text for the topic; a topic that has not
                            ' received anything yields "0" unless the type is 6, and an unknown
                            ' topic leaves messageIN empty.
                            Dim newMessageFound As Boolean = messageHandling(0, gAuftrag.GlobalName, messageIN)

                            Dim byteResult As Byte()
                            Dim iVart As Integer = gAuftrag.VarTyp


                            Zeile = 21

                            ' Makes the text length odd: even lengths get a trailing space, so
                            ' "AB" becomes "AB " and "ABC" stays; the text unpacking below pairs
                            ' the final character with a space.
                            If (messageIN.Length - 1) Mod 2 > 0 Then
                                messageIN &= " "
                            End If
                            ' Umlauts are expanded to two letters before encoding, which lengthens
                            ' the text.
                            messageIN = replaceAllUmlaute(messageIN)

                            ReDim byteResult(System.Text.Encoding.UTF8.GetByteCount(messageIN)) 'beim lesen wird die länge des strings aus der config files geholt => muss übereinstimmen


                            Zeile = 22
                            byteResult = System.Text.Encoding.UTF8.GetBytes(messageIN)


                            Select Case iVart
                                Case 0, 3

                                    Try
                                        ' Non-numeric text or values outside -32768 to 32767 store
                                        ' 0.
                                        If IsNumeric(messageIN) Then
                                            Dim iTemp As Short = CShort(messageIN)
                                            MyArray(30) = iTemp
                                        Else
                                            MyArray(30) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                    End Try
                                Case 1
                                    Try
                                        ' Any non-zero number becomes 1; non-numeric text leaves
                                        ' MyArray(30) as it was.
                                        If IsNumeric(messageIN) Then
                                            Dim iTemp As Short = CShort(messageIN)
                                            If iTemp <> 0 Then MyArray(30) = 1 Else MyArray(30) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                    End Try
                                Case 2
                                    Try
                                        If IsNumeric(messageIN) Then
                                            ' CByte accepts 0 to 255; other values throw and store
                                            ' 0.
                                            Dim iTemp As Byte = CByte(messageIN)
                                            MyArray(30) = iTemp
                                        Else
                                            MyArray(30) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                    End Try
                                Case 4  '2 MyArray ' laut Servervorgabe oder Testanfordung
                                    Try
                                        If IsNumeric(messageIN) Then
                                            ' The 32-bit value is split low word first, so "65537"
                                            ' gives MyArray(30) = 1 and MyArray(31) = 1, the
                                            ' reverse of the publish conversion.
                                            Dim iTemp As Integer = messageIN
                                            Dim Persistenz(4) As Byte
                                            Persistenz = BitConverter.GetBytes(iTemp)
                                            MyArray(30) = B2I(Persistenz(0), Persistenz(1))
                                            MyArray(31) = B2I(Persistenz(2), Persistenz(3))
                                        Else
                                            MyArray(30) = 0
                                            MyArray(31) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                        MyArray(31) = 0
                                    End Try
                                Case 5 '2 MyArray ' laut Servervorgabe oder Testanfordung
                                    Try
                                        If IsNumeric(messageIN) Then
                                            ' Points are turned into commas before the
                                            ' culture-dependent string-to-Single conversion; the
                                            ' float's four bytes are then split into two words,
                                            ' low word first.
                                            If messageIN.IndexOf(".") > -1 Then
                                                messageIN = messageIN.Replace(".", ",")
                                            End If
                                            Dim iTemp As Single = messageIN
                                            Dim Persistenz(4) As Byte
                                            Persistenz = BitConverter.GetBytes(iTemp)
                                            MyArray(30) = B2I(Persistenz(0), Persistenz(1))
                                            MyArray(31) = B2I(Persistenz(2), Persistenz(3))
                                        Else
                                            MyArray(30) = 0
                                            MyArray(31) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                        MyArray(31) = 0
                                    End Try
                                Case 6, 8
                                    Try
                                        ' Two UTF-8 bytes per word, first character in the high
                                        ' byte: "ABC" gives &H4142 and then &H4320, with a space
                                        ' filling the missing low byte; at most gAuftrag.Anzahl
                                        ' words are written.
                                        For i As Integer = 0 To CInt(((byteResult.Length) - 1) / 2)
                                            Zeile = 23
                                            If i > gAuftrag.Anzahl - 1 Then
                                                Exit For
                                            End If

                                            If 1 + 2 * i > byteResult.Length - 1 Then
                                                MyArray(30 + i) = B2I(32, byteResult(CInt(0 + 2 * i))) ' Hi/Lo
                                            Else
                                                MyArray(30 + i) = B2I(byteResult(CInt(1 + 2 * i)), byteResult(CInt(0 + 2 * i))) ' Hi/Lo
                                            End If

                                        Next
                                    Catch
                                    End Try

                                Case 7
                                    Try
                                        If IsNumeric(messageIN) Then
                                            ' Accepts positive values and stores those above 32767
                                            ' as their signed equivalent, so 65535 becomes -1;
                                            ' zero, negative or non-numeric text stores 0.
                                            Dim iTemp As Integer = messageIN
                                            If iTemp > 0 Then
                                                If iTemp > 32767 Then
                                                    iTemp = -(65536 - iTemp)
                                                End If
                                                MyArray(30) = iTemp
                                            Else
                                                MyArray(30) = 0
                                            End If
                                        Else
                                            MyArray(30) = 0
                                        End If
                                    Catch
                                        MyArray(30) = 0
                                    End Try
                            End Select

                            '#########################################################################################

                            Zeile = 24
                            ' Reports the converted words back to the host and ends the job.
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                            IsRunning = False
                            Counter += 1
                            Exit Sub
                        Catch ex As Exception

                        End Try
                        ' Reached only when handling the incoming message threw; the host still
                        ' gets MyArray with whatever was written before the error.
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub


                    End If

                    Zeile = 25
                Case Else
            End Select

            ' Reached after a reconnect attempt; initDone is set True even when the connect
            ' failed, so the next job takes the connected branch, whose Connected checks send it
            ' back to reconnectBroker if the socket is down.
            initDone = True
            Counter += 1
            Exit Sub

        Catch ex As System.Threading.ThreadAbortException
            Exit Sub

        Catch ex As Exception
            ' Reported only in debug mode, with code 9000 plus the last progress marker.
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Zeile.ToString & " " & ex.ToString, 9000 + Zeile, MyArray)
            End If
            Exit Sub
        Finally
            IsRunning = False
            Ergebnis = ""
        End Try


    End Sub
    ''' <summary>
    ''' Replaces German umlauts with two-letter spellings; other non-ASCII characters pass through
    ''' unchanged.
    ''' </summary>
    Private Function replaceAllUmlaute(text As String) As String
        Try

            text = text.Replace("Ä", "Ae")
            text = text.Replace("Ö", "Oe")
            text = text.Replace("Ü", "Ue")

            text = text.Replace("ä", "ae")
            text = text.Replace("ö", "oe")
            text = text.Replace("ü", "ue")
        Catch
        End Try

        Return text
    End Function
    ''' <summary>
    ''' Message store keyed by TopicList position: status 0 reads the stored text for topic into
    ''' message, 1 splits a received "topic+payload" text and stores each part, 2 stores message
    ''' under topic; True means found (status 0) or parsed (status 1).
    ''' </summary>
    Private Function messageHandling(ByVal status As Integer, ByVal topic As String, ByRef message As String) As Boolean

        Dim out As String = message
        ' -1 when the topic is not subscribed, which makes the status 0 lookup throw and return
        ' False with message unchanged.
        Dim topicPosition As Integer = TopicList.IndexOf(topic)
        Dim endeOffset As Integer
        Dim startOffset, topicLength As Integer
        Dim foundNewer As Boolean = False
        Zeile = 100
        Select Case status
            Case 0 'message is requested
                Try
                    Zeile = 101
                    message = messageStorageList(topicPosition)
                    ' A topic with nothing received yet reads as "0", except for type 6, which
                    ' gets the placeholder text itself.
                    If Not gAuftrag.VarTyp = 6 And message.Equals("no message") Then
                        message = "0"
                    End If
                    Zeile = 102
                    Return True
                Catch
                    Return False
                End Try


            Case 1 'A message is received
                Zeile = 103
                Try
                    message = message.Trim

                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "received: " & message, 0, MyArray)
                    Zeile = 200

                    Dim incomingMessages(TopicList.Count - 1) As String
                    Dim topicOccurence(TopicList.Count - 1) As Integer
                    Dim topicStrLength(TopicList.Count - 1) As Integer
                    Dim i, n, c, t, e As Integer

                    Dim lastMessagePos As Integer = message.Length - 1

                    ' Texts of one character or less are ignored and the function returns False.
                    If message.Length > 1 Then
                        Zeile = 201
                        For i = 0 To TopicList.Count - 1

                            Zeile = 202
                            ' Position of each subscribed topic inside the received text, -1 when
                            ' absent.
                            topicOccurence(i) = message.IndexOf(TopicList(i))

                        Next

                        For i = 0 To TopicList.Count - 1
                            For t = 0 To TopicList.Count - 1
                                If t <> i And topicOccurence(i) > -1 And topicOccurence(t) > -1 Then
                                    ' A match lying inside a longer topic's match is discarded:
                                    ' with "a/b" and "a/b/c" subscribed, the text "a/b/c7" keeps
                                    ' only "a/b/c" at position 0.
                                    If TopicList(t).Length > TopicList(i).Length And topicOccurence(t) <= topicOccurence(i) And topicOccurence(i) + TopicList(i).Length <= topicOccurence(t) + TopicList(t).Length Then
                                        topicOccurence(i) = -1
                                    End If
                                End If
                            Next
                        Next

                        Zeile = 203
                        For i = 0 To TopicList.Count - 1

                            Zeile = 204
                            ' A sorted copy of the positions gives, for each topic, the next
                            ' topic's position, which bounds its payload.
                            topicOccurence.CopyTo(topicStrLength, 0)
                            Zeile = 205
                            Array.Sort(Of Integer)(topicStrLength)
                            For n = 0 To CInt(topicStrLength.Length - 1)
                                If topicOccurence(i) = topicStrLength(n) Then
                                    If n < CInt(topicStrLength.Length - 1) Then
                                        lastMessagePos = topicStrLength(n + 1)
                                        ' The payload ends four characters before the next topic's
                                        ' start; the last topic's payload runs to the end of the
                                        ' text.
                                        lastMessagePos = lastMessagePos - 4
                                    Else
                                        lastMessagePos = message.Length - 1
                                    End If
                                    Exit For
                                End If
                            Next
                            Zeile = 207
                            If topicOccurence(i) > -1 Then
                                Zeile = 208
                                startOffset = topicOccurence(i) + TopicList(i).Length
                                ' With "plant/temp" at position 0 of "plant/temp21.5", the payload
                                ' starts at 10 and is "21.5".
                                incomingMessages(i) = message.Substring(startOffset, lastMessagePos - startOffset + 1)
                            Else
                                Zeile = 209
                                incomingMessages(i) = ""
                            End If
                        Next

                        Zeile = 210
                        For i = 0 To incomingMessages.Length - 1
                            Zeile = 211
                            If incomingMessages(i).Length > 0 Then
                                Zeile = 212
                                ' Only non-empty parts overwrite stored values, so a topic absent
                                ' from this text keeps its previous value.
                                messageStorageList(i) = incomingMessages(i)
                                Zeile = 213
                            End If
                        Next
                        Zeile = 214

                        Zeile = 113

                        Zeile = 114

                        Return True
                    End If

                Catch ex As Exception
                    Return False
                End Try
            Case 2 'store message
                Try
                    Dim storeName As Integer = TopicList.IndexOf(topic)
                    ' Index 0 is the sentinel and -1 means not subscribed; both are skipped, and
                    ' status 2 always returns False.
                    If storeName > 0 Then
                        messageStorageList.Item(storeName) = message
                    End If
                Catch
                End Try
            Case Else
                Return False
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Returns the smallest position at which any subscribed topic occurs in message, or -1 when
    ''' none occurs.
    ''' </summary>
    Private Function checkforTopic(ByVal message As String) As Integer
        Dim topicFound As Integer = -1
        Dim topicPosition As Integer

        Try
            For n As Integer = 0 To TopicList.Count - 1
                topicPosition = message.IndexOf(TopicList(n))
                If topicPosition = -1 Then Continue For
                If topicFound > -1 Then
                    If topicFound < topicPosition Then
                        Continue For
                    Else
                        topicFound = topicPosition
                        Continue For
                    End If
                End If
                topicFound = topicPosition
            Next

        Catch ex As Exception

        End Try

        Return topicFound
    End Function


    ''' <summary>
    ''' Little-endian pair to signed 16 bits: B2I(&amp;H42, &amp;H41) is &amp;H4142 (16706) and
    ''' B2I(255, 255) is -1.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        ' ##############################################################
        ' ##  <b>B2I</b> converts Low- and HighByte to Integer
        ' ##
        ' ##  <PRE>
        ' ##    Rückgabe:    Integerwert
        ' ##    Übergabe:    LowByte  = Byte; LSB
        ' ##                 HighByte = Byte; MSB
        ' ##  </PRE>
        ' ##############################################################
        Dim bBytes(2) As Byte
        Dim iBack As Int16

        bBytes(0) = Byte1
        bBytes(1) = Byte2
        iBack = BitConverter.ToInt16(bBytes, 0)

        B2I = iBack

    End Function


    ''' <summary>
    ''' Writes the two lowest bytes of a 32-bit value, low byte first; the higher bytes are dropped.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Int32, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        ' ##############################################################
        ' ##  <b>L2B</b> converts LONG to Low- and HighByte
        ' ##
        ' ##  <PRE>
        ' ##    Rückgabe:    none
        ' ##    Übergabe:    iWert    = Integer
        ' ##    LowByte  = Byte; LSB
        ' ##    HighByte = Byte; MSB
        ' ##  </PRE>
        ' ##############################################################
        Try
            Dim bBytes(2) As Byte

            bBytes = BitConverter.GetBytes(iWert)
            bWert1 = bBytes(0)
            bWert2 = bBytes(1)

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Splits a 16-bit value low byte first, the inverse of B2I: -2 gives &amp;HFE and &amp;HFF.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        ' ##############################################################
        ' ##  <b>I2B</b> converts Integer to Low- and HighByte
        ' ##
        ' ##  <PRE>
        ' ##    Rückgabe:    none
        ' ##    Übergabe:    iWert    = Integer
        ' ##                 LowByte  = Byte; LSB
        ' ##                 HighByte = Byte; MSB
        ' ##  </PRE>
        ' ##############################################################
        Try
            Dim bBytes(2) As Byte

            bBytes = BitConverter.GetBytes(iWert)
            bWert1 = bBytes(0)
            bWert2 = bBytes(1)

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Sleep(ByVal ms As Integer)
        ' ##############################################################
        ' ##  <b>Sleep</b> works like vb6 Sleep.
        ' ##          Does not consume CPU all the time.
        ' ##  <PRE>
        ' ##    Rückgabe:    none
        ' ##    Übergabe:    Time in msec to sleep
        ' ##  </PRE>
        ' ##############################################################
        System.Threading.Thread.Sleep(ms)
    End Sub

    Public Sub Doevents()
        ' ##############################################################
        ' ##  <b>Doevents</b> works like vb6 doevents
        ' ##
        ' ##  <PRE>
        ' ##    Rückgabe:    none
        ' ##    Übergabe:    none
        ' ##  </PRE>
        ' ##############################################################
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sends PUBREC for an incoming QoS 2 publish; every packet builder here appends one spare byte
    ''' that its writer leaves out by passing Length - 1 to Write.
    ''' </summary>
    Private Sub Pubrec(ByVal messageID As Integer)
        Dim returnByte() As Byte
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try
            If ClientMQTT.Client.Connected Then

                returnByte = CPubrec(messageID)
                For i As Integer = 0 To returnByte.Length - 1
                    If returnByte(i) <> 0 Then
                        resultString &= " " & Hex(returnByte(i))
                    End If
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends PUBREL for an identifier the broker answered with PUBREC, the second step of an
    ''' outgoing QoS 2 publish.
    ''' </summary>
    Private Sub Pubrel(ByVal messageID As Integer)
        Dim returnByte() As Byte
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try
            If ClientMQTT.Client.Connected Then

                returnByte = CPubrel(messageID)
                For i As Integer = 0 To returnByte.Length - 1
                    If returnByte(i) <> 0 Then
                        resultString &= " " & Hex(returnByte(i))
                    End If
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends PUBCOMP in answer to the broker's PUBREL, completing an incoming QoS 2 exchange.
    ''' </summary>
    Private Sub Pubcomp(ByVal messageID As Integer)
        Dim returnByte() As Byte
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try
            If ClientMQTT.Client.Connected Then

                returnByte = CPubcomp(messageID)
                For i As Integer = 0 To returnByte.Length - 1
                    If returnByte(i) <> 0 Then
                        resultString &= " " & Hex(returnByte(i))
                    End If
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends PUBACK for an incoming QoS 1 publish.
    ''' </summary>
    Private Sub Puback(ByVal messageID As Integer)
        Dim returnByte() As Byte
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try
            If ClientMQTT.Client.Connected Then

                returnByte = CPuback(messageID)
                For i As Integer = 0 To returnByte.Length - 1
                    If returnByte(i) <> 0 Then
                        resultString &= " " & Hex(returnByte(i))
                    End If
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
            End If

        Catch ex As Exception

        End Try
    End Sub


    'functions to build mqtt messages
    Private Function CConnect(ByVal connectParameter As ConnectParam) As Byte()
        ' Builds a CONNECT packet for protocol level 4; the remaining length is computed at the
        ' end and inserted after the first byte.
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H10)
        'empty space for remaining length, mostly just 1 byte needed
        message.Add(&H0)
        'protocol name mqtt
        message.Add(&H4)
        ' The &H0 added before the &H4 ends up, once the remaining length is inserted at index 1,
        ' as the high byte of the two-byte protocol-name length, with &H4 as its low byte.
        message.Add(Encoding.ASCII.GetBytes("M").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("Q").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("T").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("T").GetValue(0))
        message.Add(&H4) 'protocol version 4
        ' Flags: user name 128, password 64, will retain 32, will QoS 16 or 8, will 4, clean
        ' session 2; with credentials and a clean session they sum to 194 (&HC2).
        Dim connectFlags As Integer = 0
        If connectParameter.UserNameInt IsNot Nothing Then
            connectFlags += 128
        End If
        If connectParameter.PWInt IsNot Nothing Then
            connectFlags += 64
        End If

        If connectParameter.WillFlagInt = True Then
            'set will retain to 1
            If connectParameter.WillRetainInt Then
                connectFlags += 32
            End If
            If connectParameter.WillQoSInt = 2 Then
                connectFlags += 16
            End If
            If connectParameter.WillQoSInt = 1 Then
                connectFlags += 8
            End If
            connectFlags += 4
        End If

        If connectParameter.cleanSessionInt Then
            connectFlags += 2
        End If
        'connectflag  with cleansession = true
        message.Add(connectFlags)

        message.Add(&H0)
        ' The keep-alive goes out as a zero high byte and this low byte, so 120 becomes 00 78.
        message.Add(connectParameter.keepAliveInt)

        Dim tempString As String = connectParameter.clientIdInt
        ' BitConverter gives the length little-endian, so taking byte 1 then byte 0 produces the
        ' big-endian order MQTT expects.
        Dim tempStringLength() As Byte = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(tempString))
        message.Add(tempStringLength(1))
        message.Add(tempStringLength(0))
        message.InsertRange(message.Count, Encoding.UTF8.GetBytes(tempString))

        Dim willTopicParam As String = connectParameter.WillTopicInt
        If connectParameter.WillFlagInt Then
            tempStringLength = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(willTopicParam))
            message.Add(tempStringLength(1))
            message.Add(tempStringLength(0))
            message.AddRange(Encoding.UTF8.GetBytes(willTopicParam))
        End If

        Dim willMessageParam As String = connectParameter.WillMessageInt
        If connectParameter.WillFlagInt Then
            tempStringLength = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(willMessageParam))
            message.Add(tempStringLength(1))
            message.Add(tempStringLength(0))
            message.AddRange(Encoding.UTF8.GetBytes(willMessageParam))
        End If

        Dim usernameParam As String = connectParameter.UserNameInt

        If usernameParam IsNot Nothing Then
            tempStringLength = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(usernameParam))
            message.Add(tempStringLength(1))
            message.Add(tempStringLength(0))
            message.AddRange(Encoding.UTF8.GetBytes(usernameParam))
        End If

        Dim passwordParam As String = connectParameter.PWInt
        If passwordParam IsNot Nothing Then
            tempStringLength = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(passwordParam))
            message.Add(tempStringLength(1))
            message.Add(tempStringLength(0))
            message.AddRange(Encoding.UTF8.GetBytes(passwordParam))
        End If

        ' The count minus the header byte is the remaining length: client "abc" with no
        ' credentials gives 16 bytes before insertion, so 15 is inserted, and the packet starts 10
        ' 0F 00 04 "MQTT" 04 02 00 78 00 03.
        Dim msgLength As Integer = message.Count - 1

        Dim remainingByte() As Byte = New Byte(4) {}
        remainingByte = getRemainingLength(msgLength)

        message.Insert(1, remainingByte(0))

        ' At most two length bytes are inserted, matching what getRemainingLength fills.
        If remainingByte(1) > 0 Then
            message.Insert(2, remainingByte(1))
        End If
        If remainingByte(2) > 0 Then
            message.Insert(3, remainingByte(2))
        End If

        ' Spare trailing byte that connect's Write leaves out.
        message.Add(tempStringLength(0))

        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function

    ' MQTT Control Packet Typ Value
    ' CONNECT 1
    ' CONNACK 2
    ' PUBLISH 3
    ' PUBACK 4
    ' PUBREC 5
    ' PUBREL 6
    ' PUBCOMP 7
    ' SUBSCRIBE 8
    ' SUBACK 9
    ' UNSUBSCRIBE 10
    ' UNSUBACK 11
    ' PINGREQ 12
    ' PINGRESP 13
    ' DISCONNECT 14

    Private Function CPingreq() As Byte()
        ' PINGREQ is &HC0 with a zero remaining length; the third byte is the spare one Pingreq
        ' leaves out.
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&HC0)

        message.Add(&H0)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function

    ''' <summary>
    ''' Builds PUBREC as type, remaining length 2, identifier high and low byte, then a spare byte;
    ''' identifier 300 gives 50 02 01 2C, and identifiers up to 255 keep a zero high byte.
    ''' </summary>
    Private Function CPubrec(ByVal messageID As Integer) As Byte()
        Dim message As New List(Of Byte)
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        Dim msg As Integer
        Dim mSgId As Integer
        message.Clear()
        message.Add(&H50)
        message.Add(&H2)

        If messageID > 255 Then
            msg = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(msg)
        message.Add(messageID)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function

    ''' <summary>
    ''' Same layout as CPubrec with type &amp;H62, whose low bits 0010 are required for PUBREL.
    ''' </summary>
    Private Function CPubrel(ByVal messageID As Integer) As Byte()
        Dim message As New List(Of Byte)
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        Dim msg As Integer
        Dim mSgId As Integer
        message.Clear()
        message.Add(&H62)
        message.Add(&H2)

        If messageID > 255 Then
            msg = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(msg)
        message.Add(messageID)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function
    ''' <summary>
    ''' Same layout as CPubrec with type &amp;H70 for PUBCOMP.
    ''' </summary>
    Private Function CPubcomp(ByVal messageID As Integer) As Byte()
        Dim message As New List(Of Byte)
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        Dim msg As Integer
        Dim mSgId As Integer
        message.Clear()
        message.Add(&H70)
        message.Add(&H2)

        If messageID > 255 Then
            msg = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(msg)
        message.Add(messageID)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function
    ''' <summary>
    ''' Same layout as CPubrec with type &amp;H40 for PUBACK.
    ''' </summary>
    Private Function CPuback(ByVal messageID As Integer) As Byte()
        Dim message As New List(Of Byte)
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        Dim msg As Integer
        Dim mSgId As Integer
        message.Clear()
        message.Add(&H40)
        message.Add(&H2)

        If messageID > 255 Then
            msg = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(msg)
        message.Add(messageID)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function

    ''' <summary>
    ''' DISCONNECT is &amp;HE0 with zero remaining length, plus a spare byte.
    ''' </summary>
    Private Function CDisconnect() As Byte()
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&HE0)
        message.Add(&H0)
        message.Add(&H0)
        Dim returnByte() As Byte = New Byte(message.Count - 1) {}
        message.CopyTo(returnByte)
        Return returnByte
    End Function

    ''' <summary>
    ''' Builds PUBLISH: fixed header, big-endian topic length and topic, for QoS 1 or 2 a packet
    ''' identifier taken from MessagesSend, then the payload without a length prefix.
    ''' </summary>
    Private Function CPublish(ByVal topic As String, ByVal message As String, ByVal QoS As Integer, ByVal retain As Boolean) As Byte()
        Dim returnList As New List(Of Byte)
        returnList.Clear()
        If QoS > 2 Then QoS = 0

        ' Retain adds 1, QoS 1 adds 2 and QoS 2 adds 4, so a retained QoS 1 publish starts with
        ' &H33.
        Dim control As Integer = &H30
        If retain Then
            control += 1
        End If
        If QoS = 1 Then
            control += 2
        End If
        If QoS = 2 Then
            control += 4
        End If
        returnList.Add(control)

        Dim tempByte() As Byte = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(topic))
        returnList.Add(tempByte(1))
        returnList.Add(tempByte(0))

        returnList.InsertRange(returnList.Count, Text.Encoding.UTF8.GetBytes(topic))

        ' Zero high byte, MessagesSend as low byte; the counter advances only here, after Publish
        ' has already recorded its current value as the QoSContainer ID.
        If QoS > 0 Then
            returnList.Add(0)

            returnList.Add(MessagesSend)
            MessagesSend += 1
            If MessagesSend > 250 Then MessagesSend = 1
        End If

        tempByte = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(message))
        returnList.InsertRange(returnList.Count, Encoding.UTF8.GetBytes(message))

        ' Topic "a/b" with payload "5" at QoS 0 gives 7 bytes, remaining length 6 and the packet
        ' 30 06 00 03 "a/b" "5".
        Dim msgLength As Integer = returnList.Count - 1

        Dim remainingByte() As Byte = New Byte(4) {}
        remainingByte = getRemainingLength(msgLength)

        returnList.Insert(1, remainingByte(0))

        If remainingByte(1) > 0 Then
            returnList.Insert(2, remainingByte(1))
        End If
        If remainingByte(2) > 0 Then
            returnList.Insert(3, remainingByte(2))
        End If
        If remainingByte(3) > 0 Then
            returnList.Insert(4, remainingByte(3))
        End If

        returnList.Add(0)
        Dim returnByte() As Byte = New Byte(returnList.Count - 1) {}
        returnList.CopyTo(returnByte)
        Return returnByte
    End Function

    ''' <summary>
    ''' Builds SUBSCRIBE for one topic; index becomes the packet identifier's low byte, and the
    ''' &amp;H0 added next becomes its high byte once the length is inserted.
    ''' </summary>
    Private Function CSubscribe(ByVal topic As String, ByVal index As Integer, ByVal QoS As Integer) As Byte()
        Dim returnList As New List(Of Byte)
        returnList.Clear()
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        If QoS > 2 Then QoS = 0

        ' 130 is &H82, SUBSCRIBE with the required flag bits 0010.
        returnList.Add(130)
        returnList.Add(0)
        'add index with numeric value
        returnList.Add(index)
        Dim tempByte() As Byte = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(topic))
        returnList.Add(tempByte(1))
        returnList.Add(tempByte(0))
        returnList.InsertRange(returnList.Count, Encoding.UTF8.GetBytes(topic))
        'add QoS
        returnList.Add(QoS)
        ' Topic "a/b", index 2, QoS 1 gives 9 bytes, so length 8 and the packet 82 08 00 02 00 03
        ' "a/b" 01; a length of 128 or more is not inserted.
        Dim length As Integer = returnList.Count - 1
        If length < 128 Then
            returnList.Insert(1, length)
        End If
        returnList.Add(tempByte(0))

        Dim returnByte() As Byte = New Byte(returnList.Count - 1) {}
        returnList.CopyTo(returnByte)
        Return returnByte
    End Function
    ''' <summary>
    ''' Same layout as CSubscribe without the QoS byte, with type 162 (&amp;HA2) for UNSUBSCRIBE.
    ''' </summary>
    Private Function CUnsubscribe(ByVal topic As String, ByVal index As Integer) As Byte()
        Dim returnList As New List(Of Byte)
        returnList.Clear()
        'index1 higher byte index 2 lower byte index 3 remaning bytes index 4 unused
        returnList.Add(162)
        returnList.Add(0)
        'add index with numeric value
        returnList.Add(index)
        Dim tempByte() As Byte = BitConverter.GetBytes(Encoding.UTF8.GetByteCount(topic))
        returnList.Add(tempByte(1))
        returnList.Add(tempByte(0))
        returnList.InsertRange(returnList.Count, Encoding.UTF8.GetBytes(topic))

        Dim length As Integer = returnList.Count - 1
        If length < 128 Then
            returnList.Insert(1, length)
        End If
        returnList.Add(tempByte(0))

        Dim returnByte() As Byte = New Byte(returnList.Count - 1) {}
        returnList.CopyTo(returnByte)
        Return returnByte
    End Function

    'functions to handle an open connection
    Private Sub connect(ByVal connectParameter As ConnectParam, ByRef returnByte() As Byte, ByRef client As System.Net.Sockets.TcpClient)
        ' Sends CONNECT on mqttStream, which connectToBroker must already have opened, then reads
        ' the reply and lets getMessages handle the CONNACK.
        lastCommand = "connect"
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        '20 uint8  16 hex MQTT Header
        '17 uint8  remaining bytes
        '0 uint8  + 256  length of connect
        '6 uint8 0
        '77 uint8  M
        '81 uint8  Q
        '73 uint8  I
        '115 uint8  s
        '100 uint8  d
        '112 uint8  p
        '3 uint8  3
        '2 uint8  retain discard mode
        '0 uint8 0
        '60 uint8
        '0 uint8 0
        '1 uint8 1
        '65 uint8  A

        Try
            If client.Client.Connected Then

                returnByte = CConnect(connectParameter)
                For i As Integer = 0 To returnByte.Length - 1
                    resultString &= " " & Hex(returnByte(i))
                Next

                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()

                ' Gives the broker 50 ms to answer; if no data is waiting at that moment,
                ' getMessages gets a count of 0 and parses nothing.
                System.Threading.Thread.Sleep(50)
                If mqttStream.DataAvailable Then
                    Dim readBuffer() As Byte = New Byte(2048) {}
                    Dim stringBuilder As New System.Text.StringBuilder()
                    Do
                        ' Each Read starts at offset 0, so if the reply comes in several reads the
                        ' buffer and count hold only the last one.
                        count = mqttStream.Read(readBuffer, 0, readBuffer.Length)

                    Loop While (mqttStream.DataAvailable)
                    returnByte = readBuffer
                    Dim hexValString As String = ""
                    For i As Integer = 0 To count
                        returnString &= " " & Hex(readBuffer(i))
                    Next
                End If
            End If
            ' Called even when the client is not connected; with a count of 0 its loop does
            ' nothing.
            getMessages(returnByte, count)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the topic in TopicList with a "no message" slot in messageStorageList, then sends
    ''' SUBSCRIBE; the SUBACK is left for Refresh to read and is passed over there.
    ''' </summary>
    Private Sub Subscribe(ByVal topic As String, ByRef QoS As Integer, ByRef client As System.Net.Sockets.TcpClient)
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0
        Dim totalBytes As Integer = 0
        Dim sendBytes As Integer = 0
        Dim returnByte() As Byte
        Dim resultIndex As Integer = 0

        TopicList.Add(topic)

        messageStorageList.Add("no message")
        ' Count after adding, one more than the topic's index, so the first topic after the
        ' sentinel uses identifier 2.
        resultIndex = TopicList.Count
        Try
            If client.Client.Connected Then
                Zeile = 51
                returnByte = CSubscribe(topic, resultIndex, QoS)
                For i As Integer = 0 To returnByte.Length - 1
                    resultString &= " " & Hex(returnByte(i))
                Next
                Zeile = 52
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
                Zeile = 53
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sends UNSUBSCRIBE with the position of selectedListitem in TopicList as identifier and reads
    ''' any reply, then overwrites that TopicList entry with a marker instead of removing it, so
    ''' later topics keep their indices and messageStorageList slots.
    ''' </summary>
    Private Sub Unsubscribe(ByVal topic As String, ByRef client As System.Net.Sockets.TcpClient)
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0
        Dim index As Integer = 0

        index = TopicList.IndexOf(selectedListitem)
        Dim returnByte() As Byte

        Try
            If client.Client.Connected Then

                returnByte = CUnsubscribe(topic, index)

                For i As Integer = 0 To returnByte.Length - 1
                    resultString &= " " & Hex(returnByte(i))
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()


                System.Threading.Thread.Sleep(50)
                If mqttStream.DataAvailable Then
                    Dim readBuffer() As Byte = New Byte(2048) {}
                    Dim stringBuilder As New System.Text.StringBuilder()
                    Dim count2 As Integer = 0
                    Do
                        count2 = mqttStream.Read(readBuffer, 0, readBuffer.Length)
                    Loop While (mqttStream.DataAvailable)

                    For i As Integer = 0 To count2
                        Dim result As String = Hex(readBuffer(i))
                        If result.Length < 2 Then
                            result = "0" & readBuffer(i)
                        End If
                        returnString &= result
                        If CInt("&H" & result) > &H20 And CInt("&H" & result) < &H7E Then
                            returnValString &= Chr(CInt("&H" & result))
                        End If
                    Next
                End If

            End If
            TopicList.Item(TopicList.IndexOf(selectedListitem)) = "<-!->"

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records a QoS 1 or 2 publish in QoSContainer under the identifier CPublish is about to use,
    ''' then writes the packet; QoS outside 0 to 2 becomes 0 and errors are reported with code 199.
    ''' </summary>
    Private Sub Publish(ByVal topic As String, ByVal message As String, ByVal retain As Boolean, ByVal QoS As Integer)
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0


        If QoS > 2 Or QoS < 0 Then
            QoS = 0
        End If

        Try
            Dim msg As New QoSMessage
            msg.setQoSMsg(MessagesSend.ToString, message, topic, QoS, retain, "none")
            ' The entry is added even when the socket is down, so checkQoSContainer sends it again
            ' later.
            If QoS > 0 Then QoSContainer.Add(msg)

            If ClientMQTT.Client.Connected Then
                Dim returnByte() As Byte = CPublish(topic, message, QoS, retain)
                For i As Integer = 0 To returnByte.Length - 1
                    If returnByte(i) <> 0 Then
                        resultString &= " " & Hex(returnByte(i))
                    End If
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()
            End If
            lastCommand = "Publish"
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error Publish: " & topic & "= " & message & " (" & CType(gAuftrag.GR, String) & "/" & CType(gAuftrag.PV, String) & ")", 199, MyArray)
        End Try
    End Sub
    ''' <summary>
    ''' Writes PINGREQ; write errors are reported with code 200, and getMessages passes over the
    ''' PINGRESP.
    ''' </summary>
    Private Sub Pingreq(ByRef client As System.Net.Sockets.TcpClient)
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try
            Dim returnByte() As Byte

            If client.Client.Connected Then

                returnByte = CPingreq()
                For i As Integer = 0 To returnByte.Length - 1
                    resultString &= " " & Hex(returnByte(i))
                Next
                mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                mqttStream.Flush()

            End If

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error MQTT Ping", 200, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Writes DISCONNECT on mqttStream while the client reports connected, unless useSSLStream is
    ''' set.
    ''' </summary>
    Private Sub Disconnect(ByRef client As System.Net.Sockets.TcpClient, ByRef stream As System.IO.Stream)
        Dim resultString As String = ""
        Dim returnString As String = ""
        Dim returnValString As String = ""
        Dim count As Integer = 0

        Try

            If client.Client.Connected Then

                'Makes a DISCONNECT Message
                Dim returnByte() As Byte = CDisconnect()

                For i As Integer = 0 To returnByte.Length - 1
                    resultString &= " " & Hex(returnByte(i))
                Next
                If Not useSSLStream Then
                    mqttStream.Write(returnByte, 0, returnByte.Length - 1)
                    mqttStream.Flush()
                End If


            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' MQTT variable-length encoding for up to two bytes: under 128 gives one byte, 200 gives
    ''' &amp;HC8 &amp;H01 (72 + 128, then 1), and 8191 or more returns all zeros.
    ''' </summary>
    Private Function getRemainingLength(ByVal byteCount As Integer) As Byte()
        Dim returnNum(4) As Byte

        If byteCount < 128 Then
            returnNum(0) = byteCount
        ElseIf byteCount < 8191 Then
            Dim tempInt As Integer = byteCount \ 128
            returnNum(1) = tempInt
            returnNum(0) = byteCount + 128 - (tempInt * 128)
        End If

        Return returnNum
    End Function

    ''' <summary>
    ''' Walks the list backwards so RemoveAt does not shift entries still to be visited;
    ''' acknowledged entries are dropped and any other entry older than ResendQoSMessageAfter is
    ''' published again and removed.
    ''' </summary>
    Private Sub checkQoSContainer()
        Try
            Zeile = 0
            Dim index As Integer

            If QoSContainer IsNot Nothing Then

                Dim tempmsg As QoSMessage
                Zeile = 1

                If QoSContainer.Count > 0 Then
                    Zeile = 2
                    For index = QoSContainer.Count - 1 To 0 Step -1
                        Dim lastresponse As String
                        Zeile = 3
                        lastresponse = QoSContainer(index).lastCommandFromServer
                        Zeile = 31
                        ' Only PUBACK and PUBCOMP finish an entry; an entry at "pubrec" stays and
                        ' is republished once its time passes.
                        If (lastresponse.ToLower = "puback" Or lastresponse.ToLower = "pubcomp") Then
                            Zeile = 32
                            QoSContainer.RemoveAt(index)
                            Zeile = 4
                        Else
                            Dim timeDifference As DateTime = DateTime.Now

                            Dim difference As Integer = CInt((timeDifference - QoSContainer(index).timeStamp).TotalMilliseconds)

                            Zeile = 5
                            If difference > ResendQoSMessageAfter Then

                                Zeile = 6
                                Dim topicin As String = QoSContainer(index).topic
                                Dim msgin As String = QoSContainer(index).msg
                                Dim retainin As Boolean = QoSContainer(index).retain
                                Dim qosin As Integer = QoSContainer(index).QoSLevel
                                Zeile = 7
                                ' Publish appends a fresh entry with a new identifier and time
                                ' stamp; it lies beyond the current index, so this loop does not
                                ' visit it.
                                Publish(topicin, msgin, retainin, qosin)
                                Zeile = 8
                                QoSContainer.RemoveAt(index)
                                Zeile = 9
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Linear search returning the first entry whose ID matches, or -1; identifiers repeat once
    ''' MessagesSend wraps, and the first match then wins.
    ''' </summary>
    Private Function indexOfIDInQoSContainer(ByVal ID As String) As Integer
        Dim Counter As Integer
        indexOfIDInQoSContainer = -1

        For Counter = 0 To QoSContainer.Count - 1
            If QoSContainer(Counter).ID = ID Then
                Return Counter
            End If
        Next
        Return indexOfIDInQoSContainer
    End Function

    ''' <summary>
    ''' Parses each complete MQTT packet in the first numberOfBytesRead bytes of readBuffer, up to
    ''' 151 per call, keeping a trailing partial packet in ByteBufferNextRead for the next call;
    ''' every path returns an empty string.
    ''' </summary>
    Private Function getMessages(ByVal readBuffer() As Byte, ByVal numberOfBytesRead As Integer) As String

        Try

            Dim outputByte As Integer = 0

            ' A held partial packet, recognised by non-zero first two bytes, is put in front of
            ' the new data and the count grows by its length.
            If Not ByteBufferNextRead(0) = 0 And Not ByteBufferNextRead(1) = 0 Then
                numberOfBytesRead += ByteBufferNextRead.Length
                Dim combineReadBuffer(numberOfBytesRead) As Byte
                ByteBufferNextRead.CopyTo(combineReadBuffer, 0)
                Array.Copy(readBuffer, 0, combineReadBuffer, ByteBufferNextRead.Length, numberOfBytesRead - ByteBufferNextRead.Length)
                readBuffer = combineReadBuffer
                ByteBufferNextRead = New Byte(1) {}
            End If

            Dim packetCounter, newMessageCounter As Integer
            Dim offset As Integer = 0
            Dim loopCounter As Integer = 0
            Dim messageID As Integer = 0


            ' Stops when three or fewer bytes are left, since even a short packet with an
            ' identifier needs four.
            Do While numberOfBytesRead - offset > 3
                loopCounter += 1


                Dim firstByte As Integer = readBuffer(0 + offset)
                Dim secondByte As Integer = readBuffer(1 + offset)
                Dim topicOffset As Integer = 2 + offset

                Dim QoSNr As Integer = 0

                ' Publish type bytes: 48 and 49 are QoS 0, 50 and 51 QoS 1, 52 and 53 QoS 2, the
                ' odd ones retained.
                If firstByte = 50 Or firstByte = 51 Then
                    QoSNr = 1
                End If

                If firstByte = 52 Or firstByte = 53 Then
                    QoSNr = 2
                End If

                ' A second length byte is supported: &HC8 &H01 gives 72 + 128 = 200, and the
                ' packet body starts one byte later.
                If secondByte > 127 Then
                    secondByte = (secondByte - 128) + (readBuffer(2 + offset) * 128)
                    topicOffset = topicOffset + 1
                End If

                ' A packet running past the data is copied from its start into ByteBufferNextRead
                ' and parsing stops until more bytes arrive.
                If topicOffset + secondByte > numberOfBytesRead Then
                    'resend the message
                    ReDim ByteBufferNextRead(numberOfBytesRead - offset - 1)
                    Array.Copy(readBuffer, offset, ByteBufferNextRead, 0, numberOfBytesRead - offset)
                    Exit Do
                Else
                    ' A complete packet clears any held partial packet.
                    ByteBufferNextRead = New Byte(1) {}
                End If

                Select Case firstByte

                    Case 32 'connACK
                        ' Reads the return code at buffer index 3, where it sits when the CONNACK
                        ' is the first packet read, as in connect's reply; code 0 is reported as
                        ' accepted, and codes 1 to 5 set connackError and its text.
                        Select Case readBuffer(3)
                            Case 0
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection Accepted", 0, MyArray)
                            Case 1
                                connackError = True
                                connackErrorMsg = "0x01 Connection Refused, unacceptable protocol version"
                            Case 2
                                connackError = True
                                connackErrorMsg = "0x02 Connection Refused, identifier rejected"
                            Case 3
                                connackError = True
                                connackErrorMsg = "0x03 Connection Refused, Server unavailable"
                            Case 4
                                connackError = True
                                connackErrorMsg = "0x04 Connection Refused, bad user name or password"
                            Case 5
                                connackError = True
                                connackErrorMsg = "0x05 Connection Refused, not authorized"
                        End Select

                    Case 48, 49, 50, 51, 52, 53

                        Dim incomingmsg As String = ""

                        ' Decodes the whole body; dropping two characters removes the topic
                        ' length, leaving the topic, for QoS 1 or 2 the identifier, and then the
                        ' payload.
                        incomingmsg = System.Text.Encoding.UTF8.GetString(readBuffer, topicOffset, secondByte)

                        incomingmsg = incomingmsg.Remove(0, 2)

                        Dim restTopicLength As Integer = 0

                        ' For QoS 1 and 2 the two identifier characters following a matched topic,
                        ' counted from the start of the text, are cut out, so messageHandling
                        ' receives "topic+payload".
                        If firstByte > 49 Then

                            For i As Integer = 0 To TopicList.Count - 1
                                Dim poss1 As Integer = incomingmsg.IndexOf(TopicList(i))

                                If poss1 > -1 Then
                                    restTopicLength = TopicList(i).Length
                                    incomingmsg = incomingmsg.Remove(restTopicLength, 2)
                                End If
                            Next
                        End If

                        ' Stores the payload under its topic.
                        Dim newMessage As Boolean = messageHandling(1, Nothing, incomingmsg)

                        Select Case QoSNr

                            Case 0

                            Case 1
                                'puback
                                Dim msg1 As Integer = readBuffer(topicOffset + restTopicLength + 2)
                                Dim msg2 As Integer = readBuffer(topicOffset + restTopicLength + 3)
                                messageID = msg2 + (msg1 * 256)
                                Puback(messageID)

                            Case 2
                                'pubrec
                                Dim msg1 As Integer = readBuffer(topicOffset + restTopicLength + 2)
                                Dim msg2 As Integer = readBuffer(topicOffset + restTopicLength + 3)
                                messageID = msg2 + (msg1 * 256)
                                Pubrec(messageID)
                        End Select


                    ' PUBACK for one of this client's QoS 1 publishes; marking the entry lets
                    ' checkQoSContainer drop it.
                    Case 64 'puback is received
                        'set ack in the containter
                        Dim msg1 As Integer = readBuffer(2 + offset)
                        Dim msg2 As Integer = readBuffer(3 + offset)
                        messageID = msg2 + (msg1 * 256)
                        Try
                            Dim tempIndex1 As Integer = indexOfIDInQoSContainer(messageID.ToString)
                            If tempIndex1 > -1 Then
                                ' QoSMessage is a structure, so the list returns a copy; the
                                ' changed copy is put back by removing the entry and adding it at
                                ' the end.
                                Dim updateList1 As QoSMessage = QoSContainer(tempIndex1)
                                updateList1.lastCommandFromServer = "puback"
                                QoSContainer.RemoveAt(tempIndex1)
                                QoSContainer.Add(updateList1)
                            End If
                        Catch
                        End Try

                    ' Marks the entry and answers with PUBREL; the entry stays until
                    ' checkQoSContainer resends it or PUBCOMP marks it.
                    Case 80 'pubrec
                        Dim msg1 As Integer = readBuffer(2 + offset)
                        Dim msg2 As Integer = readBuffer(3 + offset)
                        messageID = msg2 + (msg1 * 256)
                        Try
                            Dim tempIndex As Integer = indexOfIDInQoSContainer(messageID.ToString)
                            If tempIndex > -1 Then
                                Dim updateList2 As QoSMessage = QoSContainer(tempIndex)
                                updateList2.lastCommandFromServer = "pubrec"
                                QoSContainer.RemoveAt(tempIndex)
                                QoSContainer.Add(updateList2)
                            End If
                        Catch
                        End Try
                        'from now only the resend could be missing so the msg could be removed
                        'for now pubrel is not removed because of problems with mosquitto
                        'pubrel must be send
                        Pubrel(messageID)


                    ' The broker's PUBREL for an incoming QoS 2 publish is answered with PUBCOMP.
                    Case 98 'pubrel
                        Dim msg1 As Integer = readBuffer(2 + offset)
                        Dim msg2 As Integer = readBuffer(3 + offset)
                        messageID = msg2 + (msg1 * 256)
                        Pubcomp(messageID)


                    ' Final step of an outgoing QoS 2 publish; marking the entry lets
                    ' checkQoSContainer drop it.
                    Case 112 'pubcomp is received
                        'set ack in the containter

                        Dim msg1 As Integer = readBuffer(2 + offset)
                        Dim msg2 As Integer = readBuffer(3 + offset)
                        messageID = msg2 + (msg1 * 256)
                        Try
                            Dim tempIndex As Integer = indexOfIDInQoSContainer(messageID.ToString)
                            If tempIndex > -1 Then
                                Dim updateList As QoSMessage = QoSContainer(tempIndex)
                                updateList.lastCommandFromServer = "pubcomp"
                                QoSContainer.RemoveAt(tempIndex)
                                QoSContainer.Add(updateList)
                            End If
                        Catch
                        End Try

                        'from now only the resend could be misssing so the qos msg could be removed

                    Case 144 'suback
                    ' Type 208 (PINGRESP), like 144 (SUBACK) above, is passed over.
                    Case 208
                    Case Else
                End Select


                ' The next packet starts right after this one's body.
                offset = secondByte + topicOffset
                ' Caps one call at 151 packets.
                If loopCounter > 150 Then Exit Do
            Loop

            Return ""
        Catch ex As Exception
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Reads every byte currently waiting on the stream into a 4097-byte buffer, parses it with
    ''' getMessages and then runs checkQoSContainer; unexpected errors are reported with code 198.
    ''' </summary>
    Private Function Refresh(ByRef client As System.Net.Sockets.TcpClient, ByRef stream As System.Net.Sockets.NetworkStream, ByRef newMessage As Boolean) As String
        Dim dataAvailableMQTT As Boolean

        lastCommand = "refresh"
        Try
            Dim returnByte() As Byte
            Dim resultString As String = ""
            Dim returnString As String = ""


            Dim result As Boolean
            Try
                Zeile = 40
                'this is the point for break out from the idle the thread will shut down
                Zeile = 41
                ' Any failure reading the connection state returns "error: " with the progress
                ' marker.
                result = client.Client.Connected
            Catch
                newMessage = False
                Return "error: " & Zeile
            End Try
            Try
                Zeile = 42

                ' A failure reading DataAvailable returns "error" unless useSSLStream is set.
                dataAvailableMQTT = stream.DataAvailable

            Catch onswe As Exception
                'the wince driver use sslstream therefor data_avaible is not usable
                If Not useSSLStream Then
                    Return "error"
                End If
            End Try
            Zeile = 50
            If result Then

                Zeile = 51
                Dim readBuffer() As Byte = New Byte(4096) {}
                Dim stringBuilder As New System.Text.StringBuilder()
                Dim count As Integer = 0
                If dataAvailableMQTT Then
                    Zeile = 52
                    Do
                        ' Appends reads into the buffer until no more data is waiting or the
                        ' buffer is full.
                        count += stream.Read(readBuffer, count, readBuffer.Length - count)
                        Zeile = 53
                    Loop While stream.DataAvailable And count < readBuffer.Length
                End If
                If count > 0 Then
                    Zeile = 54
                    Dim recstring As String = getMessages(readBuffer, count)
                    checkQoSContainer()
                    Return recstring
                End If
            End If
            ' QoS resends also run when nothing was received.
            checkQoSContainer()
            Zeile = 58
            newMessage = False
            Return ""

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error refresh ", 198, MyArray)
            Return ""
        End Try

    End Function


End Class
