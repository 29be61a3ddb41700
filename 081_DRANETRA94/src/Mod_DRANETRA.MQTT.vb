' Holds the shared data shapes for process variables and jobs, and runs an MQTT 3.1.1 client over
' TLS on port 8883. MQTTHandler opens the connection, writes a CONNECT built by MQTT.CConnect, and
' queues one SUBSCRIBE per key of Globalname_Dict in the MQTT instance's CommandQ. Its loop then
' writes at most one queued packet per pass, once Connected and CONNACK_received are both set, and
' reads one complete incoming packet, which it hands to MQTTDataReceived with its type, flags and
' lengths. A timer calls MQTTPing every 30 seconds, and both paths lock the same SslStream so
' their writes do not interleave. The MQTT class only builds and decodes raw packet bytes and
' keeps per-connection flags and counters.
Imports System.IO : Imports System.Net.Sockets : Imports System.Threading : Imports System.Text : Imports System.Net : Imports System.Net.Security
Partial Module Mod_DRANETRA

#Region "VDF Variablen-Behandlung"

    ''' <summary>
    ''' One variable's name and numeric id, its addressing fields (GR, PV, station, data area,
    ''' offset, count), mode and interval, plus its last value as text with a timestamp and its raw
    ''' 16-bit words in Array.
    ''' </summary>
    Structure VDF_VAR
        Dim Name As String
        Dim ID As Integer ' VNR access
        Dim PartName As String
        Dim GR As Integer
        Dim PV As Integer
        Dim VariablenTyp As Integer
        Dim StationsNR As Integer
        Dim Datenbereich As Integer
        Dim Offset As Integer
        Dim Anzahl As Integer
        Dim Modus As Integer
        Dim Intervall As Integer
        Dim Index As Integer

        Dim Value As String
        Dim Timestamp As DateTime
        Dim Array() As Short
    End Structure

    ''' <summary>
    ''' Job record that mirrors VDF_VAR's addressing with Short fields, adds name strings and a
    ''' 64-bit timestamp, and carries raw words in Daten and text in Inhalt.
    ''' </summary>
    Structure Auftrag_Structure
        Dim AuftragNR As Short ' 0 Frei, 1 besetzt
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short ' Siehe Enum
        Dim AuffrischModus As Short
        Dim Intervall As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String ' Foreign system string acc.
        Dim GlobalName As String
        Dim Auftragstyp As Short
        Dim Zeitstempel As Long ' INT64 (Int64)
        Dim Daten() As Short 'UInt16()
        Dim Inhalt As String
        Dim ArrayIndex As Short
    End Structure

    ''' <summary>
    ''' Members after VDF_Absolut take consecutive values 1 to 18 by position, so inserting or
    ''' reordering a member changes every later numeric code.
    ''' </summary>
    Enum VDF_VarTypen As Byte
        VDF_Absolut = 0
        VDF_Boolean
        VDF_Byte
        VDF_Integer
        VDF_DINT
        VDF_REAL
        VDF_STRING
        VDF_WORD
        VDF_ARRAY_OF_INTEGER
        VDF_ARRAY_OF_WORD
        VDF_QUAD
        VDF_DOUBLE
        VDF_ARRAY_OF_BIT
        VDF_ARRAY_OF_BYTE
        VDF_ARRAY_OF_DINT
        VDF_ARRAY_OF_REAL
        VDF_ARRAY_OF_STRING
        VDF_ARRAY_OF_QUAD
        VDF_ARRAY_OF_DOUBLE
    End Enum

    ''' <summary>
    ''' Values are given explicitly, 0 to 8, so they stay the same if members are reordered.
    ''' </summary>
    Enum VDF_Modus As Byte
        Zyklisch = 0
        StartBildbezogenZyklisch = 1
        Ereignis = 2
        Fifo_Tabelle = 3
        Nur_Schreiben = 4
        Schreiben_1mal_lesen = 5
        DDE_Block = 6
        BildbezogenZyklisch = 7
        BildbezogenZyklisch_Index = 8
    End Enum

