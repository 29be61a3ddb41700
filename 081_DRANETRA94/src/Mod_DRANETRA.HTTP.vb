' Runs a long-lived worker that drains a shared queue of Auftrag jobs and turns each job into one
' HTTPS REST call against the host in IP, authenticated with the bearer Token. HTTPClientHandler
' first checks a licence endpoint. It then loops, taking one job at a time under AuftragsQLock and
' choosing the path and JSON body from the job's numeric ID. For read requests it pushes the
' parsed values onward through Create_CB_Array and the zone, device and global-name dictionaries.
' A 429 reply is retried once after waitTime milliseconds, using RetryRequest to build a fresh
' message. HTTPThreadActive and HTTP_Activ let other code see whether the worker is running.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading
Imports System.Text

Partial Module Mod_DRANETRA

    ''' <summary>
    ''' Declared Async Sub, so no caller can await it or observe its exceptions. Other code learns
    ''' that it is running only through HTTPThreadActive. That flag is raised on entry and lowered
    ''' at the very end on every exit path: a licence failure, a stop request, a connection error or
    ''' timeout, or an exception caught by the outer Catch.
    ''' </summary>
    Private Async Sub HTTPClientHandler()
        ' Raised before anything can fail. The outer Try/Catch catches every Exception, so control
        ' always reaches the two resets at the end, and the flag cannot stay True after a failure.
        HTTPThreadActive = True

        Try
            ' The handler and the client are both disposed when the method leaves its Using
            ' blocks, so the connection pool lives exactly as long as this worker.
            Using handler As New HttpClientHandler()
            ' CertValidationHTTPThread decides whether the server's TLS certificate is accepted.
            ' It is attached to the handler, so it applies to every request this client sends,
            ' including those built with absolute URIs and the retries.
            handler.ServerCertificateCustomValidationCallback = AddressOf CertValidationHTTPThread

            Using client As New HttpClient(handler)

                ' A two-second limit per request. When a reply takes longer, HttpClient cancels
                ' the request and raises TaskCanceledException. Inside the job loop that exception
                ' ends the worker; during the first licence request it lands in the outer Catch.
                client.Timeout() = New TimeSpan(0, 0, 2)
                ' BaseAddress is used only by the relative licence request just below. Every job
                ' builds an absolute URI from IP at the time it runs, and an absolute URI
                ' overrides BaseAddress.
                client.BaseAddress() = New Uri("https://" & IP & "/")
                client.DefaultRequestHeaders.Accept.Clear()
                ' The Accept and Authorization defaults go with every SendAsync on this client,
                ' including retries. RetryRequest copies no headers, so these defaults are the
                ' only headers that reach the server.
                client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue("application/json"))
                ' Token is read once, here. A change to Token after the worker has started is not
                ' seen until HTTPClientHandler runs again.
                client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", Token)

                '1. do request REST Licence status
                Dim ResponseMessage As HttpResponseMessage = Await client.GetAsync("rest/v1")
                ' A non-success reply skips the whole job loop and ends the worker after the log
                ' at 774. ResponseMessage is reused afterwards to hold the reply of each job.
                If ResponseMessage.IsSuccessStatusCode Then
                    ' Message is inferred as String here and reused by every GET case in the loop
                    ' to hold the reply body.
                    Dim Message = Await ResponseMessage.Content.ReadAsStringAsync()
                    writeDebug("requ: " & client.BaseAddress.ToString & "rest/v1" & vbCrLf & vbCrLf & "resp: " & Message)

                    ' Only the status field of the licence reply is used. When it is false, this
                    ' worker takes no job from AuftragsQ at all and ends after logging at 771.
                    Dim LiteComLicens As LITECOM_REST_License = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LITECOM_REST_License)(Message)
                    If LiteComLicens.status Then

                        '2. Work HTTP Requests
                        Do Until beendenFlagHTTP And BeendenFlag
                        ' The surrounding Do Until stops only when beendenFlagHTTP and BeendenFlag
                        ' are both True, because VB And evaluates both sides and combines them.
                        ' One flag alone does not stop it. The Exit Do at 757 and 760 also ends
                        ' it. HTTP_Activ is set again on each pass and cleared only after the
                        ' loop, at 783.
                        HTTP_Activ = True
                        ' jstate is reset for each job. Only the intensity GET (352/452) advances
                        ' it, as a progress marker. The generic Catch logs it as "3.<jstate>", so
                        ' "3.0" means the failure happened outside that case.
                        Dim jstate As Integer = 0

                        ' Per-job Try. A connection error or timeout ends the whole worker. Any
                        ' other exception is logged, and the loop continues with the next job. The
                        ' failing job has already been removed from the queue, so it is lost.
                        Try
                            ' When the queue is empty, this freshly constructed Auftrag is kept.
                            ' Only an ID above zero causes any request.
                            Dim Auftrag As New Auftrag

                            ' AuftragsQLock guards AuftragsQ. The Count check, the read of First
                            ' and RemoveFirst must happen under one lock, so that no other thread
                            ' empties the list between them. Other code that touches the queue has
                            ' to take the same lock.
                            SyncLock AuftragsQLock
                                If AuftragsQ.Count > 0 Then
                                    ' Jobs are taken from the front of the list, so they run in
                                    ' list order. A job is removed before its request is sent, so
                                    ' a failure never puts it back.
                                    Auftrag = AuftragsQ.First.Value
                                    AuftragsQ.RemoveFirst()
                                    ' HTTPQ_Count is written inside the lock, so it matches the
                                    ' list right after the removal. Example: three queued jobs
                                    ' leave HTTPQ_Count at 2 once the first is taken.
                                    HTTPQ_Count = AuftragsQ.Count
                                End If
                            End SyncLock

                            ' An ID of zero or below sends nothing. The pass still ends with the
                            ' 200 ms sleep and the counter step.
                            If Auftrag.ID > 0 Then
                                Select Case Auftrag.ID
                                    ' These IDs are removed from the queue and dropped without a
                                    ' request or a log line.
                                    Case 1, 2, 3, 4, 300, 310, 400, 410

                                    ' Re-checks the licence endpoint on demand. The job's own
                                    ' target receives 1 when the status field is true. It receives
                                    ' 0 when the status is false or the reply is not a success.
                                    Case 5  'GET rest/v1
