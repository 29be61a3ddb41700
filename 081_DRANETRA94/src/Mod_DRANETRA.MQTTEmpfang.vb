' Turns incoming MQTT packets into DRANETRA callback jobs and status text. MQTTDataReceived
' decodes each packet by its control type, updates the client's connection and QoS state, and
' queues acknowledgements on MQTTClient.CommandQ. It hands each PUBLISH topic and payload to
' ParseMQTTMessage. ParseMQTTMessage takes the zone and device from the topic, looks them up in
' Zone_Dict, Device_Dict and Globalname_Dict, and calls Create_CB_Array once for each target it
' finds. Create_CB_Array adds a VDF_VAR to Aufträge_CallBack under a lock. Log text builds up in
' resString, Debug_infos and DRANETRA_DEBUG, and the helpers below convert between Int16 arrays,
' byte arrays and text.
Imports System.IO
Imports System.Text
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlTypes

Partial Module Mod_DRANETRA

    ''' <summary>
    ''' buffer holds the whole packet, and endOfHeader is the index of the first byte after the
    ''' fixed header. Every offset below counts from endOfHeader, and any exception, such as an
    ''' index past the end of a short buffer, is caught and logged with code 1801.
    ''' </summary>
    Private Sub MQTTDataReceived(MQTTClient As MQTT, buffer() As Byte, packettype As Byte, flags As Byte, remaininglength As Integer, endOfHeader As Byte)

        Try

            Select Case packettype

                Case MQTT.ControlPacketType.CONNACK

                    ' A CONNACK is only decoded when its variable header is exactly two bytes
                    ' right after a two-byte fixed header. Any other shape is logged as malformed
                    ' and leaves the client flags as they were.
                    If endOfHeader = 2 And remaininglength = 2 Then

                        ' keepAliveOk is set from the first CONNACK byte but nothing below reads
                        ' it.
                        Dim keepAliveOk As Boolean = buffer(endOfHeader) = 1
                        Dim returnCode As Integer = buffer(endOfHeader + 1)

                        ' Only code 0 sets Connected and CONNACK_received. Codes 1 to 5 mark a
                        ' refusal, each with its own status code from 410 to 414, and any code
                        ' above 5 matches no case and changes nothing.
                        Select Case returnCode

                            Case 0
                                writeStatusMessage("[r] -->  0x00 Connection Accepted", 0)
                                MQTTClient.CONNACK_received = True
                                MQTTClient.Connected = True
                            Case 1
                                writeStatusMessage("[r] -->  0x01 Connection Refused, unacceptable protocol version", 410)
                                MQTTClient.Connected = False
                                MQTTClient.ServerRefusedConnection = True
                            Case 2
                                writeStatusMessage("[r] -->  0x02 Connection Refused, identifier rejected", 411)
                                MQTTClient.Connected = False
                                MQTTClient.ServerRefusedConnection = True
                            Case 3
                                writeStatusMessage("[r] -->  0x03 Connection Refused, Server unavailable", 412)
                                MQTTClient.Connected = False
                                MQTTClient.ServerRefusedConnection = True
                            Case 4
                                writeStatusMessage("[r] -->  0x04 Connection Refused, bad user name or password", 413)
                                MQTTClient.Connected = False
                                MQTTClient.ServerRefusedConnection = True
                            Case 5
                                writeStatusMessage("[r] -->  0x05 Connection Refused, not authorized", 414)
                                MQTTClient.Connected = False
                                MQTTClient.ServerRefusedConnection = True

                        End Select

                    Else
                        writeStatusMessage("Error reading, malformed connack", 409)
                    End If
                Case MQTT.ControlPacketType.PUBLISH

                    ' The topic length is a big-endian 16-bit value, high byte first. For example,
                    ' bytes 0x00 0x0C give 12, so the topic is the 12 UTF-8 bytes starting at
                    ' endOfHeader + 2.
                    Dim TopicLength As Integer = CInt(buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100)
                    Dim theTopic As String = getTextFromBuffer(buffer, endOfHeader + 2, TopicLength)

                    Dim QoS As Integer = 0

                    ' QoS comes from flag bits 1 and 2. Flags 2 gives QoS 1, and flags 4 gives QoS
                    ' 2; if both bits are set (6), the second test wins and QoS is 2.
                    If (flags And 2) <> 0 Then
                        QoS = 1
                    End If

                    If (flags And 4) <> 0 Then
                        QoS = 2
                    End If

                    Dim theMessage As String = ""
                    Dim messageID As Integer = -1

                    ' For QoS 1 or 2, a two-byte packet ID follows the topic, so the payload
                    ' starts two bytes later and is two bytes shorter. For example,
                    ' remaininglength 20 with a 10-byte topic leaves 20-2-10-2 = 6 payload bytes
                    ' at endOfHeader + 14.
                    If QoS = 1 Or QoS = 2 Then
                        messageID = buffer(endOfHeader + 2 + TopicLength + 1) + buffer(endOfHeader + 2 + TopicLength) * &H100
                        theMessage = getTextFromBuffer(buffer, endOfHeader + 4 + TopicLength, remaininglength - 2 - TopicLength - 2)
                    Else
                        theMessage = getTextFromBuffer(buffer, endOfHeader + 2 + TopicLength, remaininglength - 2 - TopicLength)
                    End If

                    ' The payload is parsed before it is logged and acknowledged, so an exception
                    ' inside ParseMQTTMessage is caught there and cannot stop the acknowledgement
                    ' below.
                    ParseMQTTMessage(theTopic, theMessage)

                    If messageID = -1 Then
                        writeStatusMessage("[RECEIVED QoS " & QoS & "] " & theTopic & ": " & theMessage, 0)
                    Else
                        writeStatusMessage("[RECEIVED QoS " & QoS & "] ID: " & messageID & ", " & theTopic & ": " & theMessage, 0)
                    End If

                    ' The acknowledgement is only queued, not sent here. A packet ID of 0 gets no
                    ' PUBACK or PUBREC.
                    Select Case QoS
                        Case 1    'respond with a PUBACK message
                            If messageID > 0 Then
                                Dim pa() As Byte = MQTT.CPuback(messageID)
                                MQTTClient.CommandQ.Enqueue(pa)
                            End If
                        Case 2        'respond with a PUBREC message
                            If messageID > 0 Then
                                Dim pr() As Byte = MQTT.CPubrec(messageID)
                                MQTTClient.CommandQ.Enqueue(pr)
                            End If

                    End Select

                ' The PUBACK packet ID is read big-endian, like the topic length. The matching
                ' entry is removed from QoSMessageState, which ends tracking of an outgoing QoS 1
                ' message, and an unknown ID is only logged.
                Case MQTT.ControlPacketType.PUBACK 'QoS1
                    Dim rec_ID As Integer = buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100
                    writeStatusMessage("RECEIVED PUBACK ID: " & rec_ID, 0)
                    If MQTTClient.QoSMessageState.ContainsKey(rec_ID) Then
                        MQTTClient.QoSMessageState.Remove(rec_ID)
                    End If

                ' In the outgoing QoS 2 flow, a PUBREC sets the tracked message's QoSState to 1
                ' and queues a PUBREL with the same ID. The PUBREL is queued even when the ID is
                ' not tracked, as long as the ID is above 0.
                Case MQTT.ControlPacketType.PUBREC 'QoS2
                    Dim rec_ID As Integer = buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100
                    Dim rec_message As MQTT.QoSMessage = Nothing
                    writeStatusMessage("RECEIVED PUBREC ID: " & rec_ID, 0)
                    If MQTTClient.QoSMessageState.TryGetValue(rec_ID, rec_message) Then
                        rec_message.QoSState = 1
                    End If
                    If rec_ID > 0 Then
                        Dim pr() As Byte = MQTT.CPubrel(rec_ID)
                        MQTTClient.CommandQ.Enqueue(pr)
                    End If

                ' A PUBREL for an incoming QoS 2 message is answered with PUBCOMP when its ID is
                ' above 0, and no other state is changed.
                Case MQTT.ControlPacketType.PUBREL
                    Dim rec_ID As Integer = buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100
                    writeStatusMessage("RECEIVED PUBREL ID: " & rec_ID, 0)
                    If rec_ID > 0 Then
                        Dim pc() As Byte = MQTT.CPubcomp(rec_ID)
                        MQTTClient.CommandQ.Enqueue(pc)
                    End If

                ' PUBCOMP ends the outgoing QoS 2 exchange by removing the tracked entry.
                Case MQTT.ControlPacketType.PUBCOMP
                    Dim rec_ID As Integer = buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100
                    writeStatusMessage("RECEIVED PUBCOMP ID: " & rec_ID, 0)
                    If MQTTClient.QoSMessageState.ContainsKey(rec_ID) Then
                        MQTTClient.QoSMessageState.Remove(rec_ID)
                    End If

                ' Only the first return code of the SUBACK is checked. Values 0 to 2 are granted
                ' QoS levels, and anything else is logged as a failure with code 100. The logged
                ' number is the packet ID, not a topic.
                Case MQTT.ControlPacketType.SUBACK
                    Dim rec_ID As Integer = buffer(endOfHeader + 1) + buffer(endOfHeader) * &H100
                    Dim rec_QoS As Integer = buffer(endOfHeader + 2)
                    writeStatusMessage("suback to topic: " & rec_ID & " QoS=" & rec_QoS, 0)
                    Select Case rec_QoS
                        Case 0
                        Case 1
                        Case 2
                        Case Else 'Failure
                            writeStatusMessage("error subscribing to topic: " & rec_ID, 100)
                    End Select

                Case MQTT.ControlPacketType.PINGRESP
                    writeStatusMessage(System.DateTime.Now.ToLongTimeString & " - RECEIVED PINGRESP", 0)

                ' UNSUBACK is accepted and ignored, so it does not fall through to the
                ' unknown-type error.
                Case MQTT.ControlPacketType.UNSUBACK

                Case Else
                    writeStatusMessage("Error reading, unknown ControlPacketType: " & packettype, 99)

            End Select
        Catch ex As Exception
            writeStatusMessage("error MQTT data received: " & ex.ToString, 1801)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one PUBLISH into callback jobs. The topic selects the targets and the value type, and
    ''' the payload supplies the value; every parse failure is logged, never thrown.
    ''' </summary>
    Private Sub ParseMQTTMessage(Topic As String, message As String)

        Try

            Dim deviceIn As Boolean = Topic.Contains("/devices/")
            Dim Zone_Name As String = ""
            Dim Device_ID As String = ""

            ' Exceptions from extracting the names are swallowed. Zone_Name keeps whatever was
            ' assigned before the failure, and Device_ID stays empty, so the lookups below still
            ' run.
            Try
                Dim z_idx As Integer = Topic.IndexOf("zones/")
                ' The zone name is the text between "zones/" and the next slash. For example,
                ' "x/zones/Kitchen/devices/42/intensity" gives "Kitchen". If no slash follows,
                ' Remove(-1) throws and the catch below handles it.
                Zone_Name = Topic.Substring(z_idx + 6)
                Zone_Name = Zone_Name.Remove(Zone_Name.IndexOf("/"))

                If deviceIn Then

                    Dim dev_idx As Integer = Topic.IndexOf("/devices/")
                    If dev_idx > 0 Then
                        ' The device ID is the text after "/devices/" up to the next slash, so the
                        ' example topic gives "42". Without a later slash, the whole remainder is
                        ' kept.
                        Device_ID = Topic.Substring(dev_idx + 9)
                        Dim slash_idx As Integer = Device_ID.IndexOf("/")
                        If slash_idx > 0 Then
                            Device_ID = Device_ID.Remove(slash_idx)
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try

            Dim _device As PV_Struct = Nothing
            Dim _Zone As PV_Struct = Nothing
            Dim _Globalname As PV_Struct = Nothing

            ' A topic containing "/devices/" is only looked up as a device; otherwise it is only
            ' looked up as a zone. Because of that, the _device Is Nothing checks further down
            ' only matter for the zone case.
            If deviceIn Then
                If Device_Dict.ContainsKey(Device_ID) Then
                    _device = Device_Dict.Item(Device_ID)
                End If
            Else
                ' Zone:
                If Zone_Dict.ContainsKey(Zone_Name) Then
                    _Zone = Zone_Dict.Item(Zone_Name)
                End If
            End If
            ' The global-name lookup uses the full topic string as its key, independently of the
            ' zone or device lookup.
            If Globalname_Dict.ContainsKey(Topic) Then
                _Globalname = Globalname_Dict.Item(Topic)
            End If

            ' The cases are tested in order on the lowercased topic, and the first match wins. A
            ' topic that contains both "activescene" and "intensity" therefore takes the
            ' active-scene branch.
            Select Case True

                Case Topic.ToLower.Contains("activescene")

                    Try
                        ' IsNumeric accepts values such as "3.5", but Int16.TryParse with default
                        ' settings rejects fractions and anything outside -32768..32767. Both
                        ' kinds of input end in error 888.
                        If IsNumeric(message) Then
                            Dim myvalue As Int16
                            If Int16.TryParse(message, myvalue) Then
                                If _Globalname IsNot Nothing Then
                                    writeStatusMessage("1 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 1, New Short() {myvalue})
                                    ' The parsed scene is stored in the global-name entry, and the
                                    ' entry is written back to the dictionary. The outoftune
                                    ' branch reads this stored Wert(0) as the last active scene.
                                    _Globalname.Wert = New Short() {myvalue}
                                    Globalname_Dict.Item(Topic) = _Globalname

                                End If
                                ' Zone and device targets for the scene go to offset 0, the same
                                ' as global names.
                                If (_Zone IsNot Nothing) And (_device Is Nothing) Then
                                    writeStatusMessage("2 Callback event (" & _Zone.GR & "/" & _Zone.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Zone.GR, _Zone.PV, 0, 1, New Short() {myvalue})
                                End If
                                If _device IsNot Nothing Then
                                    writeStatusMessage("3 Callback event (" & _device.GR & "/" & _device.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_device.GR, _device.PV, 0, 1, New Short() {myvalue})
                                End If

                            Else
                                writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                            End If

                        Else
                            writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                        End If
                    Catch ex As Exception
                        writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                    End Try

                Case Topic.ToLower.Contains("outoftune")

                    ' The scene topic is built with a case-sensitive Replace on the original
                    ' topic. Only a lowercase "outoftune" is swapped, while the branch itself
                    ' matched case-insensitively.
                    Dim activeScene_Topic As String = Topic.Replace("outoftune", "activescene")
                    Dim activeScene_value As Integer = 0

                    If Globalname_Dict.ContainsKey(activeScene_Topic) Then
                        Dim _g2 As PV_Struct = Globalname_Dict.Item(activeScene_Topic)
                        If _g2.Wert IsNot Nothing Then
                            activeScene_value = _g2.Wert(0)
                        End If
                    End If

                    ' Only global-name targets get the out-of-tune value. "true" adds 0x100 to the
                    ' last scene, so scene 5 becomes 261, and "false" sends the scene unchanged
                    ' (5). Any other text sends nothing and logs no error.
                    If message.ToLower = "true" Then
                        If _Globalname IsNot Nothing Then
                            writeStatusMessage("1 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & (&H100 + activeScene_value), 0)
                            Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 1, New Short() {CShort(&H100 + activeScene_value)})
                        End If
                    End If
                    If message.ToLower = "false" Then
                        If _Globalname IsNot Nothing Then
                            writeStatusMessage("1 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & activeScene_value, 0)
                            Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 1, New Short() {CShort(activeScene_value)})
                        End If
                    End If

                ' Intensity goes to offset 3 for zones and devices, and to offset 0 for global
                ' names.
                Case Topic.ToLower.Contains("intensity")

                    Try
                        If IsNumeric(message) Then
                            ' The fraction is cut off at the first "." or ",", not rounded. For
                            ' example, "42.7" becomes "42", and "99,9" becomes "99".
                            If message.IndexOf(".") > -1 Then
                                message = message.Remove(message.IndexOf("."))
                            End If
                            If message.IndexOf(",") > -1 Then
                                message = message.Remove(message.IndexOf(","))
                            End If
                            Dim myvalue As Int16
                            If Int16.TryParse(message, myvalue) Then
                                If _Globalname IsNot Nothing Then
                                    writeStatusMessage("4 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 1, New Short() {myvalue})
                                End If
                                If (_Zone IsNot Nothing) And (_device Is Nothing) Then
                                    writeStatusMessage("5 Callback event (" & _Zone.GR & "/" & _Zone.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Zone.GR, _Zone.PV, 3, 1, New Short() {myvalue})
                                End If
                                If _device IsNot Nothing Then
                                    writeStatusMessage("6 Callback event (" & _device.GR & "/" & _device.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_device.GR, _device.PV, 3, 1, New Short() {myvalue})
                                End If
                            Else
                                writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                            End If
                        Else
                            writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                        End If
                    Catch ex As Exception
                        writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                    End Try

                ' Colour must be seven characters, for example "#FF8000". That example becomes red
                ' 255, green 128 and blue 0, and the three values are written as three Int16
                ' values at offset 9 for zones and devices.
                Case Topic.ToLower.Contains("color")

                    If message.Length = 7 Then
                        Try
                            message = message.Replace("#", "")
                            ' The conversion from a string with a "&H" prefix to Integer reads two
                            ' hex digits. Characters that are not hex throw, and the throw is
                            ' logged as 888.
                            Dim ro As Integer = "&H" & message.Substring(0, 2)
                            Dim gr As Integer = "&H" & message.Substring(2, 2)
                            Dim bl As Integer = "&H" & message.Substring(4, 2)

                            If _Globalname IsNot Nothing Then
                                writeStatusMessage("7 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & ro & ", " & gr & ", " & bl, 0)
                                Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 3, New Short() {CType(ro, Short), CType(gr, Short), CType(bl, Short)})
                            End If
                            If (_Zone IsNot Nothing) And (_device Is Nothing) Then
                                writeStatusMessage("8 Callback event (" & _Zone.GR & "/" & _Zone.PV & ") = " & ro & ", " & gr & ", " & bl, 0)
                                Create_CB_Array(_Zone.GR, _Zone.PV, 9, 3, New Short() {CType(ro, Short), CType(gr, Short), CType(bl, Short)})
                            End If
                            If _device IsNot Nothing Then
                                writeStatusMessage("9 Callback event (" & _device.GR & "/" & _device.PV & ") = " & ro & ", " & gr & ", " & bl, 0)
                                Create_CB_Array(_device.GR, _device.PV, 9, 3, New Short() {CType(ro, Short), CType(gr, Short), CType(bl, Short)})
                            End If

                        Catch ex As Exception
                            writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                        End Try
                    Else
                        writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                    End If

                ' Temperature goes to offset 6 for zones and devices and must be a whole number.
                ' "21.5" passes IsNumeric but fails TryParse and is logged as 888.
                Case Topic.ToLower.Contains("temperature")

                    Try
                        If IsNumeric(message) Then
                            Dim myvalue As Int16
                            If Int16.TryParse(message, myvalue) Then
                                If _Globalname IsNot Nothing Then
                                    writeStatusMessage("10 Callback event (" & _Globalname.GR & "/" & _Globalname.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Globalname.GR, _Globalname.PV, 0, 1, New Short() {myvalue})
                                End If
                                If (_Zone IsNot Nothing) And (_device Is Nothing) Then
                                    writeStatusMessage("11 Callback event (" & _Zone.GR & "/" & _Zone.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_Zone.GR, _Zone.PV, 6, 1, New Short() {myvalue})
                                End If
                                If _device IsNot Nothing Then
                                    writeStatusMessage("12 Callback event (" & _device.GR & "/" & _device.PV & ") = " & myvalue, 0)
                                    Create_CB_Array(_device.GR, _device.PV, 6, 1, New Short() {myvalue})
                                End If
                            Else
                                writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                            End If
                        Else
                            writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                        End If
                    Catch ex As Exception
                        writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 888)
                    End Try

                ' Topics matching none of the keywords are logged with code 889, separate from
                ' 888, which is used for payloads that fail to parse.
                Case Else
                    writeStatusMessage("error parsing MQTT message: Topic:" & Topic & ", Message:" & message, 889)
            End Select


        Catch ex As Exception
            writeStatusMessage("error parsing MQTT message: " & ex.ToString, 1800)
        End Try


    End Sub

    ''' <summary>
    ''' A length of 0 or below decodes from start to the end of the buffer. An empty PUBLISH payload
    ''' therefore reads any bytes after start rather than returning an empty string.
    ''' </summary>
    Private Function getTextFromBuffer(buffer() As Byte, start As Integer, Optional length As Integer = -1) As String

        Dim res As String

        If length > 0 Then
            res = Encoding.UTF8.GetString(buffer, start, length)
        Else
            res = Encoding.UTF8.GetString(buffer, start, buffer.Length - start)
        End If

        Return res

    End Function

    ''' <summary>
    ''' Returns length bits of value, starting at bit start, shifted down to bit 0. For example,
    ''' value 180 (binary 10110100) with start 4 and length 2 gives bits 4 and 5, both set, so the
    ''' result is 3.
    ''' </summary>
    Private Function BitRangeToInt(value As Byte, start As Byte, length As Byte) As Byte

        BitRangeToInt = 0

        ' Each set bit at position index adds 2^(index-start) to the result. The arithmetic is
        ' done in Double and narrowed back to Byte.
        For index As Integer = start To CType(start + length, Byte) - 1
            If CBool(value And CLng(Math.Pow(2, CDbl(index)))) Then
                BitRangeToInt += Math.Pow(2, index - start)
            End If
        Next

    End Function

    ''' <summary>
    ''' Logs the HTTPS server certificate's issuer, subject and thumbprint to Debug_infos. The
    ''' connection is accepted only when the platform reports no policy errors.
    ''' </summary>
    Private Function CertValidationHTTPThread(requestMessage As System.Net.Http.HttpRequestMessage,
                                              certificate As System.Security.Cryptography.X509Certificates.X509Certificate2,
                                              chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                              sslErrors As System.Net.Security.SslPolicyErrors) As Boolean
        writeDebug("TLS certificate:" & vbNewLine & certificate.Issuer & vbNewLine & certificate.Subject & vbNewLine & certificate.Thumbprint & vbNewLine & "Cert Errors: " & sslErrors.ToString)
        Return sslErrors = System.Net.Security.SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' Does the same check for the MQTT TLS stream, but writes the certificate details to the
    ''' status text instead of the debug text.
    ''' </summary>
    Private Function CertValidationMQTTThread(Stream As Object,
                                              certificate As System.Security.Cryptography.X509Certificates.X509Certificate2,
                                              chain As System.Security.Cryptography.X509Certificates.X509Chain,
                                              sslErrors As System.Net.Security.SslPolicyErrors) As Boolean
        writeStatusMessage("TLS certificate:" & vbNewLine & certificate.Issuer & vbNewLine & certificate.Subject & vbNewLine & certificate.Thumbprint & vbNewLine & "Cert Errors: " & sslErrors.ToString, 0)
        Return sslErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Debug text is only appended here, with each entry starting on a new line.
    ''' </summary>
    Private Sub writeDebug(text As String)
        Debug_infos = Debug_infos & vbNewLine & text
    End Sub

    ''' <summary>
    ''' Status lines are appended to resString, and a nonzero errorCode is written in front of the
    ''' text.
    ''' </summary>
    Private Sub writeStatusMessage(text As String, errorCode As Integer)

        ' The Integer is used as a Boolean, so any nonzero code, including a negative one, counts
        ' as an error.
        If errorCode Then
            resString = resString & vbNewLine & errorCode & " - " & text
        Else
            resString = resString & vbNewLine & text
        End If

    End Sub

#Region "DRANETRA-Callback-Funktionen"

    ''' <summary>
    ''' Packs one callback job, made of group, process variable, offset, value count and values, and
    ''' queues it for the callback consumer.
    ''' </summary>
    Public Sub Create_CB_Array(ByVal gr As Integer, ByVal pv As Integer, ByVal offset As Integer, ByVal Anzahl As Integer, ByVal Myint16() As Int16)

        Dim auftrag As VDF_VAR = New VDF_VAR()
        auftrag.GR = gr
        auftrag.PV = pv
        auftrag.Offset = offset
        auftrag.Anzahl = Anzahl
        auftrag.Array = Myint16

        ' The lock is taken on the list object itself, so an add here cannot interleave with any
        ' other code that locks Aufträge_CallBack.
        SyncLock Aufträge_CallBack
            Aufträge_CallBack.Add(auftrag)
        End SyncLock

        ' Newest entries go first in DRANETRA_DEBUG. An empty Myint16 would throw here, after the
        ' job has already been queued.
        DRANETRA_DEBUG = "EVENT (" & gr & "/" & pv & "/" & offset & "/" & Anzahl & ") --> " & Myint16(0) & vbNewLine & DRANETRA_DEBUG

    End Sub

    'Allgmeine Konvertierungsfunktionen

    Private Function Int16ArrayToByteArray(ByVal int16Array() As Int16,
                                              Optional ByVal startindex As Integer = 0,
                                              Optional ByVal Anzahl As Integer = 300) As Byte()

        ' Writes Anzahl values, starting at startindex, as two bytes each, high byte first. A zero
        ' byte is replaced by 32, the space code, so a value of 0 becomes two spaces.
        Try
            Dim i As Integer
            ' The upper bound is (Anzahl + startindex) * 2, so only the first Anzahl * 2 bytes are
            ' filled. Any bytes after them stay 0.
            Dim myBytes(0 To (Anzahl + startindex) * 2) As Byte
            Dim j() As Byte

            For i = startindex To Anzahl + startindex - 1
                j = BitConverter.GetBytes(int16Array(i))
                If (CInt(j(0)) = 0) Then j(0) = 32
                If (CInt(j(1)) = 0) Then j(1) = 32
                ' BitConverter gives the low byte first on little-endian systems, so swapping j(1)
                ' and j(0) stores the high byte first.
                myBytes((i - startindex) * 2) = j(1)
                myBytes((i - startindex) * 2 + 1) = j(0)
            Next i
            Int16ArrayToByteArray = myBytes

        Catch ex2 As Exception

            ' If the input array is shorter than startindex + Anzahl, the index error lands here.
            ' The error is placed at the front of resString, and Nothing is returned.
            resString = "EX2: " + ex2.ToString() & vbNewLine & resString
            Int16ArrayToByteArray = Nothing
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Pairs each even-indexed byte with the next byte through B2I and stores the result in order.
    ''' If the byte count is odd, the array is returned without any values filled in.
    ''' </summary>
    Private Function ByteArrayToInt16Array(ByVal Bytes() As Byte)
        ' The upper bound is Bytes.Length / 2, so the array has one more element than there are
        ' byte pairs. That last element stays 0.
        Dim myshortarray((CInt(Bytes.Length / 2)) + 0) As Int16

        If Bytes.Length Mod 2 = 0 Then
            For i As Integer = 0 To CInt((Bytes.Length / 2) - 1)
                Dim myShort As Short = B2I(Bytes((i * 2)), Bytes((i * 2 + 1)))
                myshortarray(i) = myShort
            Next i
        End If
        ByteArrayToInt16Array = myshortarray
    End Function

    ''' <summary>
    ''' Writes value as text into length Int16 slots of array, starting at index. It is the reverse
    ''' of the high-byte-first layout used by Int16ArrayToByteArray.
    ''' </summary>
    Private Function FillTextToInt16Array(ByVal array() As Int16,
                                          ByVal index As Integer,
                                          ByVal length As Integer,
                                          ByVal value As String) As Int16()
        Try

            ' LSet pads value with spaces to length * 2 characters, or cuts it to that length. If
            ' the encoding uses more than one byte for a character, only the first length * 2
            ' bytes are packed.
            Dim bytes As Byte() = Encoding.Default.GetBytes(LSet(value, length * 2))
            For i As Integer = 0 To length - 1
                ' The byte order is swapped before ToInt16, so the first character's byte becomes
                ' the high byte. For example, "AB" gives 0x4142.
                array(index + i) = BitConverter.ToInt16(New Byte() {bytes(i * 2 + 1), bytes(i * 2)}, 0)
            Next i

        Catch ex12 As Exception
            ' If array is too small for index + length, the loop stops at the first slot out of
            ' range. The slots already written are kept and returned.
            resString = "EX12: " + ex12.ToString() & vbNewLine & resString
        End Try

        Return array

    End Function


#End Region



End Module
