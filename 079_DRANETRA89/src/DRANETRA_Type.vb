' Runs an MQTT client driver behind the Schnittstellen.iDRANETRA_Type interface. The host sets
' HostCallBack, calls DRANETRA_INIT once, calls DRANETRA_Auftrag for each job and calls
' DRANETRA_Beenden at shutdown. Each job copies its word array into MyArray, opens a TCP or TLS
' connection to the broker when needed, and handles waiting incoming packets through
' checkStreamForData and dataReceived. It then either reads a topic's cached value into the words
' from index 30, or turns those words into a string and publishes it. Received PUBLISH payloads
' are kept in TopicValues, so a topic's first read only subscribes and later reads return what the
' broker has sent since. MQTT packets are built byte by byte by the C-prefixed functions, written
' through ExecuteCommand, and every result or error goes back to the host through the callback.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Net.Security
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates


Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

#Region "Deklarationen"

    ''' <summary>
    ''' Working copy of the host's job words. DRANETRA_Auftrag copies iVKKDat in, value words start
    ''' at index 30, and this same array is handed to every host callback, so read results reach the
    ''' host here. Its 301 slots limit both the copied job array and the length of alpha strings.
    ''' </summary>
    Private MyArray(300) As Short
    Private incoming(300) As Short

    Private m_AuftragNR As Short

    ''' <summary>
    ''' Bausteinnummer / Versioninfo
    ''' </summary>
    ''' <remarks></remarks>
    Const Version As String = "v2.2"

    Private m_KanalNR As Short
    ''' <summary>
    ''' Fehlertoleranz
    ''' </summary>
    ''' <remarks></remarks>
    Private Fehlertoleranz As Short
    ''' <summary>
    ''' Stringvariable zum seriellen Senden "JA" oder "WDH"
    ''' </summary>
    ''' <remarks></remarks>
    Private Ergebnis As String
    Private Zeile As Short
    Private Counter As Int32 = 0
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' Fields of the current job, refilled from iVKKDat at the start of each DRANETRA_Auftrag call.
    ''' The conversion helpers take VarTyp, Anzahl, GR and PV from here rather than from parameters.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    ''' <summary>
    ''' Set from bit 0 of iVKKInit(19) at init and then overwritten by each job from iVKKDat(29).
    ''' When true, WriteStatusMessage also forwards informational messages with code 0.
    ''' </summary>
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean
    Public FehlerStation(256) As FehlerStationType
    Public Verbindung(255) As VerbindungType

    '______________________________________________________________________________
    '_                                                                            _
    '_ MQTT 3.1                                                                   _
    '_                                                                            _
    '______________________________________________________________________________

    'Packet Types
    Private Enum ControlPacketType As Byte
        ''' <summary>
        ''' Values match the MQTT control packet type numbers found in the high nibble of a fixed
        ''' header byte: CONNECT is 1 and each following member counts up by one, so DISCONNECT is
        ''' 14.
        ''' </summary>
        CONNECT = 1
        CONNACK
        PUBLISH
        PUBACK
        PUBREC
        PUBREL
        PUBCOMP
        SUBSCRIBE
        SUBACK
        UNSUBSCRIBE
        UNSUBACK
        PINGREQ
        PINGRESP
        DISCONNECT
    End Enum

    'Connect parameters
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

        ''' <summary>
        ''' Fills every field from arguments in the order client id, user name, password, will
        ''' settings, clean session, keep-alive; CConnect reads the fields by these names, so the
        ''' argument position decides which slot a value lands in.
        ''' </summary>
        Sub setParamAll(ByVal clientid As String, ByVal UserName As String, ByVal PW As String, ByVal willRetain As Boolean, ByVal willQoS As Integer, ByVal willFlag As Boolean, ByVal willTopic As String, ByVal willMessage As String, ByVal cleanSession As Boolean, ByVal keepAlive As Integer)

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
        ''' Sets only the client id and resets the rest. User name and password become Nothing, so
        ''' CConnect leaves their flag bits clear. It also sets no will, a clean session and a
        ''' keep-alive of 120 seconds.
        ''' </summary>
        Sub setParamNeeded(ByVal clientid As String)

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

    'MQTT QoS message state holder
    Private Structure QoSMessage
        ''' <summary>
        ''' level holds the QoS used when publishing (1 or 2). QoSState is 0 once the message is
        ''' sent and becomes 1 when a PUBREC arrives for a QoS 2 message.
        ''' </summary>
        Dim level As Byte
        Dim QoSState As Byte
        Dim topic As String
        Dim message As String
    End Structure

    'Socket stuff
    Private TCPClient As Sockets.TcpClient
    ''' <summary>
    ''' Plain network stream for unencrypted connections. With TLS, SSLStream is used instead, and
    ''' useSSL chooses between the two in every read and write.
    ''' </summary>
    Private Stream As NetworkStream
    Private SSLStream As SslStream
    Private useSSL As Boolean = False
    ''' <summary>
    ''' True after ConnectToBroker succeeds. IO errors while reading or writing and a refusing
    ''' CONNACK clear it, which makes the next job connect again.
    ''' </summary>
    Private Connected As Boolean = False
    ''' <summary>
    ''' Set when the broker's CONNACK refuses the connection; DRANETRA_Auftrag then skips one
    ''' connect attempt and clears it.
    ''' </summary>
    Private ServerRefusedConnection As Boolean = False
    Private DisconnectAccepted As Boolean = False
    Private BeendenFlagThread As Boolean = False
    ''' <summary>
    ''' Recreated empty on every connect. The value "subscribed" marks a topic that has been
    ''' subscribed but has received no message yet.
    ''' </summary>
    Private TopicValues As Dictionary(Of String, String) 'contains all Subscribed topics and their currentvalue
    Private QoSMessageState As Dictionary(Of Integer, QoSMessage) 'contains pending QoS messages
    ''' <summary>
    ''' Next packet identifier for QoS 1 and 2 publishes, counted from 1 and wrapped back to 1 after
    ''' 16000 in CPublish.
    ''' </summary>
    Private MessagesSend As Integer = 1
    ''' <summary>
    ''' Time of the last connect or successful PINGREQ. checkStreamForData pings once more than 59
    ''' seconds have passed, which stays under the 60 second keep-alive sent in CONNECT.
    ''' </summary>
    Private LastPing As DateTime

    Private CONNACK_received As Boolean = False 'will be automatically set when connack gets received

    Private Send_Buffer As New List(Of Byte())
    ''' <summary>
    ''' Comes from the updateimmediate INI key. When true, a publish also writes its payload into
    ''' TopicValues for a topic already cached, so a read right after sees the new value without
    ''' waiting for the broker.
    ''' </summary>
    Private refreshValuesImmidiatley As Boolean = True
    ''' <summary>
    ''' Comes from the punkttokomma INI key. When true, Real values are published with a comma as
    ''' decimal separator, otherwise with a dot.
    ''' </summary>
    Private punkttokomma As Boolean = False
    ''' <summary>
    ''' Number of bytes held in the TLS read buffer during one checkStreamForData pass; it is reset
    ''' to 0 at the start and end of each pass.
    ''' </summary>
    Private NumberAsyncReadBytes As Int32 = 0

#End Region

#Region "Externe Variablen"

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Must run after HostCallBack is set, because the debug message here and all later reports go
    ''' through m_DRANETRA_Status. If the INI file is missing or unreadable it is ignored and the
    ''' field defaults stay.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit As Short()) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT


        m_KanalNR = KanalNR

        ' Bit 0 of word 19 switches debug output on. It only sets the flag, and each job overrides
        ' it from its own word 29.
        If (iVKKInit(19) And &H1) Then
            DebugMode = True
        End If

        ' Word 9 of the init array is cleared, and the change reaches the host because the array
        ' is passed by reference.
        iVKKInit(9) = &H0

        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        End If

        Fehlertoleranz = iVKKInit(4) + 1

        Try
            readIni()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Handles one job per call. It takes the job fields from iVKKDat, connects if needed and
    ''' processes pending incoming packets. It then serves a read (Auftragstyp 2) from the topic
    ''' cache or a write (Auftragstyp 3) by publishing. Each path reports the job result through
    ''' DRANETRA_AuftragFertig or DRANETRA_Fehler, though status messages may be sent along the way.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat As Short(), ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        m_AuftragNR = AuftragNR

        gAuftrag.Station = 0
        ' Job layout in iVKKDat: word 1 is the job type, 13 and 14 are GR and PV, 15 the data
        ' type, 23 the Datenbereich that selects QoS and retain, 24 the offset, 25 the word count,
        ' 26 the refresh mode, and words from 30 carry values.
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

        'Kopiervorgang 2 Arrays 
        For i As Int16 = 0 To UBound(iVKKDat)
            MyArray(i) = iVKKDat(i)
        Next

        ' Word 29 equal to 1 turns debug output on for this call and later ones; any other value
        ' turns it off.
        If iVKKDat(29) = 1 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        If Connected = False And ServerRefusedConnection = False Then
            Dim ClientName As String = ""
            Dim ClientPass As String = ""
            Dim userName As String = ""
            Try
                ' The topic name parameter carries the connection data. It is either just the
                ' client id, or at least three Chr(255)-separated fields: client id, a value
                ' placed in the user-name slot, and a value decoded by XOREncryptDecrypt and
                ' placed in the password slot. With exactly two fields all three stay empty.
                ' "#sysname#" anywhere in the id, in any case, replaces the whole id with the host
                ' name.
                If InStr(1, sTopicName, Chr(255)) > 0 Then
                    Dim splitValues As String()
                    splitValues = Split(sTopicName, Chr(255))
                    If splitValues.Length > 2 Then
                        ClientName = splitValues(0)
                        If ClientName.ToLower().IndexOf("#sysname#") > -1 Then
                            ClientName = Net.Dns.GetHostName()
                        End If
                        ClientPass = splitValues(1)
                        userName = XOREncryptDecrypt(splitValues(2))
                    End If
                Else
                    ClientName = sTopicName
                    If ClientName.ToLower().IndexOf("#sysname#") > -1 Then
                        ClientName = Net.Dns.GetHostName()
                    End If
                End If
            Catch
                ' After this error the method still goes on to connect with whatever fields were
                ' filled so far.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "unable to read clientID, username and password", 400, MyArray)
            End Try

            Dim connectParams As New ConnectParam
            ' No will, clean session off and a keep-alive of 60 seconds. The empty strings are not
            ' Nothing, so CConnect sets the user-name and password flags even when no credentials
            ' were given.
            connectParams.setParamAll(ClientName, ClientPass, userName, False, 0, False, "", "", False, 60)

            ' ServerName written as host:port picks the port: 8883 selects TLS and any other
            ' numeric port a plain connection. A non-numeric port skips the attempt, so Connected
            ' stays false and the job fails with 401. Without a colon the plain port 1883 is used.
            If gAuftrag.ServerName.IndexOf(":") > -1 Then
                Dim serverSplit As String()
                serverSplit = gAuftrag.ServerName.Split(":"c)
                If IsNumeric(serverSplit(1)) Then
                    If CInt(serverSplit(1)) = 8883 Then
                        Connected = ConnectToBroker(connectParams, serverSplit(0), CInt(serverSplit(1)), True)
                    Else
                        Connected = ConnectToBroker(connectParams, serverSplit(0), CInt(serverSplit(1)), False)
                    End If
                End If
            Else
                Connected = ConnectToBroker(connectParams, gAuftrag.ServerName, 1883, False)
            End If

            If Connected = False Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "not connected", 401, MyArray)
                Exit Sub
            End If

        ElseIf ServerRefusedConnection Then
            ' a refused connect is tried again on the job after the next
            ServerRefusedConnection = False
        End If

        ' Runs on every connected job and is the only place incoming packets are read. The
        ' CONNACK, received values and QoS acknowledgements are therefore handled only when jobs
        ' are called, and right after connecting the CONNACK may not have arrived yet.
        checkStreamForData()

        ' Until a CONNACK with return code 0 has been processed, jobs report done without reading
        ' or writing anything.
        If CONNACK_received Then

            'Auftragstypen berechnen, datenbereich berechnen...
            Dim QoS As Byte = 0
            Dim iDatenbereich As Boolean = False
            ' Datenbereich 0 to 2 select QoS 0, 1 or 2 with the retain flag set; 3 to 5 select the
            ' same QoS levels without retain. For example, 4 publishes with QoS 1, not retained.
            ' Any other value keeps QoS 0 and no retain. Reads use only the QoS, for the
            ' subscription.
            Select Case gAuftrag.Datenbereich
                Case 0
                    QoS = 0
                    iDatenbereich = True
                Case 1
                    QoS = 1
                    iDatenbereich = True
                Case 2
                    QoS = 2
                    iDatenbereich = True
                Case 3
                    QoS = 0
                    iDatenbereich = False
                Case 4
                    QoS = 1
                    iDatenbereich = False
                Case 5
                    QoS = 2
                    iDatenbereich = False
            End Select

            Select Case gAuftrag.Auftragstyp
                Case 2
                    'Lesen
                    Dim value As String = ""
                    Dim result As Boolean = False
                    ' GlobalName is the MQTT topic, and TopicValues holds the last payload
                    ' received for it.
                    result = TopicValues.TryGetValue(gAuftrag.GlobalName, value)
                    If result Then 'Topic exists
                        If FillMyArrayMatchingDataType(gAuftrag.VarTyp, value) Then
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "couldn't match received string to VDF VarType", 600, MyArray)
                        End If
                    Else 'if the topic doesnt Exists, subscribe to it, and return "wait"
                        ' The first read of a topic subscribes and reports done with the caller's
                        ' words unchanged. Until a message arrives, later reads find the
                        ' "subscribed" marker and get 0 in word 30.
                        SubscribeToTopic(gAuftrag.GlobalName, QoS)
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    End If
                Case 3
                    'Schreiben
                    Dim dataString As String = getStringForDataType()

                    ' iDatenbereich is passed as the retain flag.
                    If PublishOnTopic(gAuftrag.GlobalName, dataString, QoS, iDatenbereich) = True Then
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error publish", 800, MyArray)
                    End If
                Case Else
                    'unknow order type or sth went wrong, Auftragstype not set
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error Auftrag", 401, MyArray)
            End Select
        Else
            'not connected, but trying again next automation cycle... Be carfule with Connections to the same Server that they arent initiated in parallel!
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
        End If

    End Sub

    ''' <summary>
    ''' Converts a received payload into words starting at MyArray(30) as VarTyp requires and
    ''' returns True on success. On failure it logs a status from 601 to 607 and returns False,
    ''' which the caller reports as error 600. Exceptions inside each case are caught here.
    ''' </summary>
    Private Function FillMyArrayMatchingDataType(ByVal VarTyp As Short, ByVal data As String) As Boolean

        'special case for subscript value is received
        If data = "subscribed" AndAlso (VarTyp <> 6 Or VarTyp <> 8) Then 'don't fill alpha FBs with this value, set empty
            MyArray(30) = 0
            Return True
        End If

        '0 Integer16, 1 Bool, 2 Short, 3 DInt, 4 Word, 5 Real, 6 Alpha >> 3 // 4 // 5
        'A B C D E F G H 
        ' 1 > 8 Bit Wert | 0 > 1 Bit Wert
        '0/0 - 0/7 testbit(i,K,B) // K = 0 - 7 B = index
        Select Case VarTyp
            ' 16-bit integers are clamped to the Short range: "40000" stores 32767 and "-40000"
            ' stores -32768.
            Case 0, 3
                Try
                    If IsNumeric(data) Then
                        Dim Value As Integer = CInt(data)
                        If Value > 32767 Then Value = 32767
                        If Value < -32768 Then Value = -32768
                        MyArray(30) = CShort(Value)
                        Return True
                    Else
                        WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 601)
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 601)
                End Try
            Case 1
                Try
                    If IsNumeric(data) Then
                        ' Any number above 0 counts as true and anything else numeric as false.
                        ' Otherwise only the exact lowercase strings "true" and "false" are
                        ' accepted, so "True" fails with 602.
                        If CInt(data) > 0 Then
                            MyArray(30) = 1
                        Else
                            MyArray(30) = 0
                        End If
                        Return True
                    Else
                        If data = "true" Then
                            MyArray(30) = 1
                            Return True
                        ElseIf data = "false" Then
                            MyArray(30) = 0
                            Return True
                        Else
                            WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 602)
                        End If
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 602)
                End Try
            Case 2
                Try
                    ' Clamped to the byte range: "300" stores 255 and "-5" stores 0.
                    If IsNumeric(data) Then
                        Dim Value As Integer = CInt(data)
                        If Value > 255 Then Value = 255
                        If Value < 0 Then Value = 0
                        MyArray(30) = CShort(Value)
                        Return True
                    Else
                        WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 603)
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 603)
                End Try
            Case 4
                Try
                    ' The 32-bit value is split little-endian into two words, low word in
                    ' MyArray(30) and high word in MyArray(31). For 70000 (hex 11170) that gives
                    ' 4464 and 1.
                    If IsNumeric(data) Then
                        Dim Value As Integer = CInt(data)
                        Dim myBytes() As Byte = BitConverter.GetBytes(Value)
                        For i As Integer = 0 To (myBytes.Length \ 2) - 1
                            MyArray(30 + i) = BitConverter.ToInt16(myBytes, i * 2)
                        Next
                        Return True
                    Else
                        WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 604)
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 604)
                End Try
            Case 5
                Try
                    ' The decimal separator is first changed to the one this machine's culture
                    ' uses, found by formatting 3.14F, so CSng reads both "1.5" and "1,5" as one
                    ' and a half.
                    If IsNumeric(data) Then
                        Dim t As Single = 3.14F
                        If t.ToString().IndexOf(".") > -1 Then
                            data = data.Replace(",", ".")
                        Else
                            data = data.Replace(".", ",")
                        End If

                        Dim Value As Single = CSng(data)
                        ' The four float bytes go into two words as in the 32-bit case: 1.5 (hex
                        ' 3FC00000) yields 0 in MyArray(30) and 16320 in MyArray(31).
                        Dim myBytes() As Byte = BitConverter.GetBytes(Value)
                        For i As Integer = 0 To (myBytes.Length \ 2) - 1 'hier durch 2 waren vorher 4 byte
                            MyArray(30 + i) = BitConverter.ToInt16(myBytes, i * 2)
                        Next
                        Return True
                    Else
                        WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 605)
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 605)
                End Try
            Case 6, 8
                Try
                    ' Strings are padded to an even length so every word holds two characters.
                    ' Each byte pair is then swapped so the first character lands in the high
                    ' byte: "AB" becomes the word hex 4142. Anzahl does not limit the length; more
                    ' than 542 bytes run past MyArray, the exception is logged as 606, and the
                    ' words written before it stay.
                    If (data.Length Mod 2) <> 0 Then 'Fill up with space, to match len % 2
                        data &= " "
                    End If
                    Dim myBytes() As Byte = System.Text.Encoding.Default.GetBytes(data)
                    Dim tmpValue As Byte
                    For i As Int32 = 0 To (myBytes.Length \ 2) - 1
                        tmpValue = myBytes(i * 2)
                        myBytes(i * 2) = myBytes(i * 2 + 1)
                        myBytes(i * 2 + 1) = tmpValue
                        MyArray(30 + i) = BitConverter.ToInt16(myBytes, i * 2)
                    Next
                    Return True
                Catch ex As Exception
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV & " EX:" & ex.ToString(), 606)
                End Try
            Case 7
                Try
                    If IsNumeric(data) Then
                        ' Unsigned 16-bit values are stored by their bit pattern, so "65535"
                        ' becomes -1 in the word. Values outside 0 to 65535 make CUShort throw and
                        ' end in 607.
                        Dim Value As UInt16 = CUShort(data)
                        Dim myBytes() As Byte = BitConverter.GetBytes(Value)
                        MyArray(30) = BitConverter.ToInt16(myBytes, 0)
                        Return True
                    Else
                        WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 607)
                    End If
                Catch
                    WriteStatusMessage("Error matching received DataType to VDFDataType for " & gAuftrag.GR & "/" & gAuftrag.PV, 607)
                End Try
        End Select
        ' Reached for failed conversions and for VarTyp values that have no case.
        Return False
    End Function

    ''' <summary>
    ''' Replaces each German umlaut with its two-letter form; all other characters are left as they
    ''' are.
    ''' </summary>
    Private Function replaceUmlaute(ByVal text As String) As String
        Dim temp As String = text
        temp = temp.Replace("ä", "ae")
        temp = temp.Replace("ö", "oe")
        temp = temp.Replace("ü", "ue")
        temp = temp.Replace("Ä", "Ae")
        temp = temp.Replace("Ö", "Oe")
        temp = temp.Replace("Ü", "Ue")
        Return temp
    End Function

    ''' <summary>
    ''' Reverse of FillMyArrayMatchingDataType, used by write jobs. It reads the current job's value
    ''' words from MyArray(30) onward and returns the payload text, or an empty string for a VarTyp
    ''' with no case.
    ''' </summary>
    Private Function getStringForDataType() As String

        Dim valueToSet As String = ""

        '0 Integer16, 1 Bool, 2 Short, 3 DInt, 4 Word, 5 Real, 6 Alpha >> 3 // 4 // 5
        'A B C D E F G H 
        ' 1 > 8 Bit Wert | 0 > 1 Bit Wert
        '0/0 - 0/7 testbit(i,K,B) // K = 0 - 7 B = index
        Select Case gAuftrag.VarTyp
            Case 0, 3
                ' Types 0 to 3 publish the signed word as decimal text, so a Bool sends the word's
                ' number, for example "1", not "true".
                Return MyArray(30).ToString()
            Case 1
                Return MyArray(30).ToString()
            Case 2
                Return MyArray(30).ToString()
            Case 4
                ' The low word from MyArray(30) and the high word from MyArray(31) are joined back
                ' into an Int32. The array has five bytes, but ToInt32 reads only the first four.
                ' Words 4464 and 1 give "70000".
                Dim myBytes() As Byte = BitConverter.GetBytes(MyArray(30))
                Dim myBytes2() As Byte = BitConverter.GetBytes(MyArray(31))
                Dim myBytes3(4) As Byte
                myBytes.CopyTo(myBytes3, 0)
                myBytes2.CopyTo(myBytes3, 2)
                Return BitConverter.ToInt32(myBytes3, 0).ToString()
            Case 5
                ' Same word order, read as a Single. ToString uses the current culture, and the
                ' separator is then forced to a comma or a dot by punkttokomma.
                Dim myBytes() As Byte = BitConverter.GetBytes(MyArray(30))
                Dim myBytes2() As Byte = BitConverter.GetBytes(MyArray(31))
                Dim myBytes3(4) As Byte
                myBytes.CopyTo(myBytes3, 0)
                myBytes2.CopyTo(myBytes3, 2)
                Dim result As String = BitConverter.ToSingle(myBytes3, 0).ToString()
                If punkttokomma Then
                    result = result.Replace(".", ",")
                Else
                    result = result.Replace(",", ".")
                End If
                Return result
            Case 6, 8
                ' for Ansi-Strings every short has to be shifted by 8 bit and hex map to byte array
                Dim fullBytes(gAuftrag.Anzahl * 2 - 1) As Byte
                For i As Integer = 0 To gAuftrag.Anzahl - 1
                    Dim myBytes() As Byte = BitConverter.GetBytes(MyArray(30 + i))
                    fullBytes(i * 2) = myBytes(1)
                    fullBytes(i * 2 + 1) = myBytes(0)
                Next
                Return System.Text.Encoding.ASCII.GetString(fullBytes, 0, fullBytes.Length).Trim()
            Case 7
                ' Reads the signed word as unsigned, so -1 publishes "65535".
                Return BitConverter.ToUInt16(BitConverter.GetBytes(MyArray(30)), 0).ToString()
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Sends DISCONNECT and closes the connection. Every exception, including a thread abort, is
    ''' swallowed, so shutdown always returns to the host.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit As Short()) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

        Try

            Try
                DisconnectBroker()
            Catch ex As Exception

            End Try

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads DRANETRA_89.INI from the folder of the executing assembly's first module. Each line is
    ''' key:value, and keys are compared trimmed and lowercased. Only punkttokomma (1 means comma)
    ''' and updateimmediate (0 means off) change settings. A missing file, or one of those keys
    ''' without a value, ends parsing silently and keeps the settings already read.
    ''' </summary>
    Private Sub readIni()

        Dim strToken As String = ""
        Dim strValue As String = ""
        Dim poss As Integer = 0
        Dim p_szLine As String = ""


        Try

            Dim fullpath As String = ""
            fullpath = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName

            Dim path As String = ""
            path = System.IO.Path.GetDirectoryName(fullpath)
            If (Not path.EndsWith(IO.Path.DirectorySeparatorChar)) Then
                path += IO.Path.DirectorySeparatorChar
            End If

            Dim reader As New StreamReader(path & "DRANETRA_89.INI")
            Dim mliText As String = reader.ReadToEnd.Trim()
            reader.Close()

            If mliText.Length > 0 Then
                Dim iniLines As String()
                ' Splitting only at CR leaves each LF at the start of the next line; the Trim on
                ' the key removes it.
                iniLines = mliText.Split(vbCr(0))
                Dim lineArray As String()
                For Each line As String In iniLines
                    lineArray = line.Split(":"c)
                    Select Case lineArray(0).Trim().ToLower()
                        Case "willtopic"
                            Continue For
                        Case "willmsg"
                            Continue For
                        Case "willqoS"
                            Continue For
                        Case "punkttokomma"
                            If IsNumeric(lineArray(1)) Then
                                If CInt(lineArray(1)) = 1 Then
                                    punkttokomma = True
                                Else
                                    punkttokomma = False
                                End If
                            End If
                        Case "resendmsgtime"
                            If IsNumeric(lineArray(1)) Then
                            End If

                        Case "updateimmediate"
                            If IsNumeric(lineArray(1)) Then
                                If CInt(lineArray(1)) = 0 Then
                                    refreshValuesImmidiatley = False
                                Else
                                    refreshValuesImmidiatley = True
                                End If
                            End If

                    End Select
                Next
            End If

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' XORs each character's UTF-16 code with a fixed key, so applying it twice gives back the
    ''' original text. It decodes the third Chr(255)-separated field of the topic name and returns
    ''' Nothing on any exception.
    ''' </summary>
    Function XOREncryptDecrypt(ByVal s As String) As String
        Try
            Dim Key As Integer = 129
            Dim encrypted As System.Text.StringBuilder = New System.Text.StringBuilder(s)
            Dim decrypted As System.Text.StringBuilder = New System.Text.StringBuilder(s.Length)
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = encrypted(i)
                c = ChrW(AscW(c) Xor Key)
                decrypted.Append(c)
            Next
            Return decrypted.ToString
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

