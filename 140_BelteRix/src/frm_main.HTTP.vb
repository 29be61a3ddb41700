' Runs the HTTPS session with a REST controller at IP and PortREST. It first checks the licence
' endpoint and then scans once. Afterwards it loops, taking queued Auftrag commands from AuftragsQ
' and turning each into a PUT request. HTTPThreadActive is true while the routine runs, and
' setConnectionStatus reports the link state. The loop ends when beendenFlagHTTP is set;
' beendenFlag decides whether the connection is then reported as down.
Imports System.Drawing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Net.Http
Imports System.Text.Json
Imports System.Text
Imports System.Net.Sockets
Imports CallaRo_server.callaro_structures_1_0_0_3

Partial Public Class frm_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set on entry and cleared at the very end, after both Try blocks, so other code reading
    ''' HTTPThreadActive sees false even if setup throws.
    ''' </summary>
    Private Async Sub HTTPClientHandler()
        HTTPThreadActive = True

        Try
            Using handler As New HttpClientHandler
                ' The handler owns the certificate decision through CertValidation, and the client
                ' built on it shares that handler for every request in this session.
                handler.ServerCertificateCustomValidationCallback = AddressOf CertValidation
                Using client As New HttpClient(handler)
                    Dim response As HttpResponseMessage
                    Dim contentString As String

                    ' The trailing slash keeps the relative path "rest/v1" under the host root,
                    ' and the debug line below also relies on it when it joins BaseAddress and
                    ' "rest/v1".
                    client.BaseAddress = New Uri("https://" & IP & ":" & PortREST & "/")
                    client.DefaultRequestHeaders.Accept.Clear()
                    client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                    ' These default headers apply to every request this client sends. That
                    ' includes the PUT commands that set an absolute RequestUri, so each carries
                    ' the Bearer token.
                    client.DefaultRequestHeaders.Authorization = New System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", Token)

                    ' query the Licence
                    response = Await client.GetAsync("rest/v1")
                    ' Only a success status leads to the licence check, scanning and the command
                    ' loop; otherwise the status code and reason phrase are logged and the method
                    ' goes straight to the disconnect step.
                    If response.IsSuccessStatusCode Then
                        contentString = Await response.Content.ReadAsStringAsync()

                        ' show the result
                        writeDebug("requ: " & client.BaseAddress.ToString & "rest/v1" & vbCrLf & vbCrLf & "resp: " & contentString)

                        ' Parse the JSON response and extract the license status
                        Dim license As LITECOM_REST_License = CType(JsonSerializer.Deserialize(contentString, GetType(LITECOM_REST_License)), LITECOM_REST_License)
                        ' If the licence status is false, no scan or command loop runs; a message
                        ' is logged and the connection is later reported as down.
                        If license.status = True Then
                            setConnectionStatus(True)
                            ' The scan runs once before any queued command, so the controller
                            ' state is read right after connecting. Command ID 1 repeats the scan
                            ' on demand.
                            ScanLitecom(client)

                            While Not beendenFlagHTTP
                                ' This inner Try keeps one failed request, such as a timeout or
                                ' bad URI, from ending the loop. The error is logged and the next
                                ' pass continues.
                                Try
                                    ' get next command
                                    Dim auftrag As New Auftrag
                                    ' AuftragsQ is shared with whoever enqueues commands, so it is
                                    ' only touched under AuftragsQLock. Only one command is taken
                                    ' per pass.
                                    SyncLock AuftragsQLock
                                        If AuftragsQ.Count > 0 Then
                                            auftrag = AuftragsQ.Dequeue()
                                        End If
                                    End SyncLock

                                    ' When the queue was empty, the freshly constructed Auftrag
                                    ' reaches this Select, and nothing is sent unless its ID
                                    ' matches a case. IDs in the 300s address a whole zone and IDs
                                    ' in the 400s a single device in that zone. Both use the same
                                    ' JSON body.
                                    Select Case auftrag.ID
                                        Case 1  ' scan LiteCom
                                            ScanLitecom(client)
                                        Case 301, 401
                                            ' Arg1 is inserted without quotes, so it must already
                                            ' be valid JSON, for example a number. Arg1 "5" gives
                                            ' the body {"activeScene": 5}.
                                            Dim requestData As String = "{""activeScene"": " & auftrag.Arg1 & "}"
                                            Using request As New HttpRequestMessage
                                                request.Method = HttpMethod.Put
                                                If auftrag.ID = 301 Then    ' general
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/services/scene")
                                                ElseIf auftrag.ID = 401 Then    ' device
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/devices/" & auftrag.Device & "/services/scene")
                                                End If
                                                request.Content = New StringContent(requestData, Encoding.UTF8, "application/json")
                                                ' The result is only logged; a failed PUT is not
                                                ' retried or requeued, so that command is dropped.
                                                response = Await client.SendAsync(request)
                                                If response.IsSuccessStatusCode Then
                                                    writeDebug("success -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                Else
                                                    writeDebug("failed -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                End If
                                            End Using
                                        Case 302, 402
                                            ' For example, ID 302 with Zone 3 and Arg1 "50" sends
                                            ' a PUT to /rest/v1/zones/3/services/lighting with the
                                            ' body {"intensity": 50}.
                                            Dim requestData As String = "{""intensity"": " & auftrag.Arg1 & "}"
                                            Using request As New HttpRequestMessage
                                                request.Method = HttpMethod.Put

                                                If auftrag.ID = 302 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/services/lighting")
                                                ElseIf auftrag.ID = 402 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/devices/" & auftrag.Device & "/services/lighting")
                                                End If

                                                request.Content = New StringContent(requestData, Encoding.UTF8, "application/json")

                                                response = Await client.SendAsync(request)
                                                If response.IsSuccessStatusCode Then
                                                    writeDebug("success -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                Else
                                                    writeDebug("failed -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                End If
                                            End Using
                                        Case 303, 403
                                            ' The temperature value goes in unquoted, like scene
                                            ' and intensity. ID 403 adds the device segment, for
                                            ' example zones/3/devices/7/services/tunablewhite.
                                            Dim requestData As String = "{""temperature"": " & auftrag.Arg1 & "}"
                                            Using request As New HttpRequestMessage
                                                request.Method = HttpMethod.Put
                                                If auftrag.ID = 303 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/services/tunablewhite")
                                                ElseIf auftrag.ID = 403 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/devices/" & auftrag.Device & "/services/tunablewhite")
                                                End If
                                                request.Content = New StringContent(requestData, Encoding.UTF8, "application/json")
                                                response = Await client.SendAsync(request)
                                                If response.IsSuccessStatusCode Then
                                                    writeDebug("success -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                Else
                                                    writeDebug("failed -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                End If
                                            End Using
                                        Case 304, 404
                                            ' Unlike the other three commands, Arg1 is wrapped in
                                            ' quotes here, so the colour is sent as a JSON string,
                                            ' for example {"color": "value"}.
                                            Dim requestData As String = "{""color"": """ & auftrag.Arg1 & """}"
                                            Using request As New HttpRequestMessage
                                                request.Method = HttpMethod.Put
                                                If auftrag.ID = 304 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/services/rgb")
                                                ElseIf auftrag.ID = 404 Then
                                                    request.RequestUri = New Uri("https://" & IP & ":" & PortREST & "/rest/v1/zones/" & auftrag.Zone & "/devices/" & auftrag.Device & "/services/rgb")
                                                End If
                                                request.Content = New StringContent(requestData, Encoding.UTF8, "application/json")
                                                response = Await client.SendAsync(request)
                                                If response.IsSuccessStatusCode Then
                                                    writeDebug("success -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                Else
                                                    writeDebug("failed -> " & request.RequestUri.ToString & " = " + auftrag.Arg1)
                                                End If
                                            End Using
                                    End Select
                                    ' Pauses every pass, with or without a command, so a queue of
                                    ' N commands takes at least N times 500 ms to drain. This call
                                    ' blocks the thread for the whole pause.
                                    System.Threading.Thread.Sleep(500)
                                Catch ex As Exception
                                    writeDebug("error HTTPClientHandler 3: " & ex.ToString)
                                End Try
                            End While
                        Else
                            writeDebug("REST Licence not activated in LITECOM")
                        End If
                    Else
                        writeDebug("Error getting Licence status: " & response.StatusCode & " - " & response.ReasonPhrase)
                    End If

                    ' The loop ends on beendenFlagHTTP, while beendenFlag is checked separately
                    ' here. When beendenFlag is set, the connection status is left unchanged;
                    ' otherwise it is reported as down.
                    If Not beendenFlag Then
                        setConnectionStatus(False)
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' This catches exceptions from client setup, the licence request and JSON parsing.
            ' Reaching it skips the setConnectionStatus(False) step above.
            writeDebug("Error HTTP Thread: " & ex.ToString)
        End Try

        HTTPThreadActive = False
    End Sub

End Class