GetRestV1:
                                        Using GetMessage = New HttpRequestMessage()
                                            GetMessage.Method = HttpMethod.Get
                                            GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/")
                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            ' Only 429 triggers the retry; other error codes go
                                            ' straight to the IsSuccessStatusCode check.
                                            ' Thread.Sleep blocks the thread running this
                                            ' continuation for waitTime ms, then one retry is
                                            ' sent. Example: with waitTime 500, the retry follows
                                            ' half a second later. A second 429 is treated as an
                                            ' ordinary failure.
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                ' GET retries pass Nothing, so the rebuilt request
                                                ' carries no body, like the original.
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            ' This check sees the retry's reply when a retry
                                            ' happened, otherwise the first reply.
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                LiteComLicens = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LITECOM_REST_License)(Message)
                                                If LiteComLicens.status Then
                                                    ' The fourth argument always matches the length of
                                                    ' the Short array passed: 1 here, 2 for energy, 3
                                                    ' for RGB.
                                                    Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {1})
                                                Else
                                                    Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {0})
                                                End If
                                            Else
                                                ' An unsuccessful reply also yields 0. The receiver
                                                ' sees the same value for an inactive licence and
                                                ' for a failed request.
                                                Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {0})
                                            End If
                                        End Using

                                    Case 301, 401  'PUT Sceneselect
                                        ' Arg1 is inserted unquoted, so the server gets a JSON
                                        ' number. Example: Arg1 "7" gives {"activeScene": 7}.
                                        Dim Json As String = "{""activeScene"": " & Auftrag.Arg1 & "}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            ' 301 addresses the zone's scene service; 401
                                            ' addresses one device inside the zone. Example: Zone
                                            ' 2, Device 5 and ID 401 give
                                            ' .../rest/v1/zones/2/devices/5/services/scene.
                                            If Auftrag.ID = 301 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/scene")
                                            ElseIf Auftrag.ID = 401 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/scene")
                                            End If
                                            ' The body is sent as UTF-8 with media type
                                            ' application/json.
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                ' PUT retries pass the same Json, so the retry
                                                ' carries the same body as the first attempt.
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            ' The outcome of a PUT is only logged; nothing is
                                            ' pushed through Create_CB_Array. The new state
                                            ' reaches the targets only through a later GET job
                                            ' such as 351 or 451.
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Stores a scene. Arg1 goes into the path as the scene number,
                                    ' not into a body. Example: Zone 2 and Arg1 "0" give
                                    ' .../zones/2/services/scene/store/0.
                                    Case 316, 416  'PUT Scene Store
                                        'success -> https://192.168.8.111/rest/v1/zones/9/devices/12/services/scene/store/0 = 0()

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 316 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/scene/store/" & Auftrag.Arg1)
                                            ElseIf Auftrag.ID = 416 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/scene/store/" & Auftrag.Arg1)
                                            End If
                                            ' No content is set, so this PUT is sent without a
                                            ' body.
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                ' Passing Nothing keeps the retry bodiless, like the
                                                ' original store request.
                                                Using RetryMessage = RetryRequest(PutMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Reads the active scene of a zone (351) or of a device (451).
                                    ' It pushes the value to the job's target and to any mapped
                                    ' zone or device target, and updates a matching global-name
                                    ' entry.
                                    Case 351, 451  'GET sceneselect 
GetSceneSelect:
                                        Using GetMessage = New HttpRequestMessage()
                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 351 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/scene")
                                            ElseIf Auftrag.ID = 451 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/scene")
                                            End If

                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                ' The reply is mapped onto Service. Only activeScene
                                                ' and outOfTune are read here, and both are compared
                                                ' as text.
                                                Dim S_jo As Service = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Service)(Message)
                                                ' An absent activeScene only logs at 218 and pushes
                                                ' nothing. The literal text "null" instead pushes
                                                ' 256 in the branch at 204.
                                                If S_jo.activeScene IsNot Nothing Then
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET active scene -> " & S_jo.activeScene)
                                                    ' Contains finds "null" anywhere in the text. VB And
                                                    ' evaluates both conditions, so Contains runs even
                                                    ' on empty text.
                                                    If S_jo.activeScene.Length > 0 And Not S_jo.activeScene.Contains("null") Then
                                                        ' Only the exact lowercase text "true" adds the 256
                                                        ' offset. Example: activeScene "3" with outOfTune
                                                        ' "true" pushes 259; with "false", "True" or Nothing
                                                        ' it pushes 3.
                                                        If S_jo.outOfTune = "true" Then
                                                            'Scene offset +256
                                                            Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {CInt(S_jo.activeScene) + 256})
                                                        Else
                                                            ' CInt throws on non-numeric text. The generic Catch
                                                            ' logs it as "3.0" and the loop moves on.
                                                            Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {CInt(S_jo.activeScene)})
                                                        End If

                                                        Dim key As String

                                                        ' Global-name keys are built from the path. Example:
                                                        ' Zone 4 gives "zones/4/services/scene/activeScene".
                                                        ' Only keys already in Globalname_Dict are updated;
                                                        ' none are added.
                                                        If Auftrag.ID = 351 Then
                                                            'GlobalName and Zoning
                                                            key = "zones/" & Auftrag.Zone & "/services/scene/activeScene"
                                                            If Globalname_Dict.ContainsKey(key) Then
                                                                Dim PV As PV_Struct = Globalname_Dict.Item(key)
                                                                ' Wert receives the raw scene text as a one-element
                                                                ' array, without the 256 offset applied to the
                                                                ' pushed value.
                                                                PV.Wert = {S_jo.activeScene}
                                                                ' The changed PV_Struct is written back under the
                                                                ' same key, so later reads of Globalname_Dict see
                                                                ' the new Wert.
                                                                Globalname_Dict(key) = PV
                                                            End If

                                                        ElseIf Auftrag.ID = 451 Then
                                                            'GlobalName and Zoning
                                                            key = "zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/activeScene"
                                                            ' Device key example: Zone 4 and Device 7 give
                                                            ' "zones/4/devices/7/services/activeScene". As
                                                            ' above, only existing entries change.
                                                            If Globalname_Dict.ContainsKey(key) Then
                                                                Dim PV As PV_Struct = Globalname_Dict.Item(key)
                                                                PV.Wert = {S_jo.activeScene}
                                                                Globalname_Dict(key) = PV
                                                            End If
                                                        End If

                                                        'Zoning
                                                        If Auftrag.ID = 351 And Zone_Dict.ContainsKey(Auftrag.Zone) Then
                                                            ' Zone_Dict names a second target for the zone. The
                                                            ' same scene value, with the same offset rule, is
                                                            ' pushed there with third argument 0, so one GET
                                                            ' updates both the job's target and the zone's
                                                            ' target.
                                                            Dim PV As PV_Struct = Zone_Dict(Auftrag.Zone)

                                                            If S_jo.outOfTune = "true" Then
                                                                'Scene offset +256
                                                                Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {CInt(S_jo.activeScene) + 256})
                                                            Else
                                                                Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {CInt(S_jo.activeScene)})
                                                            End If
                                                        ElseIf Auftrag.ID = 451 And Device_Dict.ContainsKey(Auftrag.Device) Then
                                                            ' Device_Dict is looked up by Device alone, without
                                                            ' Zone. Two zones using the same device number map
                                                            ' to the same entry.
                                                            Dim PV As PV_Struct = Device_Dict(Auftrag.Device)

                                                            If S_jo.outOfTune = "true" Then
                                                                'Scene offset +256
                                                                Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {CInt(S_jo.activeScene) + 256})
                                                            Else
                                                                Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {CInt(S_jo.activeScene)})
                                                            End If
                                                        End If

                                                    ElseIf S_jo.activeScene.Contains("null") Then
                                                        ' The literal "null" becomes 256 for the job's
                                                        ' target and for any mapped zone or device target.
                                                        ' Globalname_Dict is left unchanged in this branch.
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {256})

                                                        'Zoning
                                                        If Auftrag.ID = 351 And Zone_Dict.ContainsKey(Auftrag.Zone) Then
                                                            Dim PV As PV_Struct = Zone_Dict(Auftrag.Zone)
                                                            Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {256})

                                                        ElseIf Auftrag.ID = 451 And Device_Dict.ContainsKey(Auftrag.Device) Then
                                                            Dim PV As PV_Struct = Device_Dict(Auftrag.Device)
                                                            Create_CB_Array(PV.GR, PV.PV, 0, 1, New Short() {256})
                                                        End If

                                                    End If
                                                Else
                                                    ' Logs the case where the reply has no activeScene
                                                    ' at all; no value is pushed.
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET active scene -> null")
                                                End If
                                            Else
                                                ' Arg1 appears in the log even though this GET does
                                                ' not use it.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & GetMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Arg1 is inserted unquoted as a JSON number. Example: Arg1
                                    ' "75" gives {"intensity": 75}.
                                    Case 302, 402 'PUT Lighting intensity
                                        Dim Json As String = "{""intensity"": " & Auftrag.Arg1 & "}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 302 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/lighting")
                                            ElseIf Auftrag.ID = 402 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/lighting")
                                            End If
                                            ' Same UTF-8 JSON body pattern as the other PUT cases.
                                            ' It is rebuilt from Json if a retry is needed.
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            ' As with every PUT, only the log records the result.
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Reads lighting intensity for a zone or a device. jstate is
                                    ' stepped through this case so that the generic Catch shows
                                    ' how far the job got.
                                    Case 352, 452 'GET Lighting intensity
                                        Using GetMessage = New HttpRequestMessage()
                                            ' Markers: 2 before the URI is built, 3 before
                                            ' sending, 4 after the reply, 5 after parsing.
                                            ' Example: a log line "3.5" means the reply parsed but
                                            ' reading intensity failed.
                                            jstate = 2
                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 352 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/lighting")
                                            ElseIf Auftrag.ID = 452 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/lighting")
                                            End If
                                            jstate = 3
                                            ' The URI was set by one of the two branches above.
                                            ' The dispatch only reaches this case for 352 and 452.
                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            jstate = 4
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                ' The body is read only after a success status,
                                                ' including a successful retry.
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                Dim S_jo As Service = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Service)(Message)

                                                jstate = 5
                                                ' An absent intensity logs "null" at 300 and pushes
                                                ' nothing to any target.
                                                If S_jo.intensity IsNot Nothing Then
                                                    ' Both checks run because VB And does not
                                                    ' short-circuit. Empty text or text containing
                                                    ' "null" is logged with the whole body at 297.
                                                    If S_jo.intensity.Length > 0 And Not S_jo.intensity.Contains("null") Then
                                                        jstate = 6
                                                        writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET intensity -> " & S_jo.intensity)
                                                        ' CInt rounds non-integral numeric text to the
                                                        ' nearest whole number, halves to even. Non-numeric
                                                        ' text throws, and the Catch logs "3.6".
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {CInt(S_jo.intensity)})

                                                        jstate = 7
                                                        'Zoning
                                                        If Auftrag.ID = 352 And Zone_Dict.ContainsKey(Auftrag.Zone) Then
                                                            jstate = 7
                                                            Dim PV As PV_Struct = Zone_Dict.Item(Auftrag.Zone)
                                                            jstate = 8
                                                            ' The zone target gets the intensity with third
                                                            ' argument 3. The job's own target used 0.
                                                            Create_CB_Array(PV.GR, PV.PV, 3, 1, New Short() {CInt(S_jo.intensity)})
                                                        ElseIf Auftrag.ID = 452 And Device_Dict.ContainsKey(Auftrag.Device) Then
                                                            jstate = 9
                                                            Dim PV As PV_Struct = Device_Dict.Item(Auftrag.Device)
                                                            jstate = 10
                                                            ' The device target also gets third argument 3; it
                                                            ' is looked up by Device alone.
                                                            Create_CB_Array(PV.GR, PV.PV, 3, 1, New Short() {CInt(S_jo.intensity)})
                                                        End If
                                                    Else
                                                        jstate = 11
                                                        ' The full reply body is logged here, not just the
                                                        ' field, to show why no value was pushed.
                                                        writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET intensity -> " & Message)
                                                    End If
                                                Else
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET intensity -> null")
                                                End If
                                            Else
                                                jstate = 12
                                                ' jstate 12 marks the non-success path; Arg1 is
                                                ' logged though unused by the GET.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & GetMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Arg1 is sent unquoted as a number. Example: Arg1 "3000"
                                    ' gives {"temperature": 3000}.
                                    Case 303, 403 'PUT Lighting temperature
                                        Dim Json As String = "{""temperature"": " & Auftrag.Arg1 & "}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 303 Then
                                                ' Colour temperature goes through the tunableWhite
                                                ' service path, both for the zone and for the device
                                                ' form below.
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/tunableWhite")
                                            ElseIf Auftrag.ID = 403 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/tunableWhite")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            ' As with every PUT, only the log records the outcome.
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Reads tunableWhite temperature and pushes it to the job's
                                    ' target and to any mapped zone or device target.
                                    Case 353, 453  'GET Lighting temperature