#Region "private Functions"

    ''' <summary>
    ''' Forwards a message to the host's DRANETRA_Fehler together with the current job's words. Code
    ''' 0 is informational and goes out only in debug mode, while any positive code always goes out.
    ''' HostCallBack must be set before the first call.
    ''' </summary>
    Private Sub WriteStatusMessage(ByVal text As String, ByVal errorCode As Short)
        'errorCode 1-99 == MQTT related and temporary
        'errorCode 100-250 == MQTT connectivity

        'general
        '400 - CONNECT authorization
        '401 - CONNECT timeout
        '402 - CONNECT timeout

        'read
        '600 - VDF2MQTT datatype 
        '601 - Integer16
        '602 - Bool
        '603 - Short, UInt8
        '604 - DInt, UInt32 
        '605 - Real
        '606 - ALPHA
        '607 - UInt16

        'write
        '800 - VDF2MQTT datatype 
        '801 - Integer16
        '802 - Bool
        '803 - Short, UInt8
        '804 - DInt, UInt32 
        '805 - Real
        '806 - ALPHA 
        '807 - UInt16

        If DebugMode Or errorCode > 0 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, text, errorCode, MyArray)
        End If

    End Sub

    ''' <summary>
    ''' Encodes a length in MQTT's variable-length form: seven bits per byte, lowest first, with bit
    ''' 7 marking that another byte follows. 321 gives 193 then 2. The result always has five slots,
    ''' and unused slots stay 0, which the C functions use to tell how many bytes to insert.
    ''' </summary>
    Private Function getRemainingLength(ByVal byteCount As Integer) As Byte()
        Dim bytes(4) As Byte

        Dim i As Integer = 0
        Do
            Dim digit As Integer = byteCount Mod 128
            byteCount \= 128
            If byteCount > 0 Then digit += 128
            bytes(i) = digit
            i += 1
        Loop While byteCount > 0

        Return bytes
    End Function

    ''' <summary>
    ''' Decodes UTF-8 starting at start. A length of 0 or less decodes everything from start to the
    ''' end of the buffer.
    ''' </summary>
    Private Function getTextFromBuffer(ByVal buffer As Byte(), ByVal start As Integer, Optional ByVal length As Integer = -1) As String

        If length > 0 Then
            Return System.Text.Encoding.UTF8.GetString(buffer, start, length)
        Else
            Return System.Text.Encoding.UTF8.GetString(buffer, start, buffer.Length - start)
        End If

    End Function