#End Region

    ''' <summary>
    ''' Codes start at 1, so an uninitialised value of 0 matches no member.
    ''' </summary>
    Private Enum SM_DRANETRA_Status ' Used in State Machine
        Starting = 1
        Working = 2
        CallBack = 3
        Ending = 4
        StringInfo = 5
        Lebenscounter_DRANETRA = 6
        Lebenscounter_CALROZO = 7
        DebugMode = 8
        Fehlercode = 9
    End Enum

End Module

''' <summary>
''' Wraps the connection's SslStream so a timer callback can send PINGREQ; it locks the stream
''' object itself, the same lock MQTTHandler takes around queued writes and DISCONNECT.
''' </summary>
Public Class MQTTPing
    Dim pingStream As SslStream
    Sub New(Stream As SslStream)
        pingStream = Stream
    End Sub
    ''' <summary>
    ''' Runs on a timer thread; it writes nothing until TLS is authenticated and encrypted, and
    ''' exceptions are swallowed so none escapes on the timer thread.
    ''' </summary>
    Sub Ping()
        If pingStream IsNot Nothing Then
            SyncLock pingStream
                Try
                    If pingStream.IsAuthenticated AndAlso pingStream.IsEncrypted Then
                        pingStream.Write(MQTT.CPingreq)
                        pingStream.Flush()
                    End If
                Catch ex As Exception
                    ' connection loss is handled by the read loop
                End Try
            End SyncLock
        End If
    End Sub
End Class
Partial Module Mod_DRANETRA
    ''' <summary>
    ''' Runs one session from connect to disconnect and does not reconnect by itself; as an Async
    ''' Sub it returns to its caller at the first Await, and the outer Catch keeps exceptions inside
    ''' so MQTTThreadActive is cleared at the end.
    ''' </summary>
    Private Async Sub MQTTHandler()
        Try
            ' Client id is the host name plus the user, the token goes in as password, there is no
            ' will message, cleanSession is False so the broker keeps the session, and keep-alive
            ' is 60 seconds.
            Dim TestConnect As MQTT.ConnectParam
            ' Perpare MQTT Connect Package
            TestConnect.setParamAll($"{Dns.GetHostName}_{User}", User, Token,
                                    False, 0, False, "", "", False, 60)

            ' Built before the socket opens and written directly once TLS is up, ahead of anything
            ' in CommandQ.
            Dim CB As Byte() = MQTT.CConnect(TestConnect)
            ' Per-session state: the command queue, subscription identifiers and the CONNACK and
            ' Connected flags that gate sending.
            Dim myMQTT As New MQTT

            MQTTThreadActive = True

            Dim StartTime As DateTime = Date.Now

            ' The TcpClient is disposed after the inner Finally has disposed the TLS stream.
            Using client As New TcpClient()
                ' Verbindung zum Server herstellen
                client.Connect(IP, 8883)
                writeStatusMessage("Connect to: " & IP & ":8883", 0)
                ' Aktuellen Stream erhalten
                Dim netStream As NetworkStream = client.GetStream()

                ' Neuen SSL Stream anlegen
                Dim isServer As Boolean = False
                ' Server certificate decisions go to CertValidationMQTTThread; no client
                ' certificate is selected.
                Dim userCertificateValidationCallback As RemoteCertificateValidationCallback = AddressOf CertValidationMQTTThread
                Dim userCertificateSelectionCallback As LocalCertificateSelectionCallback = Nothing
                ' The second SslStream argument is leaveInnerStreamOpen, so passing isServer =
                ' False means disposing tlsStream also closes netStream.
                Dim tlsStream As SslStream = New SslStream(netStream, isServer, userCertificateValidationCallback, userCertificateSelectionCallback)

                Try
                    ' The IP string is also the host name expected in the server certificate; a
                    ' failed handshake throws to the outer Catch after Finally disposes the
                    ' stream.
                    tlsStream.AuthenticateAsClient(IP)
                    writeStatusMessage("TLS stream running", 0)
                    ' These one-second limits apply to the synchronous Read and Write calls below;
                    ' a timeout there surfaces as IOException and ends the session.
                    tlsStream.WriteTimeout = 1000
                    tlsStream.ReadTimeout = 1000

                    ' Written without the lock because the ping timer does not exist yet.
                    tlsStream.Write(CB)
                    tlsStream.Flush()

                    ' Subscribe
                    SyncLock Globalname_Dict
                        ' Other code that locks Globalname_Dict waits until every key is queued; a
                        ' failure for one key is logged and the remaining keys are still
                        ' processed.
                        For Each item As String In Globalname_Dict.Keys
                            Dim Topicname As String = item
                            Try
                                ' A topic such as /plant/x becomes plant/x; only one leading slash
                                ' is removed.
                                If Topicname.IndexOf("/") = 0 Then
                                    Topicname = Topicname.Substring(1) 'strip slash
                                End If

                                writeStatusMessage("subscribe to: " & Topicname, 0)
                                ' Each subscription takes the next packet identifier, starting at
                                ' 1, and requests QoS 1; nothing is sent here, the loop below
                                ' drains the queue one packet per pass.
                                Dim CBToSend As Byte() = MQTT.CSubscribe(Topicname, myMQTT.SubscriptionIndex, 1)
                                myMQTT.SubscriptionIndex += 1
                                myMQTT.CommandQ.Enqueue(CBToSend)
                            Catch ex As Exception
                                writeStatusMessage("subscribe failed: " & Topicname & " " & ex.ToString, 666)
                            End Try

                        Next
                    End SyncLock


                    ' Published copy of the queue length, refreshed again after each dequeue.
                    MQTTQ_Count = myMQTT.CommandQ.Count

                    ' Thread für Zyklisches PING - Client auf divser Connection
                    Using AR As New AutoResetEvent(False)

                        ' First ping after 30 s and then every 30 s, half the 60 s keep-alive; AR
                        ' is passed as timer state but Ping takes no argument, so it is ignored,
                        ' and disposing the timer stops new pings before DISCONNECT.
                        Using TimedPing As New Threading.Timer(New Threading.TimerCallback(AddressOf New MQTTPing(tlsStream).Ping), AR, 30000, 30000)

                            ' The loop runs while the And of the two stop flags is False, so with
                            ' Boolean flags setting only one of them does not end it.
                            While (BeendenFlag And beendenFlagMQTT) = False
                                MQTT_Activ = True
                                ' A refusal recorded while handling an earlier packet ends the
                                ' session on the next pass.
                                If myMQTT.ServerRefusedConnection Then Exit While

                                Try
                                    Dim AnzBytes As Integer = 0
                                    Dim Buffer As Byte()
                                    ' Two elements, indices 0 and 1, for the packet type byte and
                                    ' the first length byte.
                                    ReDim Buffer(1) ' always start with 2 bytes

                                    ' Es werden die ersten 2 Bytes erwartet
                                    Dim taskReadInit = tlsStream.ReadAsync(Buffer, 0, 2)

                                    Try
                                        ' Queued subscriptions wait until both flags are set, and
                                        ' at most one packet leaves per pass.
                                        If myMQTT.Connected And myMQTT.CONNACK_received Then
                                            SyncLock myMQTT.CommandQLock
                                                If myMQTT.CommandQ.Count > 0 Then
                                                    ' Same lock object as MQTTPing, so a ping cannot
                                                    ' land in the middle of this packet.
                                                    SyncLock tlsStream
                                                        tlsStream.Write(myMQTT.CommandQ.Dequeue)
                                                        tlsStream.Flush()
                                                    End SyncLock
                                                    MQTTQ_Count = myMQTT.CommandQ.Count
                                                End If
                                            End SyncLock
                                        End If
                                    Catch ex As IOException
                                        ' A write failure marks the link down and leaves the loop;
                                        ' other exceptions are only logged and the pass goes on to
                                        ' the read.
                                        writeStatusMessage("Execute IO EX " & ex.ToString, 900)
                                        myMQTT.Connected = False
                                        Exit While
                                    Catch ex As Exception
                                        writeStatusMessage("MQTT Handler ex: " & ex.ToString, 666)
                                    End Try

                                    ' Suspends the handler until at least one byte of the next
                                    ' packet arrives or the stream ends.
                                    AnzBytes = Await taskReadInit

                                    If AnzBytes = 0 Then ' 0 means connection closed
                                        myMQTT.Connected = False
                                        Exit While
                                    End If
                                    ' Header split across reads: the second byte is fetched
                                    ' synchronously.
                                    If AnzBytes = 1 Then AnzBytes += tlsStream.Read(Buffer, 1, 1)

                                    If AnzBytes > 1 Then
                                        ' The MQTT fixed header keeps the packet type in the upper
                                        ' four bits of the first byte and the flags in the lower
                                        ' four; these two calls split Buffer(0) that way.
                                        Dim CPT As Byte = BitRangeToInt(Buffer(0), 4, 4) ' CPT
                                        Dim Flags As Byte = BitRangeToInt(Buffer(0), 0, 4) ' Flags
                                        Dim endOfHeader As Byte = 2

                                        ' Remaining length uses 7-bit groups where a set top bit
                                        ' means another length byte follows; up to three more
                                        ' bytes are read one at a time, so for length 200 the
                                        ' bytes 0xC8 0x01 cause Buffer(2) to be read.
                                        If Buffer(1) > 127 Then ' !! multibyte length 
                                            ReDim Preserve Buffer(2)
                                            AnzBytes += tlsStream.Read(Buffer, 2, 1)
                                            If AnzBytes > 2 Then
                                                If Buffer(2) > 127 Then ' !! multibyte length 
                                                    ReDim Preserve Buffer(3)
                                                    AnzBytes += tlsStream.Read(Buffer, 3, 1)
                                                    If AnzBytes > 3 Then
                                                        If Buffer(3) > 127 Then ' !! multibyte length 
                                                            ReDim Preserve Buffer(4)
                                                            AnzBytes += tlsStream.Read(Buffer, 4, 1)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' Decodes the length and sets endOfHeader to the first
                                        ' byte after it; for 0xC8 0x01 it returns 200 and 3.
                                        Dim dataLength As Integer = MQTT.getLength(Buffer,
                                                                                   endOfHeader)
                                        ' Grows the buffer to the whole packet, 203 bytes in that
                                        ' example, keeping the header bytes already read.
                                        ReDim Preserve Buffer(dataLength + endOfHeader - 1)

                                        Dim WaitCounter As Integer = 0
                                        ' Reads the rest into the tail, sleeping 25 ms per pass;
                                        ' after 200 passes only this inner loop is left, the check
                                        ' below fails and the partial packet is dropped.
                                        While AnzBytes < dataLength + endOfHeader ' wait for responds
                                            AnzBytes += tlsStream.Read(Buffer, AnzBytes, Buffer.Length - AnzBytes)
                                            Thread.Sleep(25)

                                            WaitCounter += 1
                                            If WaitCounter > 200 Then
                                                writeStatusMessage("Error reading, exit while -> timeout", 52)
                                                Exit While
                                            End If

                                        End While

                                        ' Only a complete packet is passed on; its variable header
                                        ' starts at Buffer(endOfHeader).
                                        If AnzBytes >= dataLength + endOfHeader Then MQTTDataReceived(myMQTT, Buffer, CPT, Flags, dataLength, endOfHeader)
                                    End If

                                Catch ex As IOException
                                    ' Read timeouts and stream errors both arrive here and end the
                                    ' session; other exceptions are logged and the loop continues.
                                    writeStatusMessage("Error reading SSL, IOEX: " & ex.ToString, 56)
                                    myMQTT.Connected = False
                                    Exit While
                                Catch ex As Exception
                                    writeStatusMessage("Error reading SSL, EX: " & ex.ToString, 51)
                                End Try

                                ' Life counter bumped once per pass, wrapping from 100001 back to
                                ' 1.
                                LZ_MQTT += 1
                                If LZ_MQTT > 100000 Then LZ_MQTT = 1 ' Change Z to a Digit
                                Thread.Sleep(50)
                            End While
                            MQTT_Activ = False
                        End Using
                    End Using

                    ' Only sent when Connected is still set; the zero-byte and IOException paths
                    ' clear it first.
                    If myMQTT.Connected Then
                        Dim CBToSend As Byte() = MQTT.CDisconnect
                        SyncLock tlsStream
                            tlsStream.Write(CBToSend)
                            tlsStream.Flush()
                        End SyncLock
                    End If


                Finally
                    ' The client stream will own the underlying connection.
                    If tlsStream IsNot Nothing Then tlsStream.Dispose()

                End Try
            End Using

        Catch e As Exception
            ' Catches failures of connect, handshake and setup, so control always reaches the
            ' reset of MQTTThreadActive.
            writeStatusMessage("Error MQTT Thread: " & e.ToString, 667)
        End Try

        MQTTThreadActive = False
    End Sub