GetLightingTemperatur:
                                        Using GetMessage = New HttpRequestMessage()
                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 353 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/tunableWhite")
                                            ElseIf Auftrag.ID = 453 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/tunableWhite")
                                            End If

                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                Dim PV_jo As Service = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Service)(Message)
                                                ' An absent temperature only logs; nothing is
                                                ' pushed.
                                                If PV_jo.temperature IsNot Nothing Then
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET temperature -> " & PV_jo.temperature)
                                                    ' Empty text or text containing "null" pushes
                                                    ' nothing. This differs from the scene GET, which
                                                    ' pushes 256 for "null".
                                                    If PV_jo.temperature.Length > 0 And Not PV_jo.temperature.Contains("null") Then
                                                        ' CInt throws on non-numeric text; the generic Catch
                                                        ' logs "3.0" and continues.
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 1, New Short() {CInt(PV_jo.temperature)})

                                                        'Zoning
                                                        If Auftrag.ID = 353 And Zone_Dict.ContainsKey(Auftrag.Zone) Then
                                                            Dim PV As PV_Struct = Zone_Dict.Item(Auftrag.Zone)
                                                            ' The zone target receives the temperature with
                                                            ' third argument 6.
                                                            Create_CB_Array(PV.GR, PV.PV, 6, 1, New Short() {CInt(PV_jo.temperature)})
                                                        ElseIf Auftrag.ID = 453 And Device_Dict.ContainsKey(Auftrag.Device) Then
                                                            Dim PV As PV_Struct = Device_Dict.Item(Auftrag.Device)
                                                            ' The device target receives the same value, also
                                                            ' with third argument 6.
                                                            Create_CB_Array(PV.GR, PV.PV, 6, 1, New Short() {CInt(PV_jo.temperature)})
                                                        End If
                                                    End If
                                                Else
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET temperature -> null")
                                                End If
                                            Else
                                                ' Failure is logged with the request URI; no value
                                                ' is pushed.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & GetMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Arg1 is quoted, so the colour is sent as a JSON string.
                                    ' Example: Arg1 "#FF8000" gives {"colour": "#FF8000"}.
                                    Case 304, 404 'PUT Lighting RGB colour
                                        Dim Json As String = "{""colour"": """ & Auftrag.Arg1 & """}"
PutRGBColor:
                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 304 Then
                                                ' Zone form of the rgb service path; the device form
                                                ' follows.
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/rgb")
                                            ElseIf Auftrag.ID = 404 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/rgb")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' Unlike the other PUT cases, this failure log
                                                ' includes the numeric status code and the reason
                                                ' phrase.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed PUT (" & ResponseMessage.StatusCode & " - " & ResponseMessage.ReasonPhrase & ") -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Reads an RGB colour, splits it into three channel values and
                                    ' pushes them to the job's target and to any mapped zone or
                                    ' device target.
                                    Case 354, 454 'GET Lighting RGB colour
GetRGBColourValue:
                                        Using GetMessage = New HttpRequestMessage()
                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 354 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/rgb")
                                            ElseIf Auftrag.ID = 454 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/rgb")
                                            End If

                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                Dim PV_jo As Service = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Service)(Message)
                                                ' The value is logged before the Nothing check.
                                                ' Concatenating Nothing in VB yields empty text, so
                                                ' this line does not throw.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET rgb -> " & PV_jo.colour)

                                                If PV_jo.colour IsNot Nothing Then
                                                    ' Both conditions are evaluated. Only non-empty text
                                                    ' without "null" is split.
                                                    If Not PV_jo.colour.Contains("null") And PV_jo.colour.Length > 0 Then
                                                        ' The first character is skipped, then each channel
                                                        ' is two hex digits turned into a number through an
                                                        ' "&H" prefix. Example: "#FF8000" gives 255, 128 and
                                                        ' 0. Text shorter than seven characters makes
                                                        ' Substring throw, and the generic Catch logs it.
                                                        Dim Red As Integer = CInt("&H" & PV_jo.colour.Substring(1, 2))
                                                        Dim green As Integer = CInt("&H" & PV_jo.colour.Substring(3, 2))
                                                        Dim blue As Integer = CInt("&H" & PV_jo.colour.Substring(5, 2))

                                                        ' Three values with a count of 3, starting at third
                                                        ' argument 0 for the job's target.
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 3, New Short() {Red, green, blue})

                                                        'Zoning
                                                        If Auftrag.ID = 354 And Zone_Dict.ContainsKey(Auftrag.Zone) Then
                                                            Dim PV As PV_Struct = Zone_Dict.Item(Auftrag.Zone)
                                                            ' The zone target receives the three channels
                                                            ' starting at third argument 9.
                                                            Create_CB_Array(PV.GR, PV.PV, 9, 3, New Short() {Red, green, blue})
                                                        ElseIf Auftrag.ID = 454 And Device_Dict.ContainsKey(Auftrag.Device) Then
                                                            Dim PV As PV_Struct = Device_Dict.Item(Auftrag.Device)
                                                            ' The device target, looked up by Device alone,
                                                            ' receives the same three values at 9.
                                                            Create_CB_Array(PV.GR, PV.PV, 9, 3, New Short() {Red, green, blue})
                                                        End If
                                                    End If
                                                Else
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET RGB -> null")
                                                End If
                                            Else
                                                ' Logs the status code and the reason phrase with
                                                ' the request URI.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed GET (" & ResponseMessage.StatusCode & " - " & ResponseMessage.ReasonPhrase & ") -> " & GetMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Both fields are quoted. Example: Arg1 "stop" and Arg2 "0"
                                    ' give {"command": "stop", "position": "0"}.
                                    Case 305, 405  'PUT Blind
                                        Dim Json As String = "{""command"": """ & Auftrag.Arg1 & """, ""position"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 305 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/blind")
                                            ElseIf Auftrag.ID = 405 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/blind")
                                            End If
                                            ' The body is rebuilt from Json if the retry path is
                                            ' taken.
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If

                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' On failure the whole Json body is logged, not only
                                                ' Arg1, so both the command and the position are
                                                ' visible.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Same command/position body as the blind case, sent to the
                                    ' slat service.
                                    Case 306, 406  'PUT Slat
                                        Dim Json As String = "{""command"": """ & Auftrag.Arg1 & """, ""position"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 306 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/slat")
                                            ElseIf Auftrag.ID = 406 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/slat")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If

                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' Logs the status code and the full body on failure.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Same command/position body, sent to the screen service.
                                    Case 307, 407  'PUT Screen
                                        Dim Json As String = "{""command"": """ & Auftrag.Arg1 & """, ""position"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 307 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/screen")
                                            ElseIf Auftrag.ID = 407 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/screen")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' Failure log with status code and body, as in the
                                                ' blind case.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Same command/position body, sent to the window service.
                                    Case 308, 408  'PUT Window
                                        Dim Json As String = "{""command"": """ & Auftrag.Arg1 & """, ""position"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 308 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/window")
                                            ElseIf Auftrag.ID = 408 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/window")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' Failure log with status code and body.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Arg1 is quoted as text. Example: Arg1 "on" gives {"state":
                                    ' "on"}.
                                    Case 309, 409  'PUT General Contact
                                        Dim Json As String = "{""state"": """ & Auftrag.Arg1 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 309 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/generalcontact")
                                            ElseIf Auftrag.ID = 409 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/generalcontact")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")
                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                ' Failure log with status code and body.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Arg1 is unquoted as a number. Example: Arg1 "50" gives
                                    ' {"balance": 50}.
                                    Case 311, 411 'PUT Lighting balance
                                        Dim Json As String = "{""balance"": " & Auftrag.Arg1 & "}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 311 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/balance")
                                            ElseIf Auftrag.ID = 411 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/balance")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Both fields are quoted text, taken from Arg1 and Arg2, and
                                    ' sent to the dimmable sub-path of lighting.
                                    Case 312, 412  'PUT Lighting Dimmable
                                        Dim Json As String = "{""action"": """ & Auftrag.Arg1 & """, ""components"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 312 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/lighting/dimmable")
                                            ElseIf Auftrag.ID = 412 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/lighting/dimmable")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using


                                    ' Same action/components body as 312/412, but sent to the
                                    ' dimmable sub-path of tunableWhite.
                                    Case 313, 413  'PUT tunableWhite DimmableIntensity

                                        Dim Json As String = "{""action"": """ & Auftrag.Arg1 & """, ""components"": """ & Auftrag.Arg2 & """}"

                                        Using PutMessage = New HttpRequestMessage()
                                            PutMessage.Method = HttpMethod.Put
                                            If Auftrag.ID = 313 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/tunableWhite/dimmable")
                                            ElseIf Auftrag.ID = 413 Then
                                                PutMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/tunableWhite/dimmable")
                                            End If
                                            PutMessage.Content = New StringContent(Json, Encoding.UTF8, "application/json")

                                            ResponseMessage = Await client.SendAsync(PutMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(PutMessage, Json)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & PutMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & PutMessage.RequestUri.ToString() & " => " & Json)
                                            End If
                                        End Using

                                    ' Reads the zone object (364) or the device object (464) and
                                    ' pushes a 0/1 error flag with third argument 99.
                                    Case 364, 464  'GET Zone
GetZone:
                                        Using GetMessage = New HttpRequestMessage()

                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 364 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone)
                                            ElseIf Auftrag.ID = 464 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device)
                                            End If
                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                ' The branch picks a type to deserialise into
                                                ' because the two endpoints return different shapes,
                                                ' Zone and Device.
                                                If Auftrag.ID = 364 Then
                                                    Dim LITECOM_REST_Zone As Zone = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Zone)(Message)

                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & GetMessage.RequestUri.ToString() & " = " & LITECOM_REST_Zone.anyError)
                                                    ' anyError true pushes 1; anything else pushes 0.
                                                    If LITECOM_REST_Zone.anyError Then
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 99, 1, New Short() {1})
                                                    Else
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 99, 1, New Short() {0})
                                                    End If

                                                ElseIf Auftrag.ID = 464 Then
                                                    Dim LITECOM_REST_Device As Device = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Device)(Message)

                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": success -> " & GetMessage.RequestUri.ToString() & " = " & LITECOM_REST_Device.state)
                                                    ' Only the exact, case-sensitive text "ERROR" pushes
                                                    ' 1. Every other state, including Nothing, pushes 0.
                                                    If LITECOM_REST_Device.state = "ERROR" Then
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 99, 1, New Short() {1})
                                                    Else
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 99, 1, New Short() {0})
                                                    End If

                                                End If
                                            Else
                                                ' Logs the status code and the URI; no flag is
                                                ' pushed, so the target keeps its previous value.
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed (" & ResponseMessage.StatusCode & ") -> " & GetMessage.RequestUri.ToString())
                                            End If
                                        End Using

                                    ' Reads the active energy of a zone or a device and pushes it
                                    ' to the job's own target only; no zone or device mapping is
                                    ' used here.
                                    Case 367, 467  'GET Energy 
                                        Using GetMessage = New HttpRequestMessage()
                                            GetMessage.Method = HttpMethod.Get
                                            If Auftrag.ID = 367 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/services/energy")
                                            ElseIf Auftrag.ID = 467 Then
                                                GetMessage.RequestUri = New Uri("https://" & IP & "/rest/v1/zones/" & Auftrag.Zone & "/devices/" & Auftrag.Device & "/services/energy")
                                            End If
                                            ResponseMessage = Await client.SendAsync(GetMessage)
                                            If ResponseMessage.StatusCode = 429 Then
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": returned Status Code 429 (too many requests) - wait (" & waitTime & " ms) then retry")
                                                Thread.Sleep(waitTime)
                                                Using RetryMessage = RetryRequest(GetMessage, Nothing)
                                                    ResponseMessage = Await client.SendAsync(RetryMessage)
                                                End Using
                                            End If
                                            If ResponseMessage.IsSuccessStatusCode Then
                                                Message = Await ResponseMessage.Content.ReadAsStringAsync()
                                                Dim E_jo As Service = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Service)(Message)

                                                If E_jo.active IsNot Nothing Then
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET active Energy -> " & E_jo.active)
                                                    ' Empty text or text containing "null" pushes
                                                    ' nothing after the log above.
                                                    If E_jo.active.Length > 0 And Not E_jo.active.Contains("null") Then
                                                        ' CSng parses the text using the current culture,
                                                        ' and S2I turns the Single into values whose first
                                                        ' two elements are pushed with a count of 2.
                                                        ' Unparsable text throws into the generic Catch.
                                                        Dim Wert = S2I(CSng(E_jo.active))
                                                        Create_CB_Array(Auftrag.GR, Auftrag.PV, 0, 2, New Short() {Wert(0), Wert(1)})
                                                    End If
                                                Else
                                                    writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": GET active Energy -> null")
                                                End If
                                            Else
                                                writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed -> " & GetMessage.RequestUri.ToString() & " = " & Auftrag.Arg1)
                                            End If
                                        End Using

                                    ' Unknown IDs are logged and dropped; the loop continues.
                                    Case Else
                                        writeDebug(Auftrag.GR & "/" & Auftrag.PV & ": failed wrong ID -> " & Auftrag.ID)
                                End Select
                            End If

                            ' Every pass sleeps 200 ms, whether or not it handled a job. This
                            ' polls an empty queue five times a second and caps throughput at
                            ' about five jobs per second.
                            Thread.Sleep(200)

                        Catch ex As HttpRequestException
                            ' A connection failure ends the loop, and with it the worker. Nothing
                            ' here restarts it; HTTPThreadActive drops to False at the end.
                            writeDebug("error HTTPClientHandler: connection error")
                            Exit Do
                        Catch ex As TaskCanceledException
                            ' Raised when the 2-second Timeout expires. It also ends the worker
                            ' rather than skipping just the job.
                            writeDebug("error HTTPClientHandler: request timeout")
                            Exit Do
                        Catch ex As Exception
                            ' Any other failure is logged with the jstate marker, and the loop
                            ' continues with the next job.
                            writeDebug("error HTTPClientHandler 3." & jstate & ": " & ex.ToString)
                        End Try

                        ' LZ_HTTP counts loop passes, including idle passes and passes where a job
                        ' failed without ending the loop. Example: at 100000 the next pass makes
                        ' it 100001, which is reset to 1.
                        LZ_HTTP += 1
                        If LZ_HTTP > 100000 Then LZ_HTTP = 1

                        Loop

                    Else
                        ' With the licence inactive, the method ends without taking any job;
                        ' queued jobs stay in AuftragsQ.
                        writeDebug("REST Licence not activated in LITECOM")
                    End If
                Else
                    ' Logs the licence reply's numeric status and reason; the worker then ends.
                    writeDebug("Error getting Licence status: " & ResponseMessage.StatusCode & " - " & ResponseMessage.ReasonPhrase)
                End If

            End Using
            End Using
        Catch ex As Exception
            ' Catches failures outside the job loop, such as the first licence request timing out
            ' or failing to connect. Nothing is retried, and the method ends.
            writeDebug("HTTP Thread ex: " & ex.ToString)
        End Try

        ' Both flags are cleared on every path out of the method.
        HTTP_Activ = False
        HTTPThreadActive = False
    End Sub

    ''' <summary>
    ''' Builds a new request with the same method and URI as source, and a JSON body when json is
    ''' not Nothing, since a request message can be sent only once.
    ''' </summary>
    Private Function RetryRequest(source As HttpRequestMessage, json As String) As HttpRequestMessage
        ' Only the method and the URI are copied from source; its headers and content are not. The
        ' client's default Accept and Authorization headers are still added when it is sent.
        Dim retry As New HttpRequestMessage(source.Method, source.RequestUri)
        ' GET callers and the bodiless scene-store PUT pass Nothing, so their retries carry no
        ' content.
        If json IsNot Nothing Then retry.Content = New StringContent(json, Encoding.UTF8, "application/json")
        Return retry
    End Function
End Module