#End Region

#Region "SSL / TCP Verbindung"

    ''' <summary>
    ''' TLS callback that accepts the broker certificate only when .NET reports no policy errors. A
    ''' name mismatch, an untrusted chain or a missing certificate therefore makes
    ''' AuthenticateAsClient fail.
    ''' </summary>
    Public Shared Function ValidateServerCertificate(
      ByVal sender As Object,
      ByVal certificate As X509Certificate,
      ByVal chain As X509Chain,
      ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        If sslPolicyErrors = SslPolicyErrors.None Then
            Return True
        End If

        ' Do not allow this client to communicate with unauthenticated servers.
        Return False
    End Function

    ''' <summary>
    ''' Opens the TCP connection, wraps it in TLS if asked, and writes the CONNECT packet. It does
    ''' not wait for CONNACK, which checkStreamForData handles later. On failure it returns False
    ''' and reports status 401, 402 or 403.
    ''' </summary>
    Private Function ConnectToBroker(ByVal connectionParams As ConnectParam, ByVal IP As String, ByVal Port As Integer, ByVal useEncryption As Boolean) As Boolean
        'Connect to IP:Port
        Dim connectBytes() As Byte = CConnect(connectionParams)

        Try
            ' Any earlier client is closed first, and errors while closing are ignored because the
            ' old connection may already be dead.
            If Not TCPClient Is Nothing Then
                'if client already exists, close open stream and connectioon
                Try
                    Stream.Close()
                Catch

                End Try
                Try
                    TCPClient.Close()
                Catch

                End Try
            End If
            TCPClient = Nothing

            'TCPclient will wait for remote host
            TCPClient = New TcpClient
            TCPClient.Connect(IP, Port)
            useSSL = useEncryption
        Catch ex As Exception
            WriteStatusMessage("Error Connecting to: " & IP & ":" & Port, 401)
            Return False
        End Try

        Try

            If useEncryption Then
                Try
                    SSLStream = New SslStream(TCPClient.GetStream(), False, AddressOf ValidateServerCertificate, Nothing)
                    ' IP is also the host name checked against the certificate, so a broker
                    ' addressed by a raw IP address needs a certificate valid for that address.
                    SSLStream.AuthenticateAsClient(IP)
                    SSLStream.WriteTimeout = 1000

                    'send command
                    SSLStream.Write(connectBytes, 0, connectBytes.Length)
                    SSLStream.Flush()
                Catch ex As Exception
                    WriteStatusMessage("Error Connecting to: " & IP & ":" & Port & " via SSL/TLS: " & ex.Message, 403)
                    Return False
                End Try
            Else
                'get the stream
                Stream = TCPClient.GetStream()

                'send command
                Stream.Write(connectBytes, 0, connectBytes.Length)
                Stream.Flush()
            End If
            ' The topic cache and pending QoS messages start empty on each successful connect, so
            ' after a reconnect every read subscribes again because its topic is no longer cached.
            TopicValues = New Dictionary(Of String, String)
            QoSMessageState = New Dictionary(Of Integer, QoSMessage)
            LastPing = System.DateTime.Now
            WriteStatusMessage("CONNECTED to " & IP & " C.ID =" & connectionParams.clientIdInt, 0)
        Catch ex As Exception
            WriteStatusMessage("Error Connecting to: " & IP & ":" & Port & ", couldn't get Stream: " & ex.ToString(), 402)
            Return False
        End Try

        Return True 'connect successful
    End Function

    ''' <summary>
    ''' Sends DISCONNECT if the socket is still connected, then closes the stream and the client;
    ''' the Finally clears both references in every case. It returns True on every path, and
    ''' Connected and CONNACK_received keep their values.
    ''' </summary>
    Private Function DisconnectBroker() As Boolean
        Dim DisconnectBytes() As Byte = CDisconnect()
        Try
            BeendenFlagThread = True
            If TCPClient IsNot Nothing AndAlso TCPClient.Connected Then
                Try
                    If useSSL Then
                        SSLStream.Write(DisconnectBytes, 0, DisconnectBytes.Length)
                        SSLStream.Flush()
                    Else
                        Stream.Write(DisconnectBytes, 0, DisconnectBytes.Length)
                        Stream.Flush()
                    End If
                Catch
                End Try
                Try
                    If useSSL Then
                        SSLStream.Close()
                    Else
                        Stream.Close()
                    End If
                Catch
                End Try
                TCPClient.Close()
                Stream = Nothing
                TCPClient = Nothing
                Return True
            End If
            Return True 'already disconnected
        Catch
        Finally
            Stream = Nothing
            TCPClient = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The packet identifier comes from the cache size and runs from 1 to 255: with 3 cached topics
    ''' it is 4. The marker is added only after a successful send, so a failed subscribe is tried
    ''' again by the next read job.
    ''' </summary>
    Private Sub SubscribeToTopic(ByVal topic As String, ByVal Qos As Byte)
        Dim commandBytes As Byte() = CSubscribe(topic, (TopicValues.Count Mod 255) + 1, Qos)
        If ExecuteCommand(commandBytes) Then
            If Not TopicValues.ContainsKey(topic) Then
                TopicValues.Add(topic, "subscribed")
                WriteStatusMessage("Subscribed to Topic: " & topic, 0)
            End If
        Else
            WriteStatusMessage("Failed subscribing to Topic: " & topic, 101)
        End If
    End Sub

    ''' <summary>
    ''' Builds the PUBLISH first so CPublish can assign the packet identifier. For QoS 1 and 2 the
    ''' message is recorded under that identifier before sending, and PUBACK or PUBCOMP in
    ''' dataReceived removes it. The payload is sent trimmed, but cached and recorded as given.
    ''' </summary>
    Private Function PublishOnTopic(ByVal topic As String, ByVal payload As String, ByVal QoS As Byte, ByVal retain As Boolean) As Boolean
        Dim usedMsgIdent As Integer = -1
        Dim commandBytes As Byte() = CPublish(topic, payload.Trim(), QoS, retain, usedMsgIdent)
        ' Only topics already in the cache are updated, so writing to a topic that was never read
        ' does not start caching it.
        If refreshValuesImmidiatley AndAlso TopicValues.ContainsKey(topic) Then
            TopicValues.Item(topic) = payload
        End If

        Select Case QoS
            Case 1
                Dim newQosMessage As New QoSMessage
                newQosMessage.level = 1
                newQosMessage.topic = topic
                newQosMessage.message = payload
                newQosMessage.QoSState = 0
                ' An identifier reused after the counter wraps replaces the older entry.
                If Not QoSMessageState.ContainsKey(usedMsgIdent) Then
                    QoSMessageState.Add(usedMsgIdent, newQosMessage)
                Else
                    QoSMessageState(usedMsgIdent) = newQosMessage
                End If
            Case 2
                Dim newQosMessage As New QoSMessage
                newQosMessage.level = 2
                newQosMessage.topic = topic
                newQosMessage.message = payload
                newQosMessage.QoSState = 0
                If Not QoSMessageState.ContainsKey(usedMsgIdent) Then
                    QoSMessageState.Add(usedMsgIdent, newQosMessage)
                Else
                    QoSMessageState(usedMsgIdent) = newQosMessage
                End If
        End Select

        If ExecuteCommand(commandBytes) Then
            WriteStatusMessage("[PUBLISH QoS " & QoS & "] " & topic & ": #" & payload.TrimEnd() & "#", 0)
            Return True
        Else
            WriteStatusMessage("[PUBLISH] Error writing to " & topic & ": " & payload, 102)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Acknowledges a received QoS 1 PUBLISH. Like the three senders below, it returns False
    ''' without logging when the write fails.
    ''' </summary>
    Private Function Send_PUBACK(ByVal msgidentifier As Integer) As Boolean
        Dim commandBytes As Byte() = CPuback(msgidentifier)
        If ExecuteCommand(commandBytes) Then
            WriteStatusMessage("Send PUBACK ID: " & msgidentifier, 0)
            Return True
        Else
            'error sending puback
            Return False
        End If
    End Function

    ''' <summary>
    ''' First reply to a received QoS 2 PUBLISH; the broker then sends PUBREL, which dataReceived
    ''' answers through Send_PUBCOMP.
    ''' </summary>
    Private Function Send_PUBREC(ByVal msgidentifier As Integer) As Boolean
        Dim commandBytes As Byte() = CPubrec(msgidentifier)
        If ExecuteCommand(commandBytes) Then
            WriteStatusMessage("Send PUBREC ID: " & msgidentifier, 0)
            Return True
        Else
            'error sending pubrec
            Return False
        End If
    End Function

    ''' <summary>
    ''' Answers the broker's PUBREC for a message this client published with QoS 2.
    ''' </summary>
    Private Function Send_PUBREL(ByVal msgidentifier As Integer) As Boolean
        Dim commandBytes As Byte() = CPubrel(msgidentifier)
        If ExecuteCommand(commandBytes) Then
            WriteStatusMessage("Send PUBREL ID: " & msgidentifier, 0)
            Return True
        Else
            'error sending pubrel
            Return False
        End If
    End Function

    ''' <summary>
    ''' Final step of the QoS 2 exchange for a message received from the broker.
    ''' </summary>
    Private Function Send_PUBCOMP(ByVal msgidentifier As Integer) As Boolean
        Dim commandBytes As Byte() = CPubcomp(msgidentifier)
        If ExecuteCommand(commandBytes) Then
            WriteStatusMessage("Send PUBCOMP ID: " & msgidentifier, 0)
            Return True
        Else
            'error sending pubcomp
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a successful write resets LastPing, so while the connection fails a ping is tried again
    ''' on every job.
    ''' </summary>
    Private Function Ping() As Boolean
        Dim pingBytes As Byte() = CPingreq()
        If ExecuteCommand(pingBytes) Then
            LastPing = DateTime.Now
            WriteStatusMessage("Send PINGREQ", 0)
            Return True
        Else
            Return False
        End If
    End Function

    'Sends all commands to broker
    Private Function ExecuteCommand(ByVal SendBytes As Byte()) As Boolean
        ' A decimal byte dump for the debug log, built for every packet even when debug output is
        ' off.
        Dim rawstr As String = ""
        For Each b As Byte In SendBytes
            rawstr &= " " & b
        Next

        If Not TCPClient Is Nothing AndAlso TCPClient.Connected Then
            'get the stream
            If useSSL Then
                Try
                    WriteStatusMessage("SSL RAW --> " & rawstr, 0)
                    'send command
                    SSLStream.Write(SendBytes, 0, SendBytes.Length)
                    SSLStream.Flush()
                Catch ex As IO.IOException
                    Connected = False
                    WriteStatusMessage("Execute IO EX SSL " & ex.ToString, 900)
                    Return False
                Catch ex As Exception
                    WriteStatusMessage("Execute EX SSL " & ex.ToString, 900)
                    Return False
                End Try
            Else
                Try
                    WriteStatusMessage("RAW --> " & rawstr, 0)
                    'send command
                    Stream.Write(SendBytes, 0, SendBytes.Length)
                    Stream.Flush()
                Catch ex As IO.IOException
                    Connected = False
                    WriteStatusMessage("Execute IO EX " & ex.ToString, 900)
                    Return False
                Catch ex As Exception
                    WriteStatusMessage("Execute EX " & ex.ToString, 900)
                    Return False
                End Try
            End If

        Else
            Return False
        End If
        Return True
    End Function

    'parses received data
    Private Sub dataReceived(ByVal buffer As Byte(), ByVal packettype As Byte, ByVal flags As Byte, ByVal remaininglength As Integer, ByVal endOfHeader As Byte)

        Select Case packettype
            Case ControlPacketType.CONNACK
                ' A valid CONNACK has a one-byte length of exactly 2, and its second byte is the
                ' return code. Codes 1 to 5 set ServerRefusedConnection so the next job skips
                ' connecting; codes above 5 change nothing.
                If endOfHeader = 2 And remaininglength = 2 Then
                    Dim acknowledge As Byte = buffer(endOfHeader)
                    Select Case buffer(endOfHeader + 1)
                        Case 0
                            WriteStatusMessage("[r] -->  0x00 Connection Accepted", 0)
                            CONNACK_received = True
                        Case 1
                            WriteStatusMessage("[r] -->  0x01 Connection Refused, unacceptable protocol version", 410)
                            Connected = False
                            ServerRefusedConnection = True
                        Case 2
                            WriteStatusMessage("[r] -->  0x02 Connection Refused, identifier rejected", 411)
                            Connected = False
                            ServerRefusedConnection = True
                        Case 3
                            WriteStatusMessage("[r] -->  0x03 Connection Refused, Server unavailable", 412)
                            Connected = False
                            ServerRefusedConnection = True
                        Case 4
                            WriteStatusMessage("[r] -->  0x04 Connection Refused, bad user name or password", 413)
                            Connected = False
                            ServerRefusedConnection = True
                        Case 5
                            WriteStatusMessage("[r] -->  0x05 Connection Refused, not authorized", 414)
                            Connected = False
                            ServerRefusedConnection = True
                    End Select
                Else
                    WriteStatusMessage("Error reading, malformed connack", 409)
                End If

            Case ControlPacketType.PUBLISH
                ' The topic length is two big-endian bytes. For QoS 1, topic "a/b" and payload
                ' "42", the remaining length is 9 (2 length bytes, 3 topic, 2 identifier, 2
                ' payload), so the payload length is 9 - 2 - 3 - 2 = 2.
                Dim topicNameLength As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                Dim topicName As String = getTextFromBuffer(buffer, endOfHeader + 2, topicNameLength)
                Dim QoS As Int32 = 0
                ' Flag bit 1 means QoS 1 and bit 2 means QoS 2; bit 2 is checked last and wins.
                ' Retain and DUP bits are ignored.
                If (flags And &H2) Then QoS = 1
                If (flags And &H4) Then QoS = 2
                Dim value As String = ""
                Dim messageID As Int32 = -1
                If QoS = 1 Or QoS = 2 Then
                    messageID = buffer(endOfHeader + 2 + topicNameLength + 1) + buffer(endOfHeader + 2 + topicNameLength) * 256
                    value = getTextFromBuffer(buffer, endOfHeader + 4 + topicNameLength, remaininglength - 2 - topicNameLength - 2)
                Else
                    value = getTextFromBuffer(buffer, endOfHeader + 2 + topicNameLength, remaininglength - 2 - topicNameLength)
                End If
                ' Every received topic is cached, even one this client did not subscribe to, and
                ' each new message overwrites the previous value.
                If TopicValues.ContainsKey(topicName) Then
                    TopicValues.Item(topicName) = value.Trim()
                Else
                    TopicValues.Add(topicName, value.Trim())
                End If

                If messageID = -1 Then
                    WriteStatusMessage("[RECEIVED QoS " & QoS & "] #" & topicName & "#: #" & value & "#", 0)
                Else
                    WriteStatusMessage("[RECEIVED QoS " & QoS & "] ID: " & messageID & ", #" & topicName & "#: #" & value & "#", 0)
                End If

                Select Case QoS
                    Case 1
                        ' Identifier 0 is never acknowledged.
                        If messageID > 0 Then Send_PUBACK(messageID)
                    Case 2
                        If messageID > 0 Then Send_PUBREC(messageID)
                End Select

            Case ControlPacketType.PUBACK
                ' The broker's acknowledgement of a QoS 1 publish ends tracking of that
                ' identifier.
                Dim messageID As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                WriteStatusMessage("RECEIVED PUBACK ID: " & messageID, 0)
                If QoSMessageState.ContainsKey(messageID) Then
                    QoSMessageState.Remove(messageID)
                End If

            Case ControlPacketType.PUBREC
                Dim messageID As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                Dim retrievedQosMessage As New QoSMessage

                WriteStatusMessage("RECEIVED PUBREC ID: " & messageID, 0)
                ' TryGetValue returns a copy of the structure, so the changed state has to be
                ' stored back. PUBREL is sent even for identifiers that are not being tracked.
                If QoSMessageState.TryGetValue(messageID, retrievedQosMessage) Then
                    retrievedQosMessage.QoSState = 1
                    QoSMessageState(messageID) = retrievedQosMessage
                End If
                If messageID > 0 Then Send_PUBREL(messageID)

            Case ControlPacketType.PUBREL
                ' The broker releases a QoS 2 message received earlier, and PUBCOMP closes the
                ' exchange. No state is kept here for received QoS 2 messages.
                Dim messageID As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                WriteStatusMessage("RECEIVED PUBREL ID: " & messageID, 0)
                If messageID > 0 Then Send_PUBCOMP(messageID)

            Case ControlPacketType.PUBCOMP
                Dim messageID As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                WriteStatusMessage("RECEIVED PUBCOMP ID: " & messageID, 0)
                If QoSMessageState.ContainsKey(messageID) Then
                    QoSMessageState.Remove(messageID)
                End If

            Case ControlPacketType.SUBACK
                Dim messageID As Int32 = buffer(endOfHeader + 1) + buffer(endOfHeader) * 256
                ' Only the first return code is read, which matches the single topic per
                ' SUBSCRIBE. Codes 0 to 2 are granted QoS levels, and anything else is logged as
                ' error 100 with the packet identifier.
                Dim value As Int32 = CInt(buffer(endOfHeader + 2))
                Select Case value
                    Case 0
                    Case 1
                    Case 2
                    Case Else
                        WriteStatusMessage("error subscribing to topic: " & messageID, 100)
                End Select

            Case ControlPacketType.UNSUBACK
                ' possible future feature

            Case ControlPacketType.PINGRESP
                WriteStatusMessage("RECEIVED PINGRESP", 0)

            Case Else
                ' Any other type, including ones a broker does not send such as CONNECT, is logged
                ' with code 99.
                WriteStatusMessage("Error reading, unknown ControlPacketType: " & packettype, 99)

        End Select

    End Sub

    'should automatically get called by Automatisierungstelegramm, will check if there is any message available
    Private Sub checkStreamForData()

        Try
            'Connected == TRUE
            If Connected Then
                If useSSL Then
                    Try
                        ' TLS path: one read fills up to 10001 bytes, which may hold several
                        ' packets or only part of one; the loop below takes packets off the front.
                        Dim Buffer(10000) As Byte
                        Dim startindex As Integer = 0
                        NumberAsyncReadBytes = 0
                        ' Available counts raw socket bytes, which under TLS include record
                        ' overhead, so it only tells whether anything has arrived.
                        If TCPClient.Available > 0 Then NumberAsyncReadBytes = SSLStream.Read(Buffer, 0, Buffer.Length)
                        If NumberAsyncReadBytes > 0 Then
                            Dim endOfHeader As Byte
                            Dim remaininglength As Int32
                            Dim ctrlPacketType As Byte
                            Dim packettype As Byte
                            Dim tmpstr As String
                            Dim test As Integer
                            Dim timeout As Int32
                            Do
                                ' The high nibble is the packet type and the low nibble its flags.
                                ' For byte 50 (hex 32) that is PUBLISH (3) with flags 2.
                                ctrlPacketType = BitRangeToInt(Buffer(0), 4, 4)
                                packettype = BitRangeToInt(Buffer(0), 0, 4)

                                If NumberAsyncReadBytes > 1 Then
                                    endOfHeader = 2
                                    ' getLength sets endOfHeader, from 2 to 5, depending on how
                                    ' many length bytes follow the type byte.
                                    remaininglength = getLength(Buffer, endOfHeader)
                                    timeout = 0
                                    ' Reads until the whole packet is buffered. If the wait times
                                    ' out, the packet is not dispatched but is still dropped from
                                    ' the buffer below.
                                    While NumberAsyncReadBytes < remaininglength + endOfHeader
                                        NumberAsyncReadBytes += SSLStream.Read(Buffer, NumberAsyncReadBytes, Buffer.Length - NumberAsyncReadBytes)
                                        Threading.Thread.Sleep(5)
                                        timeout += 1
                                        If timeout > 200 Then
                                            WriteStatusMessage("Error reading SSL, exit while -> timeout", 52)
                                            Exit While
                                        End If 'prevent endless waiting
                                    End While
                                    tmpstr = ""
                                    For test = 0 To NumberAsyncReadBytes - 1
                                        tmpstr = tmpstr & " " & Buffer(test)
                                    Next
                                    WriteStatusMessage("[r] <-- RAW SSL: " & tmpstr, 0)

                                    If NumberAsyncReadBytes >= remaininglength + endOfHeader Then dataReceived(Buffer, ctrlPacketType, packettype, remaininglength, endOfHeader)
                                    startindex = remaininglength + endOfHeader

                                    WriteStatusMessage("[r] <-- index: " & startindex, 0)
                                    ' Moves the rest of the buffer to the front so the next packet
                                    ' starts at index 0. NumberAsyncReadBytes then counts only
                                    ' unprocessed bytes, and the loop ends once it reaches 0.
                                    Array.Copy(Buffer, startindex, Buffer, 0, Buffer.Length - startindex)
                                    NumberAsyncReadBytes = NumberAsyncReadBytes - startindex
                                Else
                                    ' With one buffered byte the length is still unknown, so one
                                    ' more read is made; a read of zero bytes means the stream has
                                    ' ended.
                                    Dim readMore As Integer = SSLStream.Read(Buffer, NumberAsyncReadBytes, Buffer.Length - NumberAsyncReadBytes)
                                    If readMore = 0 Then Exit Do
                                    NumberAsyncReadBytes += readMore
                                End If
                            Loop While NumberAsyncReadBytes > 0

                            NumberAsyncReadBytes = 0
                        End If
                    Catch ex As IO.IOException
                        Connected = False
                        WriteStatusMessage("Error reading SSL, IOEX: " & ex.ToString(), 56)
                    Catch ex As Exception
                        WriteStatusMessage("Error reading SSL, EX: " & ex.ToString(), 51)
                    End Try

                Else
                    Try
                        ' Plain path: at most 10 packets are handled per call, and the rest wait
                        ' for the next job.
                        Dim loopCounter As Int32 = 0
                        While Stream.DataAvailable And loopCounter < 10
                            loopCounter += 1
                            Dim bytes(1) As Byte
                            ' Reads the type byte and the first length byte; the extra single-byte
                            ' read covers a packet that arrived split after its first byte.
                            Dim receivedBytes As Int32 = Stream.Read(bytes, 0, 2) 'read the first two bytes, to see if there is something to read
                            If receivedBytes = 1 Then receivedBytes += Stream.Read(bytes, 1, 1)

                            If receivedBytes > 1 Then
                                Dim ctrlPacketType As Byte = BitRangeToInt(bytes(0), 4, 4)
                                Dim packettype As Byte = BitRangeToInt(bytes(0), 0, 4)

                                Dim endOfHeader As Byte = 2
                                ' Each length byte above 127 announces another one, so the header
                                ' array grows one byte at a time, to at most five bytes.
                                If bytes(1) > 127 Then
                                    ReDim Preserve bytes(2)
                                    receivedBytes += Stream.Read(bytes, 2, 1)
                                    If receivedBytes > 2 AndAlso bytes(2) > 127 Then
                                        ReDim Preserve bytes(3)
                                        receivedBytes += Stream.Read(bytes, 3, 1)
                                        If receivedBytes > 3 AndAlso bytes(3) > 127 Then
                                            ReDim Preserve bytes(4)
                                            receivedBytes += Stream.Read(bytes, 4, 1)
                                        End If
                                    End If
                                End If

                                Dim remaininglength As Int32 = getLength(bytes, endOfHeader)

                                ' Resizing keeps the header and adds room for the rest, so the
                                ' array holds exactly one packet and reading continues right after
                                ' the header. A PINGRESP, with length 0, needs no further read.
                                ReDim Preserve bytes(remaininglength + endOfHeader - 1)

                                Dim timeout As Int32 = 0
                                While receivedBytes < remaininglength + endOfHeader
                                    If Stream.DataAvailable() Then
                                        receivedBytes += Stream.Read(bytes, receivedBytes, bytes.Length - receivedBytes)
                                    End If
                                    Thread.Sleep(5)
                                    timeout += 1
                                    If timeout > 200 Then
                                        WriteStatusMessage("Error reading, exit while -> timeout", 52)
                                        Exit While
                                    End If 'prevent endless waiting
                                End While
                                If receivedBytes >= remaininglength + endOfHeader Then dataReceived(bytes, ctrlPacketType, packettype, remaininglength, endOfHeader)
                            End If

                        End While
                    Catch ex As IO.IOException
                        Connected = False
                        WriteStatusMessage("Error reading, IOEX: " & ex.ToString(), 55)
                    Catch ex As Exception
                        WriteStatusMessage("Error reading, EX: " & ex.ToString(), 53)
                    End Try
                End If
            End If

        Catch ex As Exception
            WriteStatusMessage("Error check: " & ex.ToString(), 54)
        End Try

        ' Keeps the session alive: once more than 59 seconds have passed since the last ping or
        ' connect, and only after a CONNACK, a PINGREQ goes out. Its PINGRESP is read on a later
        ' call.
        If DateTime.Now.Subtract(LastPing).TotalSeconds > 59 And CONNACK_received = True Then
            Ping()
        End If

    End Sub

    ''' <summary>
    ''' Decodes the variable length that starts at Buffer(1) and sets endOfHeader to the index after
    ''' its last byte. Bytes [x, 193, 2] give 65 + 2×128 = 321, with endOfHeader 3.
    ''' </summary>
    Private Function getLength(ByVal Buffer As Byte(), ByRef endOfHeader As Byte) As Integer

        Dim remaininglength As Integer = 0
        Dim tmp As Byte

        'get the length from the two received bytes
        tmp = Buffer(1)
        If tmp > 127 Then
            tmp -= 128
            remaininglength = tmp
            endOfHeader = 3
            tmp = Buffer(2)
            If tmp > 127 Then
                tmp -= 128
                remaininglength += tmp * 128
                endOfHeader = 4
                tmp = Buffer(3)
                If tmp > 127 Then
                    tmp -= 128
                    remaininglength += tmp * 128 ^ 2
                    endOfHeader = 5
                    tmp = Buffer(4)
                    remaininglength += tmp * 128 ^ 3
                Else
                    remaininglength += tmp * 128 ^ 2
                End If
            Else
                remaininglength += tmp * 128
            End If
        Else
            remaininglength = tmp
            endOfHeader = 2
        End If

        Return remaininglength
    End Function

    ''' <summary>
    ''' Returns length bits of value starting at bit start, shifted down to bit 0. Start 4 and
    ''' length 4 on hex 32 give 3.
    ''' </summary>
    Private Function BitRangeToInt(ByVal value As Byte, ByVal start As Byte, ByVal length As Byte) As Byte
        Dim cvalue As Byte = 0
        For i As Integer = start To start + length - 1
            If value And Math.Pow(2, i) Then
                cvalue += Math.Pow(2, i - start)
            End If
        Next
        Return cvalue
    End Function

#Region "MQTT Commands"

    ''' <summary>
    ''' Builds a CONNECT for protocol name MQTT, level 4. The order is fixed header, protocol name,
    ''' level, flag byte and keep-alive, then client id, will topic and message, user name and
    ''' password. Each string is preceded by its big-endian UTF-8 byte count, and the remaining
    ''' length is computed last and inserted after the first byte.
    ''' </summary>
    Private Function CConnect(ByVal connectParameter As ConnectParam) As Byte()
        'HEADER
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H10)       '00010000 = HEX10 CONNECT COMMAND
        ' This zero stays in the packet as the high byte of the protocol name length, with the 4
        ' below as its low byte; the real remaining length is later inserted in front of it.
        message.Add(&H0)        ' special light broker configuration, one byte cheated

        message.Add(4)          'Protocol Name Length 
        message.Add(Encoding.ASCII.GetBytes("M").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("Q").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("T").GetValue(0))
        message.Add(Encoding.ASCII.GetBytes("T").GetValue(0))
        'Kontext Flag
        message.Add(4)
        Dim tempKontextByte As Integer = 0  'Bit 0 Reserved - must be set to null

        ' Only Nothing clears the user-name and password flags; an empty string sets them and
        ' sends a zero-length field.
        If Not connectParameter.UserNameInt Is Nothing Then
            tempKontextByte += 128          'Bit 7 - 0 No name in Payload - 1 Name in Payload
        End If

        If Not connectParameter.PWInt Is Nothing Then
            tempKontextByte += 64           'Bit 6 - 0 No Password in Payload - 1 Password in Payload
        End If

        If connectParameter.WillFlagInt Then
            If connectParameter.WillRetainInt Then
                tempKontextByte += 32       'Bit 5 - 0 No Retain for Last Will - 1 Last Will is retained
            End If
            If connectParameter.WillQoSInt = 2 Then
                tempKontextByte += &H10     'Bit 4-3 defines QoS for Last Will
            End If
            If connectParameter.WillQoSInt = 1 Then
                tempKontextByte += &H8      'Bit 4-3 defines QoS for Last Will
            End If
            tempKontextByte += 4            'Bit 2 Last Mesage is Last Will
        End If

        If connectParameter.cleanSessionInt Then
            tempKontextByte += 2            'Bit 1 Clean Session
        End If

        'Bit 0 has to be 0 for connect


        message.Add(tempKontextByte)
        'Keep Alive Timer
        message.Add(0)
        ' Keep-alive is sent as high byte 0 with the value as low byte, so only 0 to 255 seconds
        ' fit; a larger value makes the conversion to Byte throw.
        message.Add(connectParameter.keepAliveInt) 'one byte each

        'PAYLOAD
        'Client Identifier ------------------------------------------------  more than one byte for length(of each byte string!)
        Dim CliID As String = connectParameter.clientIdInt
        ' GetBytes of the Int32 count is little-endian, so index 1 is the high byte and index 0
        ' the low byte: a 300-byte id yields 1, 44.
        Dim stringByteArray As Byte() = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(CliID))
        message.Add(stringByteArray(1))
        message.Add(stringByteArray(0))
        message.InsertRange(message.Count, System.Text.Encoding.UTF8.GetBytes(CliID))

        Dim cWillTopic As String = connectParameter.WillTopicInt
        If (connectParameter.WillFlagInt) Then
            'Will Topic
            stringByteArray = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(cWillTopic))
            message.Add(stringByteArray(1))
            message.Add(stringByteArray(0))
            message.AddRange(System.Text.Encoding.UTF8.GetBytes(cWillTopic))
        End If

        Dim cWillMsg As String = connectParameter.WillMessageInt
        If (connectParameter.WillFlagInt) Then
            'Will Message
            stringByteArray = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(cWillMsg))
            message.Add(stringByteArray(1))
            message.Add(stringByteArray(0))
            message.AddRange(System.Text.Encoding.UTF8.GetBytes(cWillMsg))
        End If

        Dim cUsername As String = connectParameter.UserNameInt
        If (Not cUsername Is Nothing) Then
            'Username
            stringByteArray = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(cUsername))
            message.Add(stringByteArray(1))
            message.Add(stringByteArray(0))
            message.AddRange(System.Text.Encoding.UTF8.GetBytes(cUsername))
        End If

        Dim cPasswort As String = connectParameter.PWInt
        If (Not cPasswort Is Nothing) Then
            'Password
            stringByteArray = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(cPasswort))
            message.Add(stringByteArray(1))
            message.Add(stringByteArray(0))
            message.AddRange(System.Text.Encoding.UTF8.GetBytes(cPasswort))
        End If

        'Remaining Length------------------------------------------------------------------
        Dim iLength As Int32 = message.Count - 1
        Dim RemainingLengthBytes(4) As Byte
        RemainingLengthBytes = getRemainingLength(iLength)
        message.Insert(1, RemainingLengthBytes(0))
        If RemainingLengthBytes(1) > 0 Then
            message.Insert(2, RemainingLengthBytes(1))
        End If
        If RemainingLengthBytes(2) > 0 Then
            message.Insert(3, RemainingLengthBytes(2))
        End If

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' DISCONNECT is type 14 in the high nibble, with a remaining length of 0.
    ''' </summary>
    Private Function CDisconnect() As Byte()
        'raw: &HE00
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&HE0)
        message.Add(&H0)

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' Builds a SUBSCRIBE for a single topic; MQTT requires the fixed header flags 0010 for this
    ''' type. QoS values above 2 are sent as 0.
    ''' </summary>
    Private Function CSubscribe(ByVal topic As String, ByVal index As Integer, ByVal QoS As Integer) As Byte()

        'raw: &H82 &H08 &H00 &H01 &H0001 t e s t &H00
        Dim message As New List(Of Byte)
        message.Clear()
        If QoS > 2 Then QoS = 0

        'HEADER
        message.Add(&H82)       '10000010 = HEX82 SUBSCRIBE COMMAND
        ' As in CConnect, this zero stays as the high byte of the packet identifier whose low byte
        ' is index, so identifiers run only from 1 to 255.
        message.Add(&H0)        ' special light broker configuration, one byte cheated

        'Message ID -----------------------------------------------------  not sure if one byte is enough...
        message.Add(CByte(index))

        '1 byte for every char of the topic in mqtt
        Dim stringByteArray As Byte() = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(topic))
        message.Add(stringByteArray(1))
        message.Add(stringByteArray(0))
        message.InsertRange(message.Count, System.Text.Encoding.UTF8.GetBytes(topic))

        'QoS
        message.Add(QoS)

        'Remaining Length------------------------------------------------------------------
        Dim iLength As Int32 = message.Count - 1
        Dim RemainingLengthBytes(4) As Byte
        RemainingLengthBytes = getRemainingLength(iLength)
        message.Insert(1, RemainingLengthBytes(0))
        If RemainingLengthBytes(1) > 0 Then
            message.Insert(2, RemainingLengthBytes(1))
        End If

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' Builds a PUBLISH with the topic, an identifier for QoS 1 and 2, and the UTF-8 payload
    ''' without a length prefix, because the remaining length marks where the payload ends.
    ''' usedMsgIdent is set only for QoS 1 and 2; otherwise it keeps the caller's value.
    ''' </summary>
    Private Function CPublish(ByVal topic As String, ByVal message As String, ByVal QoS As Integer, ByVal retain As Boolean, ByRef usedMsgIdent As Integer) As Byte()
        Dim msg As New List(Of Byte)
        msg.Clear()
        If QoS > 2 Then QoS = 0

        ' Hex 30 is type 3. Adding 1 sets retain, 2 selects QoS 1 and 4 selects QoS 2, so QoS 2
        ' with retain gives hex 35.
        Dim kontext As Integer = &H30
        '30 = 00110000
        'Bit 3 = DUP flag = 0 , No retry

        If retain Then
            kontext += 1
            '00110000
            '       ^       Bit 0  RETAIN
        End If

        If QoS = 1 Then
            kontext += 2
            '00110000
            '      ^^      Bit 2 - 1 QoS
        End If

        If QoS = 2 Then
            kontext += 4
            '00110000
            '     ^       Bit 2 - 1 QoS
        End If

        msg.Add(kontext)

        'variable header
        'TopicName
        Dim stringByteArray As Byte() = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(topic))
        msg.Add(stringByteArray(1))
        msg.Add(stringByteArray(0))
        msg.InsertRange(msg.Count, System.Text.Encoding.UTF8.GetBytes(topic))

        'Message ID -----------------------------------------------------  not sure if one byte is enough...
        If QoS > 0 Then
            ' The identifier is written big-endian, so 300 gives 1, 44. Wrapping at 16000 keeps
            ' identifiers within two bytes and above 0.
            msg.Add(MessagesSend \ 256)
            msg.Add(MessagesSend Mod 256)
            usedMsgIdent = MessagesSend
            MessagesSend += 1
            If MessagesSend > 16000 Then MessagesSend = 1
        End If

        stringByteArray = BitConverter.GetBytes(System.Text.Encoding.UTF8.GetByteCount(message))
        'payload

        msg.InsertRange(msg.Count, System.Text.Encoding.UTF8.GetBytes(message))

        'Remaining Length------------------------------------------------------------------
        Dim iLength As Int32 = msg.Count - 1
        ' Up to four length bytes are inserted, the most MQTT allows.
        Dim RemainingLengthBytes(4) As Byte
        RemainingLengthBytes = getRemainingLength(iLength)
        msg.Insert(1, RemainingLengthBytes(0))
        If RemainingLengthBytes(1) > 0 Then
            msg.Insert(2, RemainingLengthBytes(1))
        End If
        If RemainingLengthBytes(2) > 0 Then
            msg.Insert(3, RemainingLengthBytes(2))
        End If
        If RemainingLengthBytes(3) > 0 Then
            msg.Insert(4, RemainingLengthBytes(3))
        End If

        Dim cMessage(msg.Count - 1) As Byte
        msg.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' Type 4, with remaining length 2 and the identifier written big-endian. b stays 0 for
    ''' identifiers up to 255, so 7 gives 0, 7 and 300 gives 1, 44.
    ''' </summary>
    Private Function CPuback(ByVal messageID As Integer) As Byte()
        'raw: &H40
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H40)
        message.Add(&H2)

        Dim b As Integer
        If messageID > 255 Then
            b = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(CByte(b))
        message.Add(CByte(messageID))

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' Type 5, laid out like CPuback.
    ''' </summary>
    Private Function CPubrec(ByVal messageID As Integer) As Byte()
        'raw: &H50 &H02 &H0001
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H50)
        message.Add(&H2)

        Dim b As Integer
        If messageID > 255 Then
            b = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(CByte(b))
        message.Add(CByte(messageID))

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' PUBREL carries the fixed flags 0010 in its first byte, which MQTT requires for this type;
    ''' otherwise it is laid out like CPuback.
    ''' </summary>
    Private Function CPubrel(ByVal messageID As Integer) As Byte()
        'raw: &H62 &H02 &H0001
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H62)
        message.Add(&H2)

        Dim b As Integer
        If messageID > 255 Then
            b = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(CByte(b))
        message.Add(CByte(messageID))

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' Type 7, laid out like CPuback.
    ''' </summary>
    Private Function CPubcomp(ByVal messageID As Integer) As Byte()
        'raw: &H70 &H02 &H0001
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&H70)
        message.Add(&H2)

        Dim b As Integer
        If messageID > 255 Then
            b = messageID \ 256
            messageID = messageID Mod 256
        End If
        message.Add(CByte(b))
        message.Add(CByte(messageID))

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function

    ''' <summary>
    ''' PINGREQ is type 12 with no variable header and no payload.
    ''' </summary>
    Private Function CPingreq() As Byte()
        'raw: &HC0 &H00
        Dim message As New List(Of Byte)
        message.Clear()
        message.Add(&HC0)
        message.Add(&H0)

        Dim cMessage(message.Count - 1) As Byte
        message.CopyTo(cMessage)
        Return cMessage
    End Function