End Module

''' <summary>
''' Builds MQTT control packets as byte arrays and decodes the remaining-length field; instance
''' members hold one connection's queue, flags and subscription counter, while MessagesSend is
''' shared by all instances.
''' </summary>
Public Class MQTT
    ''' <summary>
    ''' Inputs for CConnect; a Nothing user name or password omits that field and its flag bit.
    ''' </summary>
    Structure ConnectParam
        Dim clientIdInt As String

        Dim UserNameInt As String
        Dim PWInt As String
        Dim WillRetainInt As Boolean
        Dim WillQoSInt As Integer
        Dim WillFlagInt As Boolean
        Dim WillTopicInt As String
        Dim WillMessageInt As String

        Dim cleanSessionInt As Boolean
        Dim keepAliveInt As Integer

        Public Sub setParamAll(clientid As String, UserName As String, PW As String, willRetain As Boolean, willQoS As Integer,
                               willFlag As Boolean, willTopic As String, willMessage As String, cleanSession As Boolean, keepAlive As Integer)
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
        ''' Client id only: no credentials or will, clean session on, keep-alive 120 seconds.
        ''' </summary>
        Public Sub setParamNeeded(clientid As String)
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
    ''' Starts at 1 because MQTT does not allow packet identifier 0; MQTTHandler advances it after
    ''' each subscription.
    ''' </summary>
    Public SubscriptionIndex As Integer = 1

    Enum ControlPacketType As Byte
        CONNECT = 1
        CONNACK = 2
        PUBLISH = 3
        PUBACK = 4
        PUBREC = 5
        PUBREL = 6
        PUBCOMP = 7
        SUBSCRIBE = 8
        SUBACK = 9
        UNSUBSCRIBE = 10
        UNSUBACK = 11
        PINGREQ = 12
        PINGRESP = 13
        DISCONNECT = 14
    End Enum

    ''' <summary>
    ''' Shared PUBLISH identifier counter, cycling from 1 to 16000 across all instances.
    ''' </summary>
    Public Shared MessagesSend As Integer = 1
    ''' <summary>
    ''' Checked together with Connected before any queued packet is written.
    ''' </summary>
    Public CONNACK_received As Boolean
    Public Connected As Boolean ' Verbindung bereitgestellt durch SUBACK
    ''' <summary>
    ''' When set, MQTTHandler's loop ends on its next pass.
    ''' </summary>
    Public ServerRefusedConnection As Boolean

    Structure QoSMessage
        Dim level As Byte
        Dim QoSState As Byte
        Dim topic As String
        Dim message As String

    End Structure


    Public QoSMessageState As New Dictionary(Of Int32, QoSMessage)

    ' Command Q
    Public CommandQ As New Queue(Of Byte())
    ''' <summary>
    ''' MQTTHandler holds this lock around each dequeue and write.
    ''' </summary>
    Public CommandQLock As New Object


    ''' <summary>
    ''' Reads the remaining length from Buffer(1) onward and returns in endOfHeader the index of the
    ''' first byte after it; for 0xC1 0x02 it gives 65 + 2 * 128 = 321 and endOfHeader 3. All length
    ''' bytes must already be in Buffer.
    ''' </summary>
    Shared Function getLength(Buffer As Byte(), ByRef endOfHeader As Byte) As Integer
        Dim len As Integer = 0


        Dim digit As Byte = Buffer(1)
        If digit > 127 Then
            digit -= 128
            len = digit
            endOfHeader = 3

            digit = Buffer(2)
            If digit > 127 Then
                digit -= 128
                len += (digit * 128)
                endOfHeader = 4

                digit = Buffer(3)
                If digit > 127 Then
                    digit -= 128
                    len += (digit * 16384)
                    endOfHeader = 5

                    digit = Buffer(4)
                    len += (digit * 2097152)
                Else
                    len += (digit * 16384)
                End If
            Else
                len += (digit * 128)
            End If
        Else
            len = digit
            endOfHeader = 2
        End If

        Return len
    End Function

    ''' <summary>
    ''' Builds CONNECT: fixed header, protocol name MQTT, level 4, flags, keep-alive, then client
    ''' id, will topic and message, user name and password, each as a two-byte big-endian length
    ''' plus UTF-8 bytes; the remaining length is inserted after byte 0 last.
    ''' </summary>
    Shared Function CConnect(connectParameter As ConnectParam) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        ' Packet type 1 in the upper nibble gives 0x10.
        cp.Add(ControlPacketType.CONNECT * &H10) 'Fixed Header
        cp.Add(0) 'Protocol name length MSB
        cp.Add(4) 'Protocol name length LSB
        cp.Add(Asc("M"))
        cp.Add(Asc("Q"))
        cp.Add(Asc("T"))
        cp.Add(Asc("T"))
        cp.Add(4)
        ' Bit values: 0x80 user name, 0x40 password, 0x20 will retain, 0x10 or 0x08 will QoS 2 or
        ' 1, 0x04 will flag, 0x02 clean session; will bits are set only with the will flag, so
        ' MQTTHandler's parameters give 0xC0 when user and token are not Nothing.
        Dim connectFlags As Integer = 0
        If connectParameter.UserNameInt IsNot Nothing Then
            connectFlags += &H80
        End If
        If connectParameter.PWInt IsNot Nothing Then
            connectFlags += &H40
        End If
        If connectParameter.WillFlagInt Then
            If connectParameter.WillRetainInt Then
                connectFlags += &H20
            End If
            If connectParameter.WillQoSInt = 2 Then
                connectFlags += &H10
            End If
            If connectParameter.WillQoSInt = 1 Then
                connectFlags += &H8
            End If
            connectFlags += &H4
        End If
        If connectParameter.cleanSessionInt Then
            connectFlags += &H2
        End If
        cp.Add(connectFlags) 'Connect Flags
        ' Only the low byte of keep-alive is written after a zero, so 60 becomes 0x00 0x3C.
        cp.Add(0) 'Keep Alive byte 1
        cp.Add(connectParameter.keepAliveInt) 'Keep Alive byte 2

        ' Now append variable headers
        Dim len As Byte()
        Dim clientId As String = connectParameter.clientIdInt
        ' On little-endian machines BitConverter gives the Integer's low byte first, so writing
        ' len(1) then len(0) yields a big-endian 16-bit length: 300 becomes 0x01 0x2C.
        len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(clientId))
        ' high Byte first
        cp.Add(len(1))
        cp.Add(len(0))
        cp.InsertRange(cp.Count, UTF8Encoding.UTF8.GetBytes(clientId))

        Dim willTopic As String = connectParameter.WillTopicInt
        If connectParameter.WillFlagInt Then
            len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(willTopic))
            cp.Add(len(1))
            cp.Add(len(0))
            cp.AddRange(UTF8Encoding.UTF8.GetBytes(willTopic))
        End If
        Dim willMessage As String = connectParameter.WillMessageInt
        If connectParameter.WillFlagInt Then
            len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(willMessage))
            cp.Add(len(1))
            cp.Add(len(0))
            cp.AddRange(UTF8Encoding.UTF8.GetBytes(willMessage))
        End If

        Dim username As String = connectParameter.UserNameInt
        If username IsNot Nothing Then
            len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(username))
            cp.Add(len(1))
            cp.Add(len(0))
            cp.AddRange(UTF8Encoding.UTF8.GetBytes(username))
        End If
        Dim password As String = connectParameter.PWInt
        If password IsNot Nothing Then
            len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(password))
            cp.Add(len(1))
            cp.Add(len(0))
            cp.AddRange(UTF8Encoding.UTF8.GetBytes(password))
        End If

        ' Total count minus the single fixed-header byte is the remaining length.
        Dim dataLen As Integer = cp.Count - 1

        Dim remLenBytes(4) As Byte
        remLenBytes = getRemainingLength(dataLen)

        cp.Insert(1, remLenBytes(0))

        ' Every encoded byte after the first is non-zero, so a zero entry means the encoding has
        ' ended; a remaining length of 321 inserts 0xC1 then 0x02.
        If remLenBytes(1) > 0 Then
            cp.Insert(2, remLenBytes(1))
        End If
        If remLenBytes(2) > 0 Then
            cp.Insert(3, remLenBytes(2))
        End If

        Dim terminatedcp(cp.Count - 1) As Byte
        cp.CopyTo(terminatedcp)

        Return terminatedcp
    End Function

    ''' <summary>
    ''' Always the two bytes 0xE0 0x00.
    ''' </summary>
    Shared Function CDisconnect() As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.DISCONNECT * &H10)
        cp.Add(0)

        Dim terminatedcp(cp.Count - 1) As Byte
        cp.CopyTo(terminatedcp)

        Return terminatedcp
    End Function

    ''' <summary>
    ''' For topic a/b, index 1 and QoS 1 the result is 0x82 0x08 0x00 0x01 0x00 0x03 then the three
    ''' topic bytes and 0x01.
    ''' </summary>
    Shared Function CSubscribe(topic As String, index As Integer, QoS As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        If QoS > 2 Then QoS = 0
        ' MQTT requires flag bits 0010 on SUBSCRIBE, giving 0x82.
        cp.Add(ControlPacketType.SUBSCRIBE * &H10 + &H2) 'Fixed Header

        ' Identifier big-endian, so index 1 gives 0x00 0x01.
        cp.Add(index \ 256) ' packet identifier MSB
        cp.Add(index Mod 256)

        Dim len As Byte()
        len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(topic))
        ' high Byte first
        cp.Add(len(1))
        cp.Add(len(0))
        cp.InsertRange(cp.Count, UTF8Encoding.UTF8.GetBytes(topic))

        ' Requested QoS for this single topic filter closes the payload.
        cp.Add(QoS)

        Dim dLen As Integer = cp.Count - 1
        Dim remLenBytes As Byte() = getRemainingLength(dLen)
        cp.Insert(1, remLenBytes(0))
        If remLenBytes(1) > 0 Then cp.Insert(2, remLenBytes(1))
        If remLenBytes(2) > 0 Then cp.Insert(3, remLenBytes(2))

        Dim terminatedcp(cp.Count - 1) As Byte
        cp.CopyTo(terminatedcp)

        Return terminatedcp
    End Function

    ''' <summary>
    ''' Builds PUBLISH; the packet identifier is written only for QoS 1 or 2 and returned through
    ''' usedMsgIdent, and the payload follows without its own length prefix because the remaining
    ''' length bounds it.
    ''' </summary>
    Shared Function CPublish(topic As String, message As String, QoS As Integer, retain As Boolean, ByRef usedMsgIdent As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        If QoS > 2 Then QoS = 0
        ' Retain adds 0x01, QoS 1 adds 0x02 and QoS 2 adds 0x04, so QoS 1 without retain gives
        ' 0x32.
        Dim Flag As Integer = ControlPacketType.PUBLISH * &H10 'Fixed Header
        If retain Then Flag += 1
        If QoS = 1 Then Flag += 2
        If QoS = 2 Then Flag += 4

        cp.Add(Flag)

        Dim len As Byte()
        len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(topic))
        ' high Byte first
        cp.Add(len(1))
        cp.Add(len(0))
        cp.InsertRange(cp.Count, UTF8Encoding.UTF8.GetBytes(topic))

        ' konfigured by QoS
        If QoS > 0 Then
            cp.Add(MessagesSend \ 256)
            cp.Add(MessagesSend Mod 256)
            usedMsgIdent = MessagesSend
            MessagesSend += 1
            ' Identifiers cycle back to 1 after 16000, skipping 0.
            If MessagesSend > 16000 Then MessagesSend = 1
        End If

        len = BitConverter.GetBytes(UTF8Encoding.UTF8.GetByteCount(message))
        cp.InsertRange(cp.Count, UTF8Encoding.UTF8.GetBytes(message))

        Dim dLen As Integer = cp.Count - 1

        Dim remLenBytes(4) As Byte
        remLenBytes = getRemainingLength(dLen)

        cp.Insert(1, remLenBytes(0))

        If remLenBytes(1) > 0 Then
            cp.Insert(2, remLenBytes(1))
        End If
        If remLenBytes(2) > 0 Then
            cp.Insert(3, remLenBytes(2))
        End If
        ' Unlike CConnect and CSubscribe, up to four length bytes are inserted here.
        If remLenBytes(3) > 0 Then
            cp.Insert(4, remLenBytes(3))
        End If

        Return cp.ToArray
    End Function

    ''' <summary>
    ''' Four bytes: type, remaining length 2, identifier high then low; id 300 gives 0x40 0x02 0x01
    ''' 0x2C, and ids up to 255 leave high at 0.
    ''' </summary>
    Shared Function CPuback(messageID As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.PUBACK * &H10) 'Fixed Header
        cp.Add(2)
        Dim high As Integer

        If messageID > 255 Then
            high = messageID \ 256
            messageID = messageID Mod 256
        End If

        cp.Add(high)
        cp.Add(messageID)

        Return cp.ToArray
    End Function

    ''' <summary>
    ''' Same layout as CPuback with type byte 0x50.
    ''' </summary>
    Shared Function CPubrec(messageID As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.PUBREC * &H10) 'Fixed Header
        cp.Add(2)
        Dim high As Integer

        If messageID > 255 Then
            high = messageID \ 256
            messageID = messageID Mod 256
        End If

        cp.Add(high)
        cp.Add(messageID)

        Return cp.ToArray
    End Function

    ''' <summary>
    ''' PUBREL carries the required flag bits 0010, so the first byte is 0x62.
    ''' </summary>
    Shared Function CPubrel(messageID As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.PUBREL * &H10 + &H2) 'Fixed Header
        cp.Add(2)
        Dim high As Integer

        If messageID > 255 Then
            high = messageID \ 256
            messageID = messageID Mod 256
        End If

        cp.Add(high)
        cp.Add(messageID)

        Return cp.ToArray
    End Function

    ''' <summary>
    ''' Same layout as CPuback with type byte 0x70.
    ''' </summary>
    Shared Function CPubcomp(messageID As Integer) As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.PUBCOMP * &H10) 'Fixed Header
        cp.Add(2)
        Dim high As Integer

        If messageID > 255 Then
            high = messageID \ 256
            messageID = messageID Mod 256
        End If

        cp.Add(high)
        cp.Add(messageID)

        Return cp.ToArray
    End Function

    ''' <summary>
    ''' Always the two bytes 0xC0 0x00.
    ''' </summary>
    Shared Function CPingreq() As Byte()
        Dim cp As New List(Of Byte)
        cp.Clear()
        cp.Add(ControlPacketType.PINGREQ * &H10) 'Fixed Header
        cp.Add(0)
        Return cp.ToArray
    End Function

    ''' <summary>
    ''' Encodes the value in 7-bit groups, lowest first, setting 0x80 on every byte that has a
    ''' successor; 321 gives 0xC1 0x02 and 0 gives a single 0x00 because the loop body runs once.
    ''' The five-entry result keeps unused entries at 0.
    ''' </summary>
    Private Shared Function getRemainingLength(byteCount As Integer) As Byte()
        Dim remLenBytes(4) As Byte
        Dim i As Integer = 0
        Do
            Dim digit As Integer = byteCount Mod 128
            byteCount \= 128
            If byteCount > 0 Then digit += &H80
            remLenBytes(i) = CByte(digit)
            i += 1
        Loop While byteCount > 0

        Return remLenBytes
    End Function


End Class

''' <summary>
''' One process value's settings and current data: name, type, station, data area, offset, count,
''' mode and interval, write flags with a timestamp, and the raw words in Wert.
''' </summary>
Public Class PV_Struct
    Public GlobalName As String
    Public VariablenTyp As Byte
    Public Kopplung As Byte
    Public StationsNR As Byte
    Public DatenBereich As Short
    Public Offset As Short
    Public Anzahl As Short
    Public Modus As Byte
    Public Intervall As Byte
    Public Vorgabe As Short ' Für einfach Messwerte um Bildwhechsel zu überbrücken

    Public GeändertFlag As Boolean
    Public SchreibenFlag As Boolean
    Public SchreibenZeitstempel As Long
    Public Reserve As Short

    Public Wert() As Short 'UInt16()
    Public PV As Int32
    Public GR As Int32

    Public RemanentWert As Short 'UInt16 'Bits kodiert
    Public LastChangeDate As Date
    Public Monitoring As Boolean
    Public ValidOnlineValue As Boolean

End Class
