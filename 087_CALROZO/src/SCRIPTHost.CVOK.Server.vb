' Lets scripts reach the running host through the two IVOK interfaces: web-session queries,
' numbered raw TCP client channels and UDP datagrams, script timers, per-channel job counters and
' write queues, the system event word, and picture, field and server status values. The TCP
' methods share the SK_TCP array, where script channel n lives at index n-1. TCP_INIT must fill a
' channel before TCP_Receive, TCP_Send or TCP_Close can use it. The other methods read or write
' module-level state of the enclosing host, such as Kanal_Info, Schreibauftrag, wsServer and the
' global system word and timer. Many methods catch their own exceptions and report failure as 0,
' an empty string or Nothing rather than throwing.
Imports FB_Interfaces
Imports FB_Interfaces.Lannetec
Imports UtilityHttp
Imports System.Net
Imports System.Net.Sockets
Imports FB_Interfaces.ScriptingActions
Partial Public Class SCRIPTHost
    Partial Public Class CVOK
        Implements ScriptingInterfaces.Lannetec.IVOK, FB_Interfaces.Lannetec.IVOK

        ' TCP-Kanäle der Skripte, Kanal n auf Index n-1
        Private SK_TCP() As TcpClient
        ''' <summary>
        ''' A single UDP client shared by all UDP_Send calls. Each send closes the previous one and
        ''' replaces it, so it holds no state between sends.
        ''' </summary>
        Private SK_UDP As UdpClient

        ''' <summary>
        ''' Clears the on/off flag first, so every branch sees False. For the web, TCP/IP,
        ''' ISO-on-TCP and Modbus servers and the numbers 8, 9, 15 and 16, the number is only stored
        ''' in glbServer_Features. Every other number is switched off right away through
        ''' Server_On_Off.
        ''' </summary>
        Public Sub ServerStop(ByVal ServerNR As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ServerStop, FB_Interfaces.Lannetec.IVOK.ServerStop
            glbServer_Features_ON_OFF = False
            Select Case ServerNR
                Case Server_Features.WebServer, Server_Features.TCP_IP_Server, Server_Features.ISO_on_TCP, Server_Features.Modbus_TCPIP, 8, 9, 15, 16
                    glbServer_Features = ServerNR
                Case Else
                    Server_On_Off(ServerNR, glbServer_Features_ON_OFF)
            End Select
        End Sub

        Public Sub SetSessionPicture(ByVal user As String, ByVal Picturenumber As Integer, Optional ByVal IP As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.SetSessionPicture, FB_Interfaces.Lannetec.IVOK.SetSessionPicture


        End Sub

        Public Sub SetSessionStartPicture(ByVal user As String, ByVal Picturenumber As Integer, Optional ByVal IP As String = "") Implements ScriptingInterfaces.Lannetec.IVOK.SetSessionStartPicture, FB_Interfaces.Lannetec.IVOK.SetSessionStartPicture


        End Sub


        ''' <summary>
        ''' Returns the user table from the web server, or Nothing if the project has HTML switched
        ''' off or no session is active. GetSessionCount gives -1 or 0 in those cases, so the "&lt;
        ''' 1" test covers both the disabled server and the idle one.
        ''' </summary>
        Public Function GetSessionInfo() As String(,) Implements ScriptingInterfaces.Lannetec.IVOK.GetSessionInfo, FB_Interfaces.Lannetec.IVOK.GetSessionInfo

            If Projekt.HTML <> 0 Then
                If GetSessionCount() < 1 Then Return Nothing
                Dim string2d As String(,)
                string2d = wsServer.GetActiveSessionsUser

                Return string2d

            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Calls ClearActiveSessions only if the web server exists and reports at least one
        ''' session. A missing server gives a count of 0, so this returns 0 without touching
        ''' wsServer and cannot dereference Nothing.
        ''' </summary>
        Public Function ClearWebRemoteSession(ByVal Nr As Integer) As Integer

            Dim c As Integer = 0
            If wsServer IsNot Nothing Then
                c = wsServer.GetActiveSessions()
            End If
            If c > 0 Then
                Return wsServer.ClearActiveSessions(Nr)
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' The -1 result separates "web feature disabled in the project" from "enabled but no
        ''' server object or no sessions", which both give 0.
        ''' </summary>
        Public Function GetSessionCount() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetSessionCount, FB_Interfaces.Lannetec.IVOK.GetSessionCount

            If Projekt.HTML <> 0 Then

                Dim c As Integer = 0
                If wsServer IsNot Nothing Then
                    c = wsServer.GetActiveSessions()
                End If
                Return c

            Else
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Opens script TCP channel Channelnumber, 1-based, to a numeric IP address. It returns the
        ''' channel number on success and 0 on any failure, including channel numbers below 1 and
        ''' host names, which IPAddress.Parse rejects. For example, TCP_INIT(3, addr, port) on an
        ''' empty array grows it to three slots and uses index 2.
        ''' </summary>
        Public Function TCP_INIT(ByVal Channelnumber As Integer, ByVal Adress As String, ByVal Port As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.TCP_INIT, FB_Interfaces.Lannetec.IVOK.TCP_INIT
            Try

                If Channelnumber < 1 Then
                    Return 0
                End If

                ' ReDim Preserve keeps the clients already open on lower channels, and it only
                ' grows the array, never shrinks it. Opening channel 2 after channel 5 reuses the
                ' existing array.
                If SK_TCP Is Nothing OrElse SK_TCP.Length < Channelnumber Then ReDim Preserve SK_TCP(Channelnumber - 1)
                ' N_STATE moves the connect through stages: 0 means create the client, 1 means the
                ' client exists and must connect, 2 means connected. Only stage 2 reports success.
                Dim N_STATE As Integer = 0
                If N_STATE = 0 Then

                    ' Any client already on this slot is closed before it is replaced, so
                    ' reopening a channel does not leave the old socket open. Failures while
                    ' closing are ignored because the slot is overwritten anyway.
                    If Not IsNothing(SK_TCP(Channelnumber - 1)) Then
                        Try
                            SK_TCP(Channelnumber - 1).Close()
                        Catch ex As Exception

                        End Try

                        Try
                            SK_TCP(Channelnumber - 1) = Nothing
                        Catch ex As Exception

                        End Try

                    End If
                    SK_TCP(Channelnumber - 1) = New TcpClient

                    N_STATE = 1
                    ' NoDelay turns off Nagle batching so that the short script messages go out at
                    ' once.
                    SK_TCP(Channelnumber - 1).NoDelay = True

                End If
                If N_STATE = 1 Then
                    Try
                        ' Connect blocks until it succeeds or throws. A refused or unreachable
                        ' endpoint throws, is caught here, and leaves N_STATE at 1, so the method
                        ' returns 0. The new unconnected client stays in the slot.
                        SK_TCP(Channelnumber - 1).Connect(IPAddress.Parse(Adress), Convert.ToInt32(Port))

                        N_STATE = 2
                        ' Socket timeouts are set to 1000 ms only when the platform is not Windows
                        ' CE. On CE the defaults stay in place.
                        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                        Else
                            SK_TCP(Channelnumber - 1).ReceiveTimeout = 1000
                            SK_TCP(Channelnumber - 1).SendTimeout = 1000
                        End If

                    Catch ex As Exception

                    End Try
                End If
                If N_STATE = 2 Then
                    Return Channelnumber
                Else
                    Return 0
                End If


            Catch ex As Exception
                Return 0
            End Try

        End Function
        ''' <summary>
        ''' Polls a channel without waiting for data. It returns "" when nothing is pending. If the
        ''' slot is empty or the socket is not connected, Exit Function returns the default value of
        ''' the String result, which is Nothing rather than "". If the array lookup throws, the code
        ''' falls through and ends with "".
        ''' </summary>
        Public Function TCP_Receive(ByVal Channelnumber As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.TCP_Receive, FB_Interfaces.Lannetec.IVOK.TCP_Receive
            Try
                Try
                    If SK_TCP(Channelnumber - 1) Is Nothing Then
                        Exit Function
                    End If
                    If SK_TCP(Channelnumber - 1) Is Nothing Then
                        Exit Function
                    End If
                    If SK_TCP(Channelnumber - 1).Client.Connected = False Then
                        Exit Function
                    End If
                Catch ex As Exception

                End Try


                Try
                    Dim INS As NetworkStream = Nothing
                    INS = SK_TCP(Channelnumber - 1).GetStream()

                    ' Stream timeouts of 2000 ms are set each time, except on Windows CE, the same
                    ' split used in TCP_INIT.
                    If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                    Else
                        INS.ReadTimeout = 2000
                        INS.WriteTimeout = 2000
                    End If

                    ' DataAvailable keeps Read from blocking. When bytes are waiting, Read returns
                    ' at once with what is buffered.
                    If INS.DataAvailable Then
                        ' The VB upper bound 1024 gives 1025 bytes, so one call returns at most
                        ' 1025 bytes. Anything beyond that stays in the socket and comes back on
                        ' the next call.
                        Dim data As [Byte]() = New [Byte](1024) {}
                        Dim SReadTCP As String = ""
                        Dim ReadNr As Integer
                        Try
                            ' If Read throws, ReadNr keeps its default of 0, the loop below does
                            ' not run, and the call returns "".
                            ReadNr = INS.Read(data, 0, data.Length)
                        Catch ex As Exception
                            ex = ex
                        End Try
                        Dim myCompleteMessage As String = ""
                        ' Each received byte becomes one character through Chr, so the result has
                        ' exactly ReadNr characters. Any byte that Chr rejects is dropped without
                        ' a trace.
                        For n = 0 To ReadNr - 1
                            Try
                                myCompleteMessage &= Chr(data(n))
                            Catch ex As Exception

                            End Try
                        Next n
                        Return myCompleteMessage
                    Else
                        Return ""
                    End If


                Catch ex As Exception

                End Try
            Catch ex As Exception
                Return ""
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Writes a string to an open channel. Nothing is sent if the slot is empty, the socket is
        ''' disconnected, or the string is Nothing or empty. All errors, including a channel number
        ''' outside the array, are swallowed.
        ''' </summary>
        Public Sub TCP_Send(ByVal Channelnumber As Integer, ByVal Sendstring As String) Implements ScriptingInterfaces.Lannetec.IVOK.TCP_Send, FB_Interfaces.Lannetec.IVOK.TCP_Send
            Try
                If SK_TCP(Channelnumber - 1) Is Nothing Then
                    Exit Try
                End If
                If SK_TCP(Channelnumber - 1).Client.Connected = False Then
                    Exit Try
                End If
                If Sendstring Is Nothing Then
                    Exit Try
                Else
                    If Sendstring.Length < 1 Then
                        Exit Try
                    End If
                End If
                Dim INS As NetworkStream = Nothing
                INS = SK_TCP(Channelnumber - 1).GetStream()

                If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                Else


                    INS.ReadTimeout = 2000
                    INS.WriteTimeout = 2000

                End If
                ' The byte count passed to Write is the character count of Sendstring, so the
                ' string is sent as one byte for each character produced by String2Bytes.
                INS.Write(String2Bytes(Sendstring), 0, Sendstring.Length)


            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Closes the client on a channel but leaves the closed object in its slot. TCP_Send and
        ''' TCP_Receive then see it as not connected, and a later TCP_INIT on that channel replaces
        ''' it. If SK_TCP was never created, the Length access throws and is caught here.
        ''' </summary>
        Public Sub TCP_Close(ByVal Channelnumber As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.TCP_Close, FB_Interfaces.Lannetec.IVOK.TCP_Close

            Try

                If Channelnumber < 1 Then
                    Exit Try
                End If
                If Channelnumber > (SK_TCP.Length + 1) Then
                    Exit Try
                End If
                If Not IsNothing(SK_TCP(Channelnumber - 1)) Then SK_TCP(Channelnumber - 1).Close()

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Fire-and-forget datagram to an address and port. A Nothing Sendstring throws at the
        ''' Length access and is swallowed, so no error ever reaches the script. As in TCP_Send, the
        ''' length sent equals the character count.
        ''' </summary>
        Public Sub UDP_Send(ByVal Adress As String, ByVal Port As Integer, ByVal Sendstring As String) Implements ScriptingInterfaces.Lannetec.IVOK.UDP_Send, FB_Interfaces.Lannetec.IVOK.UDP_Send


            Try
                If SK_UDP IsNot Nothing Then SK_UDP.Close()
                SK_UDP = New UdpClient
                SK_UDP.Send(String2Bytes(Sendstring), Sendstring.Length, Adress, Port)
            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>
        ''' Returns the milliseconds since ScriptTimer(TimerNR) last fired, clamped to the Int16
        ''' range. Valid timer numbers are 0 to 99, and any other number gives -1. For example, 40 s
        ''' elapsed gives 40000, which is clamped to 32767.
        ''' </summary>
        Public Function GetTimer(ByVal TimerNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetTimer, FB_Interfaces.Lannetec.IVOK.GetTimer
            Dim TS As TimeSpan
            Dim Result As Integer = -1

            If TimerNR > -1 And TimerNR < 100 Then
                TS = DateTime.Now.Subtract(ScriptTimer(TimerNR).Fire_TimeStamp)
                ' The clamp is applied to the Double before CInt, so the conversion cannot
                ' overflow even after days have passed. A timestamp in the future gives a negative
                ' value down to -32768.
                Result = CInt(Math.Max(Int16.MinValue, Math.Min(Int16.MaxValue, TS.TotalMilliseconds)))
                If Result > Int16.MaxValue Then
                    Result = Int16.MaxValue
                End If
                If Result < Int16.MinValue Then
                    Result = Int16.MinValue
                End If
            End If
            Return Result

        End Function

        ''' <summary>
        ''' Channel numbers are 1-based into Kanal_Info. Channel 0 and numbers past the end return
        ''' 0. A negative number throws on the index and also returns 0.
        ''' </summary>
        Public Function GetVkkGoodJobs(ByVal ChannelNumber As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkGoodJobs, FB_Interfaces.Lannetec.IVOK.GetVkkGoodJobs

            If ChannelNumber = 0 Then
                Return 0
            Else
                If ChannelNumber > Kanal_Info.Length Then Return 0

                Try
                    Return Kanal_Info(ChannelNumber - 1).GuteAufträge
                Catch ex As Exception
                    Return 0
                End Try

            End If

        End Function

        ''' <summary>
        ''' Same channel rules as GetVkkGoodJobs, but this reads the SchlechteAufträge counter.
        ''' </summary>
        Public Function GetVkkBadJobs(ByVal ChannelNumber As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkBadJobs, FB_Interfaces.Lannetec.IVOK.GetVkkBadJobs

            If ChannelNumber = 0 Then
                Return 0
            Else
                If ChannelNumber > Kanal_Info.Length Then Return 0

                Try
                    Return Kanal_Info(ChannelNumber - 1).SchlechteAufträge
                Catch ex As Exception
                    Return 0
                End Try

            End If

        End Function
        ''' <summary>
        ''' Channel 0 gives the total of the write-queue counts of every active channel among the
        ''' first nine (indexes 0 to 8). Channels 1 to 255 give that single queue's count. A
        ''' negative number reaches Case Else and returns the function default of 0.
        ''' </summary>
        Public Function GetVkkWriteJobs(ByVal ChannelNumber As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetVkkWriteJobs, FB_Interfaces.Lannetec.IVOK.GetVkkWriteJobs
            If ChannelNumber > Kanal_Info.Length Then Return 0

            Select Case ChannelNumber
                Case 0
                    Dim c As Integer = 0
                    Dim n As Integer = 0
                    ' The sum reads each queue's Count without taking the SyncLock that
                    ' ClearVkkWritejobs uses around Clear.
                    For n = 0 To 8
                        If Kanal_Info(n).Aktiv Then
                            c += Schreibauftrag(n).Count
                        Else
                        End If
                    Next
                    Return c
                Case 1 To 255

                    Try
                        Return Schreibauftrag(ChannelNumber - 1).Count
                    Catch ex As Exception
                        Return 0
                    End Try
                Case Else

            End Select

        End Function

        ''' <summary>
        ''' Channel 0 does nothing here, unlike ClearVkkWritejobs, where 0 means all channels. Other
        ''' channels reset the bad-job counter under the same bounds rules as the getters.
        ''' </summary>
        Public Sub ClearVkkBadJobs(ByVal ChannelNumber As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ClearVkkBadjobs, FB_Interfaces.Lannetec.IVOK.ClearVkkBadjobs

            If ChannelNumber = 0 Then
            Else
                If ChannelNumber > Kanal_Info.Length Then Exit Sub

                Try
                    Kanal_Info(ChannelNumber - 1).SchlechteAufträge = 0
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Mirrors ClearVkkBadJobs for the GuteAufträge counter. Channel 0 is a no-op.
        ''' </summary>
        Public Sub ClearVkkGoodJobs(ByVal ChannelNumber As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ClearVkkGoodjobs, FB_Interfaces.Lannetec.IVOK.ClearVkkGoodjobs

            If ChannelNumber = 0 Then
            Else
                If ChannelNumber > Kanal_Info.Length Then Exit Sub

                Try
                    Kanal_Info(ChannelNumber - 1).GuteAufträge = 0
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Channel 0 empties every write queue from 0 to MaxKanäle - 1. Channels 1 to 255 empty
        ''' only their own queue. Each Clear runs under a SyncLock on the queue object itself, so it
        ''' is serialized with any other code that locks the same queue.
        ''' </summary>
        Public Sub ClearVkkWritejobs(ByVal ChannelNumber As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.ClearVkkWritejobs, FB_Interfaces.Lannetec.IVOK.ClearVkkWritejobs
            Dim tt As Integer
            Try
                If ChannelNumber = 0 Then

                    For tt = 0 To MaxKanäle - 1
                        ' The Count test outside the lock only skips queues that are already
                        ' empty. Work queued between the test and the lock is still removed,
                        ' because Clear runs inside the lock.
                        If Schreibauftrag(tt).Count > 0 Then
                            SyncLock Schreibauftrag(tt)
                                Schreibauftrag(tt).Clear()
                            End SyncLock

                        End If
                    Next tt
                Else
                    If ChannelNumber > 0 And ChannelNumber < 256 Then
                        If Schreibauftrag(ChannelNumber - 1).Count > 0 Then
                            SyncLock Schreibauftrag(ChannelNumber - 1)
                                Schreibauftrag(ChannelNumber - 1).Clear()
                            End SyncLock
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Reads the cursor's screen position and returns GetColor_at for that point. The return
        ''' value of GetCursorPos is overwritten, so a failed cursor query is not reported.
        ''' </summary>
        Public Function GetColorAtMousePosition() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetColorAtMousePosition, FB_Interfaces.Lannetec.IVOK.GetColorAtMousePosition
            Dim cursorPoint As PointApi
            Dim iResult As Integer

            iResult = GetCursorPos(cursorPoint)

            iResult = GetColor_at(cursorPoint.x, cursorPoint.y)
            Return iResult

        End Function
        ''' <summary>
        ''' Until the restart-complete flag is set, this tests whether the first ten channels have
        ''' finished their first pass. When they all have, it sets the flag and raises the
        ''' restart-complete system event once. Either way it returns the current system word.
        ''' </summary>
        Public Function GetSystemEvents() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetSystemEvents, FB_Interfaces.Lannetec.IVOK.GetSystemEvents
            If ErstesmalWurdeaufgefrischt = False Then
                Dim t1 As Boolean = True
                For B = 0 To 9
                    ' Inactive channels and active channels with an empty job list count as
                    ' finished.
                    If Kanal_Info(B).Aktiv Then

                        If kAuftraege(B).Count > 0 Then
                            For l = 0 To kAuftraege(B).Count - 1
                                Dim Aktuell_kAuftrag As kAuftraege_Struct
                                Dim N As Integer
                                ' The test looks only at the job at the index held in
                                ' AuftragsListe. The inner loop does not use l, so every pass
                                ' checks that same job. A negative index counts as not finished.
                                N = Kanal_Info(B).AuftragsListe
                                If N > -1 Then
                                    If N < kAuftraege(B).Count Then
                                        Aktuell_kAuftrag = kAuftraege(B).Item(N)
                                    End If
                                    If Aktuell_kAuftrag.Erstesmal_zurück = False Then
                                        t1 = False
                                        Exit For
                                    End If
                                Else
                                    t1 = False
                                    Exit For
                                End If
                            Next l
                        Else


                        End If
                    End If
                    If t1 = False Then Exit For
                Next B
                ' Setting the flag before raising the event means later calls skip the whole scan,
                ' so the event fires only once for each value of the flag.
                If t1 = True And ErstesmalWurdeaufgefrischt = False Then
                    ErstesmalWurdeaufgefrischt = True
                    SetzeSystemEreigniss(Systemereignisse.CALROZO_Neustart_abgeschlossen)
                End If
            End If
            Return glbSystemsteuerwort
        End Function

        ''' <summary>
        ''' Replaces the whole system word, so any event bits not carried in NewValue are cleared.
        ''' </summary>
        Public Sub SetSystemEvents(ByVal NewValue As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetSystemEvents, FB_Interfaces.Lannetec.IVOK.SetSystemEvents

            glbSystemsteuerwort = NewValue
        End Sub


        Public Function GetSystemTimer() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetSystemTimer, FB_Interfaces.Lannetec.IVOK.GetSystemTimer
            Return glbSystemTimer
        End Function

        Public Sub SetSystemTimer(ByVal NewValue As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetSystemTimer, FB_Interfaces.Lannetec.IVOK.SetSystemTimer
            glbSystemTimer = NewValue
        End Sub

        Public Function GetPictureNumber() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetPictureNumber, FB_Interfaces.Lannetec.IVOK.GetPictureNumber

            Return fr.m_iBildIndex

        End Function

        ''' <summary>
        ''' Picture names come from htBN, keyed by picture number minus one. For example, picture 5
        ''' looks up key 4. -1 means the picture in fr.m_iBildIndex. A missing key, a missing table
        ''' or any error gives "".
        ''' </summary>
        Public Function GetPictureName(Optional ByVal Picturenumber As Integer = -1) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetPictureName, FB_Interfaces.Lannetec.IVOK.GetPictureName
            Dim SReturn As String = ""
            Try
                Dim iPicture As Integer = Picturenumber
                If Picturenumber = -1 Then
                    iPicture = fr.m_iBildIndex
                End If
                If htBN IsNot Nothing AndAlso htBN.Contains(iPicture - 1) Then
                    SReturn = CType(htBN(iPicture - 1), String)
                End If
            Catch ex As Exception

            End Try
            Return SReturn
        End Function

        Public Function GetFieldNumber() As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetFieldNumber, FB_Interfaces.Lannetec.IVOK.GetFieldNumber
            Return m_FeldNummer
        End Function


        Public Sub SetFieldnumber(ByVal NewValue As Integer) Implements ScriptingInterfaces.Lannetec.IVOK.SetFieldnumber, FB_Interfaces.Lannetec.IVOK.SetFieldnumber
            m_FeldNummer = NewValue
        End Sub


        ''' <summary>
        ''' Passes the server number straight to GetServerRunning, so the numbering matches
        ''' GetServerConnections and GetServerJobCounter.
        ''' </summary>
        Public Function GetServerStatus(ByVal ServerNr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetServerStatus, FB_Interfaces.Lannetec.IVOK.GetServerStatus

            Return GetServerRunning(ServerNr)
        End Function
        ''' <summary>
        ''' Returns the number of connected clients or sessions for each server type, or 0 if that
        ''' server object does not exist. For server 15 the result is 0 whether or not the SNMP
        ''' server is running, and numbers not listed return the function default of 0.
        ''' </summary>
        Public Function GetServerConnections(ByVal ServerNr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetServerConnections, FB_Interfaces.Lannetec.IVOK.GetServerConnections

            Select Case ServerNr
                Case Server_Features.TCP_IP_Server
                    If TCPIPServer IsNot Nothing Then
                        Return TCPIPServer.GetClientCount
                    Else
                        Return 0
                    End If
                Case Server_Features.ISO_on_TCP
                    If ISO_TCPIP_Server IsNot Nothing Then
                        Return ISO_TCPIP_Server.GetClientCount
                    Else
                        Return 0
                    End If
                Case Server_Features.Modbus_TCPIP
                    If MODBUS_TCPIP_Server IsNot Nothing Then
                        Return MODBUS_TCPIP_Server.GetClientsCount
                    Else
                        Return 0
                    End If

                Case 15
                    Try
                        If SNMP_Server IsNot Nothing Then Return 0

                    Catch ex As Exception

                    End Try


                Case Server_Features.WebServer
                    If wsServer IsNot Nothing Then
                        Return wsServer.GetActiveSessions
                    Else
                        Return 0
                    End If
            End Select

        End Function

        ''' <summary>
        ''' Returns the read-job counter for the chosen server, or 0 if that server does not exist.
        ''' Number 1003 returns the Modbus client count instead of a job count. Server 15 with no
        ''' SNMP server falls out of the Select and returns the default of 0.
        ''' </summary>
        Public Function GetServerJobCounter(ByVal ServerNr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetServerJobCounter, FB_Interfaces.Lannetec.IVOK.GetServerJobCounter
            Select Case ServerNr
                Case Server_Features.TCP_IP_Server
                    If TCPIPServer IsNot Nothing Then
                        Return TCP_Server_AufträgeLesen
                    Else
                        Return 0
                    End If
                Case Server_Features.ISO_on_TCP
                    If ISO_TCPIP_Server IsNot Nothing Then
                        Return ISO_Server_Aufträge
                    Else
                        Return 0
                    End If
                Case Server_Features.Modbus_TCPIP
                    If MODBUS_TCPIP_Server IsNot Nothing Then
                        Return ModBusTCP_Server_Aufträge
                    Else
                        Return 0
                    End If
                Case 1003
                    If MODBUS_TCPIP_Server IsNot Nothing Then
                        Return MODBUS_TCPIP_Server.GetClientsCount
                    Else
                        Return 0
                    End If
                Case 15
                    Try
                        If SNMP_Server IsNot Nothing Then Return SNMP_Server_Aufträge_Read
                    Catch ex As Exception

                    End Try
                Case Server_Features.WebServer
                    If wsServer IsNot Nothing Then
                        Return wsServer.GetJobs
                    Else
                        Return 0
                    End If
                Case Else
                    Return 0
            End Select
        End Function
        Public Function GetServerJobWriteCounter(ByVal ServerNr As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVOK.GetServerJobWriteCounter, FB_Interfaces.Lannetec.IVOK.GetServerJobWriteCounter
            Return 0
        End Function

        Public Sub SetServerWhiteList(ByVal ServerNr As Integer, ByVal Whitelist As String) Implements ScriptingInterfaces.Lannetec.IVOK.SetServerWhiteList, FB_Interfaces.Lannetec.IVOK.SetServerWhiteList
        End Sub

        Public Function GetServerWhiteList(ByVal ServerNr As Integer) As String Implements ScriptingInterfaces.Lannetec.IVOK.GetServerWhiteList, FB_Interfaces.Lannetec.IVOK.GetServerWhiteList

        End Function
    End Class
End Class
