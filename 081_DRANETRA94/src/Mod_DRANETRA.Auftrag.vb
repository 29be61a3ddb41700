' Turns one job record from the shared job area into work for the driver's background threads.
' DRANETRA_Auftrag copies the job words into the module-wide gAuftrag and makes sure the HTTP and
' MQTT handler threads are running. It then splits GlobalName into a zone name and an optional
' device name, and queues Auftrag entries on the shared AuftragsQ under AuftragsQLock. The entry
' built depends on the job type, then on VarTyp, Datenbereich, Offset and substrings of
' GlobalName. Values to be written are read from fixed words of iVKKDat, clamped and stored back.
' The outcome is reported by rewriting the whole job array into MemoryMap_DRANETRA_Job_Write, so
' the caller reads the result and the values actually used from the same words it sent.
Imports System.Threading

Partial Module Mod_DRANETRA

    ''' <summary>
    ''' Handles one job from the shared memory job area. The job words are copied into gAuftrag. On
    ''' the first job the connection settings are parsed and the HTTP and MQTT threads are started;
    ''' on later jobs a stopped thread is restarted. The job is then turned into Auftrag entries on
    ''' AuftragsQ, and iVKKDat is written back to MemoryMap_DRANETRA_Job_Write. Word 7 = AuftragNR with
    ''' word 8 = 0 confirms the job. Word 7 = 0 with word 8 = 10000 reports a failed thread setup;
    ''' word 8 = 10001 reports any other exception. iVKKDat is ByRef and clamped values are stored
    ''' back, so the confirmation carries the values actually sent.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat As Int16(), ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String)
        ' Everything below runs inside one handler. Any exception that no inner block catches,
        ' such as a CInt overflow or a Nothing GlobalName reaching ToLower, ends the job with the
        ' 10001 reply instead of escaping to the caller.
        Try
            Dim Data As Int16 = VKKInit(14)

            ' gAuftrag is shared module state, so each job overwrites the previous job's fields.
            ' Words 1, 13 to 15 and 22 to 28 describe the job; the value words read further down
            ' start at word 30.
            gAuftrag.AuftragNR = AuftragNR
            gAuftrag.Station = iVKKDat(22)          ' MeldeNR für DRANETRA
            gAuftrag.GR = iVKKDat(13)               ' GR
            gAuftrag.PV = iVKKDat(14)               ' PV
            gAuftrag.VarTyp = iVKKDat(15)           ' VarTyp
            gAuftrag.Datenbereich = iVKKDat(23)     ' Datenbereich
            gAuftrag.Offset = iVKKDat(24)           ' Offset
            gAuftrag.Anzahl = iVKKDat(25)           ' Anzahl = neue Scene 4 = 4 x Zonen übertragen

            ' Only the server name is trimmed. TopicName and GlobalName are stored as given, so
            ' leading or trailing spaces in GlobalName stay part of every substring match below.
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.AuffrischModus = iVKKDat(26)
            gAuftrag.Intervall = iVKKDat(27)
            gAuftrag.ArrayIndex = iVKKDat(28)       ' Arrayindex
            gAuftrag.Auftragstyp = iVKKDat(1)       ' 1=Read / 2=Write / 3=Write Var

            ' New lines are put in front of DRANETRA_DEBUG, so the newest job appears first. Word
            ' 30 is logged as it arrived, before any clamping further down.
            DRANETRA_DEBUG = gAuftrag.GR & "/" & gAuftrag.PV & ":" & gAuftrag.GlobalName & " " & gAuftrag.Auftragstyp & " " & gAuftrag.Datenbereich & " " & iVKKDat(30) & vbCrLf & vbCrLf & DRANETRA_DEBUG

            ' errState records how far setup has got. It is embedded in the EX1.1 text when thread
            ' setup throws, so the log shows which step failed.
            Dim errState As Integer = 0

            ' DriverInit True means setup has not yet completed. It is cleared only after both
            ' threads have started, so a job whose setup throws leaves it True and the next job
            ' runs the whole setup again, including stopping any thread already started.
            If DriverInit Then
                Debug_infos = Debug_infos & vbCrLf & "Server: " & sServerName & vbCrLf & "Topic: " & sTopicName

                Try
                    ' Parameter parsing has its own handler, so a malformed server or topic string
                    ' is only logged. Thread setup still continues at errState 6 with whatever IP,
                    ' PortREST, User and Token already hold.
                    Try
                        errState = 1

                        ' User is reset on every setup, so an old user does not survive a topic
                        ' string without a user part. IP uses String.Trim, which throws on a
                        ' Nothing server name; the inner handler catches that.
                        User = ""
                        IP = sServerName.Trim

                        ' Only the first two colon-separated parts are used: "host:8080" gives IP
                        ' "host" and PortREST "8080". Without a colon, PortREST keeps its earlier
                        ' value.
                        If IP.Contains(":") Then
                            Dim ss As String() = IP.Split(":")
                            IP = ss(0)
                            PortREST = ss(1)
                        End If

                        errState = 2

                        ' The topic string packs several parameters separated by Chr(255). Part 1
                        ' becomes User. A topic without Chr(255) leaves User empty and Token
                        ' unchanged.
                        If InStr(1, sTopicName, Chr(255)) > 0 Then
                            Dim Parameters As String() = Split(sTopicName, Chr(255))
                            If Parameters.Length > 1 Then
                                User = Parameters(1).Trim
                            End If
                            ' Token is set only when at least three parts exist, so a topic with a
                            ' user but no third part keeps the Token from an earlier setup. Part 2
                            ' goes through XOREncryptDecrypt before it is stored.
                            If Parameters.Length > 2 Then
                                Token = XOREncryptDecrypt(Parameters(2))
                                Debug_infos = Debug_infos & vbCrLf & "init Auftrag -> " & IP
                                errState = 5
                            End If
                        End If
                    Catch ex As Exception
                        Debug_infos = Debug_infos & vbCrLf & "EX Parameter: " & ex.ToString
                    End Try

                    errState = 6

                    ' HTTP Client Thread starten

                    If HTTPThreadActive Then
                        ' A running HTTP thread is asked to stop through beendenFlagHTTP. The loop
                        ' waits for that thread to clear HTTPThreadActive, which this method never
                        ' does itself. If it is still set after 1500 ms, the thread is aborted and
                        ' the wait ends.
                        beendenFlagHTTP = True
                        Dim Timeout1 As DateTime = DateTime.Now
                        ' The wait loop does not sleep, so the calling thread stays busy for up to
                        ' 1.5 s while the old thread winds down.
                        Do While HTTPThreadActive
                            If (DateTime.Now - Timeout1).TotalMilliseconds > 1500 Then
                                HTTPThread.Abort()
                                Exit Do
                            End If
                        Loop
                    End If

                    errState = 8

                    ' The stop flag is cleared and the active flag set before Start. The new
                    ' thread therefore never sees a stale stop request, and a job running
                    ' meanwhile does not take it for stopped and restart it again.
                    HTTPThread = New Thread(AddressOf HTTPClientHandler)
                    beendenFlagHTTP = False
                    HTTPThreadActive = True
                    HTTPThread.Start()

                    errState = 9
                    ' MQTT Client Thread starten

                    If MQTTThreadActive Then
                        ' Same stop-and-wait sequence as for the HTTP thread, with its own flag
                        ' pair and the same 1500 ms limit before Abort.
                        beendenFlagMQTT = True
                        Dim Timeout1 As DateTime = DateTime.Now
                        Do While MQTTThreadActive
                            If (DateTime.Now - Timeout1).TotalMilliseconds > 1500 Then
                                MQTTThread.Abort()
                                Exit Do
                            End If
                        Loop
                    End If

                    errState = 10
                    ' MQTT starts after HTTP. If creating or starting it throws, errState 10 is
                    ' reported while the HTTP thread is already running, and DriverInit stays
                    ' True.
                    MQTTThread = New Thread(AddressOf MQTTHandler)
                    beendenFlagMQTT = False
                    MQTTThreadActive = True
                    MQTTThread.Start()

                    ' Reached only when both threads have started. From now on jobs take the
                    ' restart branch and connection settings are not parsed again. A different
                    ' server or topic string in a later job is stored in gAuftrag but is not
                    ' applied to IP, PortREST, User or Token.
                    DriverInit = False

                Catch ex As Exception
                    ' On setup failure the reply carries word 7 = 0 and word 8 = 10000. The method
                    ' returns before any queue entry is built, so this job's request is not queued
                    ' at all.
                    resString = "EX1.1." & errState & ": " & ex.ToString & vbCrLf & resString
                    iVKKDat(7) = 0
                    iVKKDat(8) = 10000
                    ' The whole array is written from index 0, so every other word goes back to
                    ' shared memory exactly as it arrived.
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub
                End Try

            Else

                ' On later jobs, each thread whose active flag is False is replaced. Abort on the
                ' old Thread object is tried first and any exception from it is ignored, so a
                ' thread that has already ended, or a platform where Abort throws, still gets a
                ' fresh thread.
                If MQTTThreadActive = False Then

                    Try
                        MQTTThread.Abort()
                    Catch ex As Exception

                    End Try
                    ' Each restart is logged before the new thread is created. MQTT is checked
                    ' before HTTP here, the reverse of the first setup order.
                    writeDebug(vbCrLf & "Restart MQTT Thread" & vbCrLf)
                    MQTTThread = New Thread(AddressOf MQTTHandler)
                    beendenFlagMQTT = False
                    MQTTThreadActive = True
                    MQTTThread.Start()
                End If

                ' Same replacement for the HTTP handler. No connection settings are parsed in this
                ' branch, so the values from the first successful setup stay in force.
                If HTTPThreadActive = False Then

                    Try
                        HTTPThread.Abort()
                    Catch ex As Exception

                    End Try
                    writeDebug(vbCrLf & "Restart HTTP Thread" & vbCrLf)

                    HTTPThread = New Thread(AddressOf HTTPClientHandler)
                    beendenFlagHTTP = False
                    HTTPThreadActive = True
                    HTTPThread.Start()
                End If

            End If

            ' Type 2 builds request entries that carry GR and PV and appends them to the back of
            ' AuftragsQ. Type 3 builds entries whose Arg values come from the job; apart from
            ' shading services, these are pushed to the front. Both types send the confirmation
            ' even when nothing was queued. Every other type falls through without a reply.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    ' A few fixed names are answered here without queuing anything, and the answer
                    ' goes into word 30 of the reply. Matching uses the lower-cased name, so
                    ' "Status_MQTT" also works. An empty name queues nothing but is still
                    ' confirmed.
                    Select Case gAuftrag.GlobalName.ToLower
                        Case ""

                        ' Word 30 becomes 1 while MQTT_Activ is set and 0 otherwise. status_rest
                        ' does the same from HTTP_Activ.
                        Case "status_mqtt"
                            If MQTT_Activ Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "status_rest"
                            If HTTP_Activ Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        ' debugwindow and debug_window are equivalent names; both report
                        ' ShowDebugWindow as 1 or 0 in word 30.
                        Case "debugwindow"
                            If ShowDebugWindow Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case "debug_window"
                            If ShowDebugWindow Then
                                iVKKDat(30) = 1
                            Else
                                iVKKDat(30) = 0
                            End If
                        Case Else
                            ' For VarTyp 8, a type 2 job queues nothing for any Datenbereich,
                            ' including 12 and 13, but is still confirmed below.
                            Select Case gAuftrag.VarTyp
                                Case 8
                                    Select Case gAuftrag.Datenbereich
                                        Case 12
                                            'Begin of Tasmota Lights Read Requests
                                            'end of Tasmota Lights Read Requests
                                        Case 13
                                            'Begin of DALI Lights Read Requests
                                            'end of DALI Lights Read Requests
                                    End Select
                                Case Else
                                    ' isDevice comes from a case-sensitive search for "/devices/",
                                    ' unlike the lower-cased status-name match. A name containing
                                    ' "/Devices/" is therefore treated as a zone-level name.
                                    Dim isDevice As Boolean = gAuftrag.GlobalName.Contains("/devices/")
                                    Dim ZoneName As String = ""
                                    Dim DeviceName As String = ""

                                    Try
                                        ' Example: for
                                        ' "/zones/kitchen/devices/lamp1/services/lighting",
                                        ' "zones/" is found at 1 and the substring from 7 is
                                        ' "kitchen/devices/...". The first slash, at 7, cuts it to
                                        ' "kitchen". "/devices/" is found at 14; adding 9 gives
                                        ' "lamp1/...", which is cut to "lamp1". Without "zones/",
                                        ' IndexOf returns -1 and the substring starts at 5.
                                        Dim ZoneIndex As Integer = gAuftrag.GlobalName.IndexOf("zones/")
                                        ZoneName = gAuftrag.GlobalName.Substring(ZoneIndex + 6)
                                        Dim stopIndex As Integer = ZoneName.IndexOf("/")
                                        ' The cut happens only when the slash comes after the
                                        ' first character. With no slash, the rest of the string
                                        ' is kept. A name like "zones//x" keeps "/x" with its
                                        ' leading slash.
                                        If stopIndex > 0 Then
                                            ZoneName = ZoneName.Remove(stopIndex)
                                        End If

                                        If isDevice Then
                                            Dim DeviceIndex As Integer = gAuftrag.GlobalName.IndexOf("/devices/")

                                            ' "/devices/" is known to be present because isDevice
                                            ' is True. The > 0 test only skips a name that begins
                                            ' with it, leaving DeviceName empty.
                                            If DeviceIndex > 0 Then
                                                DeviceName = gAuftrag.GlobalName.Substring(DeviceIndex + 9)
                                                stopIndex = DeviceName.IndexOf("/")

                                                If stopIndex > 0 Then
                                                    DeviceName = DeviceName.Remove(stopIndex)
                                                End If

                                            End If
                                        End If

                                    Catch ex As Exception
                                        ' A parse failure, for example a name shorter than five
                                        ' characters without "zones/", is only logged. ZoneName
                                        ' and DeviceName keep what they held before the throw,
                                        ' usually empty, and queuing still goes ahead.
                                        writeDebug("Error parsing Globalname: " & ex.ToString)
                                    End Try

                                    ' With Anzahl above 1, the same entry is queued once per
                                    ' count: Anzahl 4 with Datenbereich 5 on a device name appends
                                    ' four ID 454 entries. Only Datenbereich 5 and 11 queue
                                    ' anything inside this loop.
                                    If gAuftrag.Anzahl > 1 Then
                                        For iCount As Integer = 0 To gAuftrag.Anzahl - 1
                                            Select Case gAuftrag.Datenbereich
                                                Case 5
                                                    Try
                                                        If isDevice Then
                                                            Dim cm As New Auftrag With {.ID = 454, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            ' Exit Select leaves only the Datenbereich select,
                                                            ' not the For loop. The loop moves on to the next
                                                            ' count without also queuing the zone entry.
                                                            Exit Select
                                                        End If

                                                        ' In every branch that tests isDevice, the device
                                                        ' entry's ID is the zone entry's ID plus 100 (454
                                                        ' against 354 here), and the zone entry carries an
                                                        ' empty Device.
                                                        Dim cmd As New Auftrag With {.ID = 354, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock
                                                    Catch ex As Exception
                                                        writeDebug("error adding comand: " & ex.ToString)
                                                    End Try

                                                ' Datenbereich 11 inside the loop queues 467 or 367
                                                ' once per count, matching the single-count
                                                ' Datenbereich 11 request.
                                                Case 11
                                                    If isDevice Then
                                                        Dim cm As New Auftrag With {.ID = 467, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cm)
                                                        End SyncLock
                                                        Exit Select
                                                    End If

                                                    Dim cmd As New Auftrag With {.ID = 367, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cmd)
                                                    End SyncLock

                                            End Select

                                        Next
                                    Else
                                        ' With Anzahl 0 or 1, a single request is queued, chosen
                                        ' by Datenbereich. Values 2 and 4 are accepted but queue
                                        ' nothing, and unknown values are only logged. Each branch
                                        ' queues the device entry and exits with Exit Select, or
                                        ' otherwise queues the zone entry.
                                        Select Case gAuftrag.Datenbereich
                                            Case 2

                                            Case 4
                                                '1.2.Request Ambiente Name (8)	/communication-devices/suntracker[1-4]/config: { "name": "dd" }

                                            Case 0
                                                ' Scenen lesen - (für Web Gui) 

                                                If isDevice Then
                                                    ' /scenes/scene4/store
                                                    Dim cm As New Auftrag With {.ID = 451, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                ' Zone variant of the scene read: Device is empty,
                                                ' and Zone, GR and PV identify the request.
                                                Dim cmd As New Auftrag With {.ID = 351, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cmd)
                                                End SyncLock

                                            Case 1
                                                'Dimmen lesen (für Web Gui) lesen

                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 452, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                ' Zone variant of the dimming read, ID 352. GR and
                                                ' PV are copied as for every type 2 request.
                                                Dim cmd As New Auftrag With {.ID = 352, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cmd)
                                                End SyncLock

                                            Case 3 'Color Read Requests 
                                                'Tunable White Read Requests
                                                'Color Changing Read Requests

                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 453, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                ' Zone variant of the colour read, ID 353.
                                                Dim cmd As New Auftrag With {.ID = 353, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cmd)
                                                End SyncLock

                                            Case 5 'SunTracker Read Requests 
                                                ' /services/suntracker xxx
                                                Try
                                                    ' The sun-tracker request is queued only for Offset
                                                    ' 0. Any other offset queues nothing, though the job
                                                    ' is still confirmed.
                                                    If gAuftrag.Offset = 0 Then
                                                        If isDevice Then
                                                            Dim cm As New Auftrag With {.ID = 454, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            Exit Select
                                                        End If

                                                        Dim cmd As New Auftrag With {.ID = 354, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock
                                                    End If
                                                Catch ex As Exception
                                                    writeDebug("error adding comand: " & ex.ToString)
                                                End Try

                                            Case 6 'Shading Read Requests

                                                ' Select Case True takes the first matching service
                                                ' in the order blind, screen, slat, window. A name
                                                ' that matches none of them queues nothing. The
                                                ' match uses the lower-cased name, while ZoneName
                                                ' and DeviceName keep their original case.
                                                Select Case True
                                                    Case gAuftrag.GlobalName.ToLower.Contains("/services/blind") 'Blind
                                                        If isDevice Then
                                                            ' services/blind/device
                                                            Dim cm As New Auftrag With {.ID = 455, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            Exit Select
                                                        End If

                                                        Dim cmd As New Auftrag With {.ID = 355, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock

                                                    Case gAuftrag.GlobalName.ToLower.Contains("/services/screen")
                                                        'Screen
                                                        If isDevice Then
                                                            ' services/screen/device
                                                            Dim cm As New Auftrag With {.ID = 457, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            Exit Select
                                                        End If

                                                        Dim cmd As New Auftrag With {.ID = 357, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock

                                                    Case gAuftrag.GlobalName.ToLower.Contains("/services/slat") 'Slat
                                                        If isDevice Then
                                                            Dim cm As New Auftrag With {.ID = 456, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            Exit Select
                                                        End If

                                                        Dim cmd As New Auftrag With {.ID = 356, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock

                                                    Case gAuftrag.GlobalName.ToLower.Contains("/services/window") 'Window
                                                        If isDevice Then
                                                            Dim cm As New Auftrag With {.ID = 458, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                            SyncLock AuftragsQLock
                                                                AuftragsQ.AddLast(cm)
                                                            End SyncLock
                                                            Exit Select
                                                        End If

                                                        Dim cmd As New Auftrag With {.ID = 358, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cmd)
                                                        End SyncLock

                                                End Select

                                            ' Datenbereich 8 queues a single request: 464 for a
                                            ' device name or 364 for a zone.
                                            Case 8
                                                ' 8.1.Request Scene RGB / RGBW (12)	/scenes/[00001]/config: { "colorvalues": [ 255, 0, 0, 255 ], "colorSpace": "RGB|RGBW" }
                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 464, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cm)
                                                    End SyncLock

                                                    Exit Select
                                                End If

                                                Dim cmd As New Auftrag With {.ID = 364, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cmd)
                                                End SyncLock

                                                '8.1.Request Scene Color Temperatur (13)	/scenes/[00001]/config: { "temperature": 3200 }

                                                '8.3.Request Scene Dimmen (14)	/scenes/[00001]/config: { "value": 100 }

                                                '8.6.Request Scene Name (8)	/scenes/[00001]/config: { "value": 100 }
                                            Case 11
                                                '1.2.Request Ambiente Color (31)	/communication-devices/rgb/config: { "value": 0 }

                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 467, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                Dim cmd As New Auftrag With {.ID = 367, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cmd)
                                                End SyncLock

                                            ' Datenbereich 18 ignores the zone and device and
                                            ' queues ID 5 with only GR and PV, whether or not the
                                            ' name contains "/devices/".
                                            Case 18 ' Alarmstatus
                                                Dim cm As New Auftrag With {.ID = 5, .Zone = "", .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddLast(cm)
                                                End SyncLock
                                            Case Else
                                                ' Unknown Datenbereich values are logged with GR and
                                                ' PV. Nothing is queued, but the job is still
                                                ' confirmed.
                                                writeDebug("(" & gAuftrag.GR & "/" & gAuftrag.PV & ") Datenbereich nicht erkannt = " & gAuftrag.Datenbereich)

                                        End Select

                                    End If
                            End Select

                    End Select

                    ' Word 30 may hold a status answer from the name lookup above. It goes back in
                    ' the same array as the confirmation.
                    iVKKDat(7) = AuftragNR ' Status = 0 & FIFO Eintrag löschen
                    iVKKDat(8) = 0 ' Kein Fehler 

                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub

                ' Type 3 jobs carry their value in the iVKKDat words from 30 on, or in a "=value"
                ' suffix of GlobalName, depending on the branch.
                Case 3
                    Select Case gAuftrag.GlobalName.ToLower
                        Case ""


                        Case "debugwindow"
                            ' Any positive word 30 turns the debug window on; zero or a negative
                            ' value turns it off.
                            If iVKKDat(30) > 0 Then
                                ShowDebugWindow = True
                            Else
                                ShowDebugWindow = False
                            End If
                        Case "debug_window"
                            If iVKKDat(30) > 0 Then
                                ShowDebugWindow = True
                            Else
                                ShowDebugWindow = False
                            End If
                        Case Else
                            Dim isDevice As Boolean = gAuftrag.GlobalName.Contains("/devices/")
                            Dim ZoneName As String = ""
                            Dim DeviceName As String = ""

                            Try
                                Dim ZoneIndex As Integer = gAuftrag.GlobalName.IndexOf("zones/")
                                ZoneName = gAuftrag.GlobalName.Substring(ZoneIndex + 6)
                                Dim stopIndex As Integer = ZoneName.IndexOf("/")
                                If stopIndex > 0 Then
                                    ZoneName = ZoneName.Remove(stopIndex)
                                End If

                                If isDevice Then
                                    Dim DeviceIndex As Integer = gAuftrag.GlobalName.IndexOf("/devices/")

                                    If DeviceIndex > 0 Then
                                        DeviceName = gAuftrag.GlobalName.Substring(DeviceIndex + 9)
                                        stopIndex = DeviceName.IndexOf("/")

                                        If stopIndex > 0 Then
                                            DeviceName = DeviceName.Remove(stopIndex)
                                        End If

                                    End If
                                End If

                            Catch ex As Exception
                                writeDebug("Error parsing Globalname: " & ex.ToString)
                            End Try

                            ' The parsed pair is logged before any entry is built, so an empty
                            ' ZoneName from a failed parse shows up here.
                            writeDebug(ZoneName & " / " & DeviceName)

                            ' With VarTyp 8, Offset selects which job word holds the value, namely
                            ' word 30 + Offset. For example, Offset 3 reads word 33 and Offset 6
                            ' reads word 36. Offsets 9, 10 and 11 all read the three colour words
                            ' 39 to 41 together.
                            If gAuftrag.VarTyp = 8 Then

                                Select Case gAuftrag.Datenbereich
                                    ' Datenbereich 12 builds IDs in the 300 range and 13 the
                                    ' matching IDs in the 400 range. Both use the same offsets,
                                    ' clamps and word positions, and both push to the front of the
                                    ' queue.
                                    Case 12 ' Tasmota Lights Write Requests
                                        Select Case gAuftrag.Offset
                                            Case 0 ' Switch On/Off
                                                ' Switch values are clamped to 0..20 and stored
                                                ' back, so the reply shows the value that was
                                                ' queued: 25 becomes 20 and -3 becomes 0.
                                                Dim tmpStuValue As Integer = iVKKDat(30)
                                                If tmpStuValue < 0 Then tmpStuValue = 0
                                                If tmpStuValue > 20 Then tmpStuValue = 20

                                                iVKKDat(30) = tmpStuValue

                                                Dim cmd As New Auftrag With {.ID = 301, .Zone = ZoneName, .Device = "", .Arg1 = tmpStuValue}
                                                SyncLock AuftragsQLock
                                                    ' AddFirst puts this entry ahead of everything
                                                    ' already in the queue, including type 2 requests
                                                    ' appended with AddLast.
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                ' The log shows words 30, 33, 36, 39, 40 and 41
                                                ' after clamping, which together cover the values of
                                                ' every offset.
                                                writeDebug("Array Auftrag 1 : " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 3 ' Dim Level

                                                ' The dim level is clamped to 0..100 and written
                                                ' back: 150 is sent and returned as 100.
                                                Dim tmpLumValue As Integer = iVKKDat(33)
                                                If tmpLumValue < 0 Then tmpLumValue = 0
                                                If tmpLumValue > 100 Then tmpLumValue = 100

                                                iVKKDat(33) = tmpLumValue

                                                Dim cmd As New Auftrag With {.ID = 302, .Zone = ZoneName, .Device = "", .Arg1 = tmpLumValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 3: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 5 ' Jalousie AUF/AB
                                                ' Bit 1 takes precedence over bit 2: 3 gives UP, 2
                                                ' gives DOWN, and a value with neither bit gives
                                                ' STOP. No scope is derived here; Arg2 is always
                                                ' BOTH, and Zone and Device are both filled.
                                                Dim tmpRollerValue As Integer = iVKKDat(35)
                                                Dim tmpRollerCmd As String = ""
                                                Select Case True
                                                    Case (tmpRollerValue And 1) <> 0
                                                        tmpRollerCmd = "UP"
                                                    Case (tmpRollerValue And 2) <> 0
                                                        tmpRollerCmd = "DOWN"
                                                    Case Else
                                                        tmpRollerCmd = "STOP"
                                                End Select

                                                Select Case True
                                                    Case (tmpRollerValue And 256 And 512) <> 0
                                                    Case (tmpRollerValue And 256) <> 0
                                                End Select

                                                Dim cmd As New Auftrag With {.ID = 312, .Zone = ZoneName, .Device = DeviceName, .Arg1 = tmpRollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Case 6 ' Tunable White WW / KW

                                                ' Colour temperature is held within 2700..6500: 2000
                                                ' becomes 2700 and 8000 becomes 6500. The clamped
                                                ' value is written back into word 36.
                                                Dim tmpKelvinValue As Integer = iVKKDat(36)
                                                If tmpKelvinValue < 2700 Then tmpKelvinValue = 2700
                                                If tmpKelvinValue > 6500 Then tmpKelvinValue = 6500

                                                iVKKDat(36) = tmpKelvinValue

                                                Dim cmd As New Auftrag With {.ID = 303, .Zone = ZoneName, .Device = "", .Arg1 = tmpKelvinValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 6: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 8 ' Jalousie oben/unten
                                                ' Same bit decoding as Offset 5, but read from word
                                                ' 38 and queued as ID 313.
                                                Dim tmpRollerValue As Integer = iVKKDat(38)      ' lesen
                                                Dim tmpRollerCmd As String = ""                  ' string für Cmd Statement

                                                Select Case True                                 ' je nach ZustandBit wird Bedienung fest gelegt
                                                    Case (tmpRollerValue And 1) <> 0
                                                        tmpRollerCmd = "UP"
                                                    Case (tmpRollerValue And 2) <> 0
                                                        tmpRollerCmd = "DOWN"
                                                    Case Else
                                                        tmpRollerCmd = "STOP"
                                                End Select

                                                Select Case True
                                                    Case (tmpRollerValue And 256 And 512) <> 0
                                                    Case (tmpRollerValue And 256) <> 0
                                                End Select
                                                Dim cmd As New Auftrag With {.ID = 313, .Zone = ZoneName, .Device = DeviceName, .Arg1 = tmpRollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Case 9, 10, 11 ' Tunable RGB Farbe (Rot, Grün, Blau

                                                ' Each channel is clamped to 0..255, written back,
                                                ' and formatted as two uppercase hex digits. For
                                                ' example, 300, -5 and 128 give "#FF0080".
                                                Dim R As Integer = iVKKDat(39)
                                                If R < 0 Then R = 0
                                                If R > 255 Then R = 255
                                                Dim G As Integer = iVKKDat(40)
                                                If G < 0 Then G = 0
                                                If G > 255 Then G = 255
                                                Dim B As Integer = iVKKDat(41)
                                                If B < 0 Then B = 0
                                                If B > 255 Then B = 255

                                                iVKKDat(39) = R
                                                iVKKDat(40) = G
                                                iVKKDat(41) = B

                                                Dim cmd As New Auftrag With {.ID = 304, .Zone = ZoneName, .Device = "", .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 9: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            ' Any other offset queues nothing, and the job is
                                            ' confirmed with its words unchanged.
                                            Case Else

                                        End Select

                                    ' Same offsets as Datenbereich 12, with IDs 401 to 404, 412
                                    ' and 413. In both blocks only the roller entries carry the
                                    ' device name; the others send an empty Device.
                                    Case 13 ' DALI Lights Write Requests

                                        Select Case gAuftrag.Offset
                                            Case 0 ' Switch On/Off
                                                ' Switch value clamped to 0..20 and written back to
                                                ' word 30, as in the Datenbereich 12 block.
                                                Dim tmpStuValue As Integer = iVKKDat(30)
                                                If tmpStuValue < 0 Then tmpStuValue = 0
                                                If tmpStuValue > 20 Then tmpStuValue = 20

                                                iVKKDat(30) = tmpStuValue

                                                Dim cmd As New Auftrag With {.ID = 401, .Zone = ZoneName, .Device = "", .Arg1 = tmpStuValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 1 : " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 3 ' Dim Level

                                                Dim tmpLumValue As Integer = iVKKDat(33)
                                                If tmpLumValue < 0 Then tmpLumValue = 0
                                                If tmpLumValue > 100 Then tmpLumValue = 100

                                                iVKKDat(33) = tmpLumValue

                                                Dim cmd As New Auftrag With {.ID = 402, .Zone = ZoneName, .Device = "", .Arg1 = tmpLumValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 3: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 5 ' Jalousie AUF/AB
                                                Dim tmpRollerValue As Integer = iVKKDat(35)
                                                Dim tmpRollerCmd As String = ""
                                                Select Case True
                                                    Case (tmpRollerValue And 1) <> 0
                                                        tmpRollerCmd = "UP"
                                                    Case (tmpRollerValue And 2) <> 0
                                                        tmpRollerCmd = "DOWN"
                                                    Case Else
                                                        tmpRollerCmd = "STOP"
                                                End Select

                                                Select Case True
                                                    Case (tmpRollerValue And 256 And 512) <> 0
                                                    Case (tmpRollerValue And 256) <> 0
                                                End Select

                                                ' Arg2 is fixed to BOTH, as for Offset 5 in
                                                ' Datenbereich 12.
                                                Dim cmd As New Auftrag With {.ID = 412, .Zone = ZoneName, .Device = DeviceName, .Arg1 = tmpRollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Case 6 ' Tunable White WW / KW

                                                Dim tmpKelvinValue As Integer = iVKKDat(36)
                                                If tmpKelvinValue < 2700 Then tmpKelvinValue = 2700
                                                If tmpKelvinValue > 6500 Then tmpKelvinValue = 6500

                                                iVKKDat(36) = tmpKelvinValue

                                                Dim cmd As New Auftrag With {.ID = 403, .Zone = ZoneName, .Device = "", .Arg1 = tmpKelvinValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 6: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case 8 ' Jalousie oben/unten
                                                Dim tmpRollerValue As Integer = iVKKDat(38)
                                                Dim tmpRollerCmd As String = ""
                                                Select Case True
                                                    Case (tmpRollerValue And 1) <> 0
                                                        tmpRollerCmd = "UP"
                                                    Case (tmpRollerValue And 2) <> 0
                                                        tmpRollerCmd = "DOWN"
                                                    Case Else
                                                        tmpRollerCmd = "STOP"
                                                End Select

                                                Select Case True
                                                    Case (tmpRollerValue And 256 And 512) <> 0
                                                    Case (tmpRollerValue And 256) <> 0

                                                End Select

                                                Dim cmd As New Auftrag With {.ID = 413, .Zone = ZoneName, .Device = DeviceName, .Arg1 = tmpRollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Case 9, 10, 11 ' Tunable RGB Farbe (Rot, Grün, Blau
                                                Dim R As Integer = iVKKDat(39)
                                                If R < 0 Then R = 0
                                                If R > 255 Then R = 255
                                                Dim G As Integer = iVKKDat(40)
                                                If G < 0 Then G = 0
                                                If G > 255 Then G = 255
                                                Dim B As Integer = iVKKDat(41)
                                                If B < 0 Then B = 0
                                                If B > 255 Then B = 255

                                                iVKKDat(39) = R
                                                iVKKDat(40) = G
                                                iVKKDat(41) = B

                                                Dim cmd As New Auftrag With {.ID = 404, .Zone = ZoneName, .Device = "", .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                                writeDebug("Array Auftrag 9: " & iVKKDat(30) & " " & iVKKDat(33) & " " & iVKKDat(36) & " " & iVKKDat(39) & " " & iVKKDat(40) & " " & iVKKDat(41))

                                            Case Else

                                        End Select
                                    ' Any other Datenbereich with VarTyp 8 queues nothing but
                                    ' still gets the confirmation.
                                    Case Else

                                End Select

                            Else
                                ' For other VarTyp values with Anzahl above 1, only Datenbereich 5
                                ' acts, and it queues a single colour entry rather than one per
                                ' count. Datenbereich 21 and anything else queue nothing.
                                If gAuftrag.Anzahl > 1 Then
                                    Select Case gAuftrag.Datenbereich

                                        Case 5
                                            Try

                                                ' The colour here comes from words 30, 31 and 32,
                                                ' not from 39 to 41 as in the VarTyp 8 layout. Each
                                                ' channel is clamped to 0..255 and stored back.
                                                Dim R As Integer = iVKKDat(30)
                                                If R < 0 Then R = 0
                                                If R > 255 Then R = 255
                                                Dim G As Integer = iVKKDat(31)
                                                If G < 0 Then G = 0
                                                If G > 255 Then G = 255
                                                Dim B As Integer = iVKKDat(32)
                                                If B < 0 Then B = 0
                                                If B > 255 Then B = 255

                                                iVKKDat(30) = R
                                                iVKKDat(31) = G
                                                iVKKDat(32) = B

                                                If isDevice Then
                                                    ' The device colour uses ID 404 and the zone colour
                                                    ' 304, the same IDs the VarTyp 8 colour offsets use
                                                    ' for Datenbereich 13 and 12.
                                                    Dim cmd12 As New Auftrag With {.ID = 404, .Zone = ZoneName, .Device = DeviceName, .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddFirst(cmd12)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                Dim cmd As New Auftrag With {.ID = 304, .Zone = ZoneName, .Device = "", .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Catch ex As Exception
                                                writeDebug("error adding comand: " & ex.ToString)
                                            End Try


                                        Case 21 ' Common Switch DPTs  
                                            ' Datenbereich 21 exits at once for zone names and
                                            ' reaches the end for device names; in both cases
                                            ' nothing is queued.
                                            If isDevice = False Then Exit Select


                                        Case Else


                                    End Select
                                Else
                                    ' Single-value writes. Several kinds take the value from a
                                    ' numeric suffix after the last "=" in GlobalName, or else
                                    ' from word 30. Create_CB_Array receives {0} when a suffix
                                    ' supplied the value, or when storing a scene, and the clamped
                                    ' value itself when word 30 supplied it.
                                    Select Case gAuftrag.Datenbereich
                                        ' Datenbereich 7 to 11 are confirmed without anything
                                        ' being queued.
                                        Case 7, 8, 9, 10, 11

                                        Case 0 ' Scene Store/Scene/Scene off
                                            ' stuValue starts as word 30 and is replaced only by a
                                            ' numeric suffix. The branches below handle a scene
                                            ' store, a scene chosen by suffix, and a scene chosen
                                            ' by word 30.
                                            Dim stuValue As Integer = iVKKDat(30) ' Basierend darauf bauen

                                            'services/scene/store=1
                                            If gAuftrag.GlobalName.ToLower.Contains("services/scene/store") Then
                                                If gAuftrag.GlobalName.ToLower.Contains("services/scene/store=") Then
                                                    ' Split keeps only the text after the last "=":
                                                    ' "services/scene/store=7" gives 7. IsNumeric also
                                                    ' accepts strings such as "7.6", which CInt rounds
                                                    ' to 8. A numeric string outside Integer range makes
                                                    ' CInt throw, which ends the job with the 10001
                                                    ' reply.
                                                    Dim tSep As String() = gAuftrag.GlobalName.Split("=")

                                                    If IsNumeric(tSep(tSep.Length - 1).Trim) Then
                                                        stuValue = CInt(tSep(tSep.Length - 1).Trim)

                                                        ' Only a suffix value is clamped to 0..20 here.
                                                        ' Without a numeric suffix, the store entry gets
                                                        ' word 30 exactly as it arrived.
                                                        If stuValue < 0 Then stuValue = 0
                                                        If stuValue > 20 Then stuValue = 20
                                                    End If
                                                End If

                                                If isDevice Then
                                                    ' Store entries use 416 for a device or 316 for a
                                                    ' zone and are pushed to the front. The store path
                                                    ' then passes {0} to the callback array and leaves
                                                    ' the select without queuing a scene selection.
                                                    Dim cm As New Auftrag With {.ID = 416, .Zone = ZoneName, .Device = DeviceName, .Arg1 = stuValue}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddFirst(cm)
                                                    End SyncLock
                                                Else
                                                    Dim cmd As New Auftrag With {.ID = 316, .Zone = ZoneName, .Device = "", .Arg1 = stuValue}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddFirst(cmd)
                                                    End SyncLock
                                                End If

                                                Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {0})

                                            Else

                                                ' A "services/scene=n" suffix is clamped to 0..20.
                                                ' If the suffix is not numeric, stuValue stays the
                                                ' unclamped word 30 and Create_CB_Array is not
                                                ' called.
                                                If gAuftrag.GlobalName.ToLower.Contains("services/scene=") Then

                                                    Dim tSep As String() = gAuftrag.GlobalName.Split("=")

                                                    If IsNumeric(tSep(tSep.Length - 1).Trim) Then
                                                        stuValue = CInt(tSep(tSep.Length - 1).Trim)

                                                        If stuValue < 0 Then stuValue = 0
                                                        If stuValue > 20 Then stuValue = 20

                                                        Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {0})
                                                    End If

                                                Else

                                                    ' Bit 256 is removed before clamping, so 261 becomes
                                                    ' 5 and 256 becomes 0. A value still above 20
                                                    ' afterwards, such as 515 (512 + 3), clamps to 20.
                                                    If (stuValue And 256) <> 0 Then
                                                        stuValue -= 256
                                                    End If

                                                    If stuValue < 0 Then stuValue = 0
                                                    If stuValue > 20 Then stuValue = 20

                                                    iVKKDat(30) = stuValue ' Safeguarding the scene value 0-20

                                                    ' This path gives the callback array the scene
                                                    ' number itself, unlike the suffix paths, which pass
                                                    ' 0.
                                                    Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {stuValue})

                                                End If

                                                ' The suffix path and the word 30 path both end by
                                                ' queuing a scene selection: 401 for a device or 301
                                                ' for a zone.
                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 401, .Zone = ZoneName, .Device = DeviceName, .Arg1 = stuValue}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddFirst(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                Dim cmd As New Auftrag With {.ID = 301, .Zone = ZoneName, .Device = "", .Arg1 = stuValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            End If

                                        Case 1 'Dimming
                                            Dim lumValue As Integer = iVKKDat(30) ' Basierend darauf bauen
                                            ' The dim value comes from a "services/lighting=n"
                                            ' suffix or from word 30, and is clamped to 0..100
                                            ' unless the suffix is not numeric, in which case word
                                            ' 30 is used unclamped. Word 30 is never rewritten in
                                            ' this case, so the reply carries the value as it
                                            ' arrived.
                                            If gAuftrag.GlobalName.ToLower.Contains("services/lighting=") Then
                                                Dim cmdComp() As String = gAuftrag.GlobalName.Split("=")

                                                If IsNumeric(cmdComp(cmdComp.Length - 1).Trim) Then
                                                    lumValue = CInt(cmdComp(cmdComp.Length - 1).Trim)

                                                    If lumValue < 0 Then lumValue = 0
                                                    If lumValue > 100 Then lumValue = 100

                                                    Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {0})
                                                End If
                                            Else
                                                If lumValue < 0 Then lumValue = 0
                                                If lumValue > 100 Then lumValue = 100
                                                Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {lumValue})
                                            End If

                                            If isDevice Then
                                                Dim cm As New Auftrag With {.ID = 402, .Zone = ZoneName, .Device = DeviceName, .Arg1 = lumValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cm)
                                                End SyncLock
                                                Exit Select
                                            End If

                                            Dim cmd As New Auftrag With {.ID = 302, .Zone = ZoneName, .Device = "", .Arg1 = lumValue}
                                            SyncLock AuftragsQLock
                                                AuftragsQ.AddFirst(cmd)
                                            End SyncLock

                                        Case 2 'Shading
                                            ' Bits of word 30: 1 = UP, 2 = DOWN (UP wins if both
                                            ' are set), neither = STOP; bits 256 and 512 choose
                                            ' the scope. For example, 513 gives UP with INDIRECT,
                                            ' 771 (512 + 256 + 3) gives UP with BOTH, and 0 gives
                                            ' STOP with BOTH.
                                            Dim rollerValue As Integer = iVKKDat(30) ' Lesen
                                            Dim rollerCmd As String = "" ' Basierend darauf bauen
                                            Dim rollerScope As String = "BOTH" '(BOTH, DIRECT, INDIRECT))

                                            ' ((PG_Var And 256) And (PG_Var And 512))= 256 direct, 512 in Scene
                                            ' PG_Var And 256 = direct
                                            ' PG_Var And 512 = in scene

                                            Select Case True
                                                Case (rollerValue And 1) <> 0
                                                    rollerCmd = "UP"
                                                Case (rollerValue And 2) <> 0
                                                    rollerCmd = "DOWN"
                                                Case Else
                                                    rollerCmd = "STOP"
                                            End Select

                                            Select Case True
                                                Case (rollerValue And 256) <> 0 AndAlso (rollerValue And 512) <> 0
                                                    rollerScope = "BOTH"
                                                Case (rollerValue And 256) <> 0
                                                    rollerScope = "DIRECT"
                                                Case (rollerValue And 512) <> 0
                                                    rollerScope = "INDIRECT"
                                            End Select

                                            ' The device entry always passes BOTH as Arg2,
                                            ' whatever the scope bits say. Only the zone entry
                                            ' carries rollerScope.
                                            If isDevice Then
                                                Dim cm As New Auftrag With {.ID = 412, .Zone = ZoneName, .Device = DeviceName, .Arg1 = rollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cm)
                                                End SyncLock
                                                Exit Select
                                            End If

                                            Dim cmd As New Auftrag With {.ID = 312, .Zone = ZoneName, .Device = "", .Arg1 = rollerCmd, .Arg2 = rollerScope}
                                            SyncLock AuftragsQLock
                                                AuftragsQ.AddFirst(cmd)
                                            End SyncLock

                                        Case 3 'Color Write Requests
                                            '/services/tunablewhite=5000
                                            Dim kelvinValue As Integer = iVKKDat(30) ' Basierend darauf bauen
                                            ' Kelvin comes from a "services/tunablewhite=n" suffix
                                            ' or from word 30 and is clamped to 2700..6500. A
                                            ' non-numeric suffix leaves word 30 unclamped, and
                                            ' word 30 is not rewritten.
                                            If gAuftrag.GlobalName.ToLower.Contains("services/tunablewhite=") Then
                                                Dim cmdComp() As String = gAuftrag.GlobalName.Split("=")

                                                If IsNumeric(cmdComp(cmdComp.Length - 1).Trim) Then
                                                    kelvinValue = CInt(cmdComp(cmdComp.Length - 1).Trim)

                                                    If kelvinValue < 2700 Then kelvinValue = 2700
                                                    If kelvinValue > 6500 Then kelvinValue = 6500

                                                    Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {0})
                                                End If
                                            Else
                                                If kelvinValue < 2700 Then kelvinValue = 2700
                                                If kelvinValue > 6500 Then kelvinValue = 6500
                                                Create_CB_Array(gAuftrag.GR, gAuftrag.PV, 0, 1, {kelvinValue})
                                            End If

                                            If isDevice Then
                                                Dim cm As New Auftrag With {.ID = 403, .Zone = ZoneName, .Device = DeviceName, .Arg1 = kelvinValue}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cm)
                                                End SyncLock
                                                Exit Select
                                            End If

                                            Dim cmd As New Auftrag With {.ID = 303, .Zone = ZoneName, .Device = "", .Arg1 = kelvinValue}
                                            SyncLock AuftragsQLock
                                                AuftragsQ.AddFirst(cmd)
                                            End SyncLock

                                        Case 4 'Color Rollo Requests
                                            ' Same bit and scope decoding as Datenbereich 2,
                                            ' queued as 413 for a device or 313 for a zone; the
                                            ' device entry again passes BOTH.
                                            Dim rollerValue As Integer = iVKKDat(30) ' Lesen
                                            Dim rollerCmd As String = "" ' Basierend darauf bauen
                                            Dim rollerScope As String = "BOTH" '(BOTH, DIRECT, INDIRECT))

                                            Select Case True
                                                Case (rollerValue And 1) <> 0
                                                    rollerCmd = "UP"
                                                Case (rollerValue And 2) <> 0
                                                    rollerCmd = "DOWN"
                                                Case Else
                                                    rollerCmd = "STOP"
                                            End Select

                                            Select Case True
                                                Case (rollerValue And 256) <> 0 AndAlso (rollerValue And 512) <> 0
                                                    rollerScope = "BOTH"
                                                Case (rollerValue And 256) <> 0
                                                    rollerScope = "DIRECT"
                                                Case (rollerValue And 512) <> 0
                                                    rollerScope = "INDIRECT"
                                            End Select

                                            If isDevice Then
                                                Dim cm As New Auftrag With {.ID = 413, .Zone = ZoneName, .Device = DeviceName, .Arg1 = rollerCmd, .Arg2 = "BOTH"}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cm)
                                                End SyncLock
                                                Exit Select
                                            End If

                                            Dim cmd As New Auftrag With {.ID = 313, .Zone = ZoneName, .Device = "", .Arg1 = rollerCmd, .Arg2 = rollerScope}
                                            SyncLock AuftragsQLock
                                                AuftragsQ.AddFirst(cmd)
                                            End SyncLock


                                        Case 5 ' 5.1.Write RGB / RGBW (15)	services/color=#ff00ff + services/white=255  

                                            Try
                                                ' Same colour handling as the multi-count colour
                                                ' case: words 30 to 32 are clamped, written back,
                                                ' and sent as a "#RRGGBB" string, so 255, 0, 255
                                                ' gives "#FF00FF".
                                                Dim R As Integer = iVKKDat(30)
                                                If R < 0 Then R = 0
                                                If R > 255 Then R = 255
                                                Dim G As Integer = iVKKDat(31)
                                                If G < 0 Then G = 0
                                                If G > 255 Then G = 255
                                                Dim B As Integer = iVKKDat(32)
                                                If B < 0 Then B = 0
                                                If B > 255 Then B = 255

                                                iVKKDat(30) = R
                                                iVKKDat(31) = G
                                                iVKKDat(32) = B

                                                If isDevice Then
                                                    Dim cm As New Auftrag With {.ID = 404, .Zone = ZoneName, .Device = DeviceName, .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddFirst(cm)
                                                    End SyncLock
                                                    Exit Select
                                                End If

                                                Dim cmd As New Auftrag With {.ID = 304, .Zone = ZoneName, .Device = "", .Arg1 = "#" & R.ToString("X2") & G.ToString("X2") & B.ToString("X2")}
                                                SyncLock AuftragsQLock
                                                    AuftragsQ.AddFirst(cmd)
                                                End SyncLock

                                            Catch ex As Exception
                                                writeDebug("error adding comand: " & ex.ToString)
                                            End Try
                                        Case 6 'Shading Write Requests
                                            ' Shading service writes carry only GR and PV and are
                                            ' appended with AddLast rather than pushed to the
                                            ' front, so no value word is read. The first service
                                            ' matched in the order blind, screen, slat, window
                                            ' wins, and a name matching none of them queues
                                            ' nothing.
                                            Select Case True
                                                Case gAuftrag.GlobalName.ToLower.Contains("/services/blind") 'Blind

                                                    If isDevice Then
                                                        'services/blind/device
                                                        Dim cm As New Auftrag With {.ID = 405, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cm)
                                                        End SyncLock
                                                        Exit Select
                                                    End If

                                                    Dim cmd As New Auftrag With {.ID = 305, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cmd)
                                                    End SyncLock

                                                Case gAuftrag.GlobalName.ToLower.Contains("/services/screen") 'Screen
                                                    If isDevice Then
                                                        Dim cm As New Auftrag With {.ID = 407, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cm)
                                                        End SyncLock
                                                        Exit Select
                                                    End If

                                                    Dim cmd As New Auftrag With {.ID = 307, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cmd)
                                                    End SyncLock

                                                Case gAuftrag.GlobalName.ToLower.Contains("/services/slat") 'Slat
                                                    If isDevice Then
                                                        Dim cm As New Auftrag With {.ID = 406, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cm)
                                                        End SyncLock
                                                        Exit Select
                                                    End If

                                                    Dim cmd As New Auftrag With {.ID = 306, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cmd)
                                                    End SyncLock

                                                Case gAuftrag.GlobalName.ToLower.Contains("/services/window") 'Window
                                                    If isDevice Then
                                                        Dim cm As New Auftrag With {.ID = 408, .Zone = ZoneName, .Device = DeviceName, .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                        SyncLock AuftragsQLock
                                                            AuftragsQ.AddLast(cm)
                                                        End SyncLock
                                                        Exit Select
                                                    End If

                                                    Dim cmd As New Auftrag With {.ID = 308, .Zone = ZoneName, .Device = "", .GR = gAuftrag.GR, .PV = gAuftrag.PV}
                                                    SyncLock AuftragsQLock
                                                        AuftragsQ.AddLast(cmd)
                                                    End SyncLock

                                            End Select

                                        ' Datenbereich 20 and any value not listed are confirmed
                                        ' without anything being queued.
                                        Case 20

                                    End Select
                                End If
                            End If
                    End Select


                    ' Any clamped values stored into iVKKDat above reach shared memory here.
                    ' Because iVKKDat is ByRef, the caller's array holds the same values.
                    iVKKDat(7) = AuftragNR ' Status = 0 & FIFO Eintrag löschen
                    iVKKDat(8) = 0 ' Kein Fehler 
                    CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
                    Exit Sub

                Case Else

            End Select


        Catch ex As Exception
            resString = "EX1: " & ex.ToString & vbCrLf & resString
            ' Words changed before the exception, such as clamped values or a status answer, are
            ' copied out together with the error code.
            iVKKDat(7) = 0 ' Antwort wieder in die Memory Map kopieren
            iVKKDat(8) = 10001 ' Schlimmer als wie EX1001 geht nicht :-)
            CopyToMemory(MemoryMap_DRANETRA_Job_Write, iVKKDat, 0, iVKKDat.Length)
            Exit Sub
        End Try
        ' Types 2 and 3, the setup error path and the outer exception handler leave with Exit
        ' Sub before this line. It runs only for other job types, and then nothing is written
        ' back to shared memory.
        resString = "kein copy to memory: " & gAuftrag.AuftragNR & " " & gAuftrag.Auftragstyp & " " & gAuftrag.GlobalName

    End Sub

End Module