#End Region
#End Region

    '---------------------------------------------------------------------------
    '-   I M P L E M E N T I E R U N G   V O N   I N T E R F A C E S   --------
    '-------------------------------------------------------------------------------------
    '-   Die im Schnittstellen-Interface enthaltenen Methoden und Properties sind       -
    '-   aus Sicht des Aufrufers einer Klasse durch Konkretisierung des Interfaces       -
    '-   zu implementieren. Hierzu kann entweder die Methode des Interfaces           -
    '-   implementiert werden, oder aber für jede der Interfacemethoden eine weitere -
    '-   Methode eingeführt werden.                                                     -
    '-   Muß insbesondere in anderen Progammiersprachen beachtet werden.                -
    '-   Nur eine äußerst sorgfältige Einhaltung der in den Interface-Methoden         -
    '-   vorgegeben Anforderungen sichert die vollständge Austauschbarkeit der Module  -
    '-   gegeneinander.                                                                 -
    '-------------------------------------------------------------------------------------

#Region "Interface Schnittstellen_Datenaustausch Eigenschaften"

    ''' <summary>
    ''' Host callback used for every status, error and completion report; it must be set before
    ''' DRANETRA_INIT.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

#End Region


    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status


#Region "MQTT2VDF Structures"

    ''' <summary>
    ''' One job as read from iVKKDat. DRANETRA_Auftrag always sets Station to 0 and does not fill
    ''' VarZeit.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure

    Public Structure FehlerStationType
        Dim Status As Int32     'Statusdef 1=kein Fehler / 0=Fehler
        Dim Anzahl As Int32     'Anzahl ist für die "Fehleren" der Station
        Dim fGR As Int32
        Dim fPV As Int32
        Dim fAnz As Int32
    End Structure

    Public Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Int32
        Dim Status As Int32     'Statusdef 1=kein Fehler / 0=Fehler
    End Structure

#End Region

End Class
