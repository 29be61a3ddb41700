' Turns host jobs, given as arrays of 16-bit words, into line-feed separated text commands (#GET,
' #SET, #CALL, #AUTO, each closed by END) and sends them over one TCP connection per station, then
' turns the #OK, #EVENT and #ERROR replies back into word blocks for the host callbacks.
' DRANETRA_INIT starts a thread that calls GetTCPBuffer every 50 ms; DRANETRA_Auftrag copies the
' job words into gAuftrag and runs GoForGold on the caller's thread, which connects, builds and
' writes the command and then polls GetTCPBuffer once itself. Replies are matched to jobs by name
' through the lAuftrag list that CheckGlobalName fills, and #AUTO subscriptions kept in lAuto are
' sent again after a reconnect. A STATUS job starts pStatusThread_SUB, which waits for the pStatus
' flag that any received data sets and calls ConnectionFailed if it stays clear. DRANETRA_Beenden
' sets the stop flag that both threads read and closes the connections.
Imports Schnittstellen
''' <summary>
''' Driver for one host channel. It keeps one TCP slot per station, indexed by the station number
''' from job word 22. It also keeps the named jobs that replies are mapped back to (lAuftrag) and
''' the #AUTO commands already sent (lAuto). Every result goes to the host through a word block
''' (MyArray).
''' </summary>
Public Class DRANETRA_Type : Implements iDRANETRA_Type
    ''' <summary>
    ''' One decoded job. DRANETRA_Auftrag fills it from the host words; the copies kept in lAuftrag
    ''' are found again by GlobalName when replies arrive, and their GR, PV, Anzahl and VarTyp
    ''' decide where and how a reply value is written.
    ''' </summary>
    Structure Auftrag_Structure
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
        Dim SendeString As String
        Dim Auftragstyp As Short
        Dim Inhalt As String
    End Structure
    ''' <summary>
    ''' Per-station error record, indexed by station number. GoForGold ORs 2 into Status when a
    ''' connect fails and 1 when a connected slot is used, and counts failed connects in Anzahl,
    ''' which goes back to 0 once it passes 32000.
    ''' </summary>
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure
    ''' <summary>
    ''' One station slot. Status 0 means no client, 1 a client created but not connected, 2 a
    ''' connected client. TCPBuffer receives bytes, and ReceiveLength counts the unconsumed bytes at
    ''' its start.
    ''' </summary>
    Structure Socket_struct
        Dim SK As System.Net.Sockets.TcpClient
        Dim Status As Short
        Dim Adresse As String
        Dim TCPBuffer() As Byte
        Dim ReceiveLength As Integer
    End Structure
    ''' <summary>
    ''' One #AUTO subscription. lAuto is keyed by the full command text, so the same text is stored
    ''' once; GoForGold sends an entry again on a new connection when its Station matches the job's
    ''' station.
    ''' </summary>
    Structure StructAuto
        Dim Station As Integer
        Dim Befehl As String
    End Structure
    Dim Fertig As Boolean = False
    ''' <summary>
    ''' Set from GetSeconds at the start of each job.
    ''' </summary>
    Dim AuftragTime As Long
    ''' <summary>
    ''' Stop flag read by the poll loop and by the status watchdog; both end when it is True.
    ''' </summary>
    Dim p_Beendenflag As Boolean = False
    Dim Event_Thread As System.Threading.Thread

    ''' <summary>
    ''' This must be set before DRANETRA_INIT and before any job. Every error and completion path calls
    ''' it with no check for Nothing.
    ''' </summary>
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Dim m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' The job path passes this block to every host callback and reuses it for every report, so
    ''' each report overwrites the last; GetTCPBuffer and ConnectionFailed report through blocks of
    ''' their own. Word 1 holds the reported job type, 13 and 14 hold GR and PV, 25 holds the count,
    ''' and 30 onward hold the value words.
    ''' </summary>
    Dim MyArray(300) As Short
    ''' <summary>
    ''' Number of the latest job. GetTCPBuffer also passes it with the replies it maps, so a reply
    ''' carries the number of whatever job ran last, not of the job that registered the name.
    ''' </summary>
    Dim m_AuftragNR As Short
    Const Version As String = "LITENET 1.2.38"
    Dim m_KanalNR As Short
    Dim FlagErrorStatusAktiv As Boolean
    Public FehlerWiederholungLesen As Integer
    Public FehlerWiederholungWrite As Integer
    ''' <summary>
    ''' 257 entries, indexed directly by the station number from job word 22.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType
    Public ReadOnly Property DRANETRA_Version As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Stores the channel, sets tracing and the error tolerance from the init words, and starts the
    ''' background poll. It must run before the first job, because the poll thread and
    ''' Fehlertoleranz come from here.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        Try

            m_KanalNR = KanalNR

            ' Bit 0 of init word 19 only switches tracing on here; a job can later switch it off
            ' through word 29.
            If (iVKKInit(19) And 1) <> 0 Then
                DebugMode = True
            Else
            End If


            ' The tolerance feeds the status watchdog time of 1500 + Fehlertoleranz * 1000 ms.
            ' Init word 4 = 2 gives 3, so the watchdog waits 4500 ms.
            Fehlertoleranz = iVKKInit(4) + 1
            ' The array is ByRef, so this clears word 9 in the caller's own array.
            iVKKInit(9) = 0

            ' Cleared so that a second INIT after DRANETRA_Beenden runs the poll loop again.
            p_Beendenflag = False

            ' The background poll runs every 50 ms until DRANETRA_Beenden sets p_Beendenflag.
            Event_Thread = New System.Threading.Thread(AddressOf THREAD_GetTCPBuffer)
            Event_Thread.Priority = Threading.ThreadPriority.Normal
            Event_Thread.Start()
            GetBufferTimer.Interval = 50
            GetBufferTimer.Enabled = True
            ' Only on Windows CE does this do work: it lines up the millisecond estimate that
            ' TimeStamp uses there.
            InitMilliSeconds()

        Catch ex As Exception
            Dim sAusgabe As String = ""
            sAusgabe = ex.ToString
            sAusgabe &= " "
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error Init " & sAusgabe, -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Unpacks the job words into gAuftrag, copies the words that later steps read into MyArray,
    ''' and hands over to GoForGold, which does all network work on the calling thread before this
    ''' returns.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        ' Static guard against re-entry. A call that arrives while an earlier one is still inside
        ' GoForGold, for example through Doevents pumping window messages, returns at once and its
        ' job gets no callback.
        Static bneu As Boolean
        If bneu Then Exit Sub
        bneu = True
        Dim i As Short
        AuftragTime = GetSeconds()

        m_AuftragNR = AuftragNR
        ' Job word layout: 1 type, 13 GR, 14 PV, 15 value type, 22 station, 23 data area, 24
        ' offset, 25 count, 26 refresh mode. The station indexes SK and FehlerStation directly, so
        ' it must lie between 0 and 256.
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.AuffrischModus = iVKKDat(26)
        ' Trimmed because GoForGold parses this text as an IPv4 address.
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        ' A Nothing name becomes "", which sends the job down GoForGold's empty-name branch.
        If IsNothing(sGlobalName) Then sGlobalName = ""
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.SendeString = ""
        gAuftrag.Auftragstyp = iVKKDat(1)

        ' A read (type 2) copies words 0 to 29. A write (type 3) copies the whole array, so the
        ' value words from 30 upward reach the #SET builders; the caller's array must not go past
        ' index 300, the top of MyArray. Other types leave MyArray as the last report left it.
        Select Case gAuftrag.Auftragstyp

            Case 2
                For i = 0 To 29
                    MyArray(i) = iVKKDat(i)
                Next

            Case 3
                For i = 0 To UBound(iVKKDat)
                    MyArray(i) = iVKKDat(i)
                Next

        End Select

        ' Bit 0 of job word 29 sets or clears tracing for this job and every later one, overriding
        ' the INIT setting.
        If (iVKKDat(29) And 1) <> 0 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        GoForGold()
        bneu = False
    End Sub

    ''' <summary>
    ''' Init word 4 plus one; it sets only the status watchdog time.
    ''' </summary>
    Dim Fehlertoleranz As Integer

    ''' <summary>
    ''' Sets the stop flag first, so the poll thread leaves its loop within one 50 ms cycle and a
    ''' running watchdog exits. It then sends a session reset to each slot that has a client and
    ''' closes it. Any exception is swallowed and ends the loop.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
            p_Beendenflag = True
            Dim i As Short
            For i = 0 To 255
                If SK(i).Status <> 0 AndAlso Not IsNothing(SK(i).SK) Then
                    SendSessionCloseAn(i)
                    SK(i).SK.Close()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String

    Dim gAuftrag As Auftrag_Structure
    ''' <summary>
    ''' Registered jobs in the order they were added, at most one per GlobalName because
    ''' CheckGlobalName keeps the first one; GetAuftrag searches it from the front.
    ''' </summary>
    Dim lAuftrag As New ArrayList
    ''' <summary>
    ''' Keyed by the complete #AUTO command text, which stops the same subscription from being sent
    ''' or stored twice.
    ''' </summary>
    Dim lAuto As New Hashtable
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    ''' <summary>
    ''' 257 slots, indexed by station number like FehlerStation.
    ''' </summary>
    Dim SK() As Socket_struct = New Socket_struct(256) {}
    ''' <summary>
    ''' When set, outgoing commands, replies and conversion errors are traced through
    ''' DRANETRA_Fehler, mostly with code -2.
    ''' </summary>
    Dim DebugMode As Boolean
    Dim AnzahlErwarte As Short

    ''' <summary>
    ''' Registers a job so GetTCPBuffer can map replies back to its GR/PV. Nothing is added for an
    ''' empty name or a refresh mode outside 0, 1, 2, 5 and 7. A second job with the same name is
    ''' ignored, so its GR/PV never receive the replies. The job comes in ByVal, so the entry is a
    ''' snapshot taken at the time of the call.
    ''' </summary>
    Sub CheckGlobalName(ByVal gauftrag As Auftrag_Structure)

        Dim bFound As Boolean
        Try
            If gauftrag.GlobalName.Length = 0 Then Exit Sub
            Select Case gauftrag.AuffrischModus
                Case 0, 1, 2, 5, 7
                Case Else
                    Exit Sub
            End Select

            ' Always True at this point, so reaching the add only depends on no duplicate being
            ' found in the loop.
            bFound = True

            Dim lAuftragtemp As Auftrag_Structure, i As Integer
            If lAuftrag.Count > 0 Then
                For i = 0 To lAuftrag.Count - 1
                    lAuftragtemp = CType(lAuftrag.Item(i), Auftrag_Structure)
                    ' Name comparison uses the class's default binary compare, so names that
                    ' differ only in case are registered separately.
                    If lAuftragtemp.GlobalName = gauftrag.GlobalName Then Exit Sub
                Next
            End If


            If bFound Then lAuftrag.Add(gauftrag)

        Catch ex As Exception
            Dim sAusgabe As String
            sAusgabe = ex.ToString
            sAusgabe = sAusgabe
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "fehler CheckGlobalname", -2, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search from the front; the first job with exactly this name wins. With no match it
    ''' returns a structure whose GlobalName is "" and whose numeric fields are 0, and callers test
    ''' GlobalName.Length to tell the two cases apart.
    ''' </summary>
    Private Function GetAuftrag(ByVal GlobalName As String) As Auftrag_Structure
        Dim lAuftragTemp As Auftrag_Structure
        Dim RetAuftragTemp As Auftrag_Structure
        Dim i As Integer
        RetAuftragTemp.GlobalName = ""
        If lAuftrag.Count = 0 Then
        Else
            For i = 0 To lAuftrag.Count - 1
                lAuftragTemp = CType(lAuftrag.Item(i), Auftrag_Structure)
                If lAuftragTemp.GlobalName = GlobalName Then

                    RetAuftragTemp = lAuftragTemp
                    Return RetAuftragTemp

                End If
            Next
        End If

        Return RetAuftragTemp
    End Function

    Public ReturnbytesTCP As Integer = 0
    Public TCPBuffer(10240) As Byte
    Public TCPbAnzahl As Integer
    Public bAnzahl As Integer
    Dim SK_Status(255) As Short

    ''' <summary>
    ''' Runs one job against its station's slot as a three-step machine. Status 0 creates a client.
    ''' Status 1 connects and returns without sending the job. Status 2 builds the command from the
    ''' data area, job type and refresh mode, writes it and polls replies. So the first job to a
    ''' station only opens the connection; the next job is the one sent.
    ''' </summary>
    Public Sub GoForGold()

        Dim adress As String = ""

        Dim bBuffer() As Byte
        Dim n As Integer
        Dim i As Integer
        Dim status As Integer


        ' The send buffer holds 20481 bytes. Only the final write grows it for longer text; the
        ' #AUTO and status writes need their text to fit.
        bBuffer = New Byte(2 * 10240) {}
        bAnzahl = 0

        ReDim bBuffer(2 * 10240)

        'Verbindung hochziehen

        Try
            ' A new TcpClient is created only from status 0, so ConnectionFailed or a close, which
            ' set status 0, cause a fresh client on the next job.
            If SK(gAuftrag.Station).Status = 0 Then
                SK(gAuftrag.Station).SK = New System.Net.Sockets.TcpClient
                SK(gAuftrag.Station).Status = 1
                ' Turns off Nagle batching so each short command frame goes out at once.
                SK(gAuftrag.Station).SK.NoDelay = True
            End If

            ' Progress code: 11 before the address is built, 12 before connecting, 14 once
            ' connected, 15 on a failed connect (passed as the error code), 20 in the send phase,
            ' and 9 in the outer catch, reported as 10009.
            status = 11

            If SK(gAuftrag.Station).Status = 1 Then
                ' Station 0 uses the server name as is. Other stations add the station number to
                ' the last of four dot-separated parts, so a.b.c.20 with station 3 becomes
                ' a.b.c.23. With fewer than three dots the address stays "" and Parse fails in the
                ' connect step.
                If gAuftrag.Station = 0 Then
                    adress = gAuftrag.ServerName
                Else
                    Dim iPos As Integer = InStr(1, gAuftrag.ServerName, ".")
                    If iPos > 0 Then
                        iPos = InStr(iPos + 1, gAuftrag.ServerName, ".")

                        If iPos > 0 Then
                            iPos = InStr(iPos + 1, gAuftrag.ServerName, ".")

                            If iPos > 0 Then
                                Dim sLeft As String = Microsoft.VisualBasic.Strings.Left(gAuftrag.ServerName, iPos)
                                Dim sRight As String = Microsoft.VisualBasic.Strings.Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - iPos)
                                ' A non-numeric last part throws here, outside the inner Try, so
                                ' it ends in the outer catch with code 10009 and the slot is reset
                                ' to 0. A sum above 255 is not a valid IPv4 part, so Parse throws
                                ' in the connect step.
                                Dim iLetzte As Integer = CInt(sRight)
                                Dim ipv As Integer = iLetzte + gAuftrag.Station

                                adress = sLeft & ipv

                            End If
                        End If
                    End If

                End If


                status = 12


                ' Remembers the first address used by this slot; the connect itself always uses
                ' the freshly built address.
                If SK(gAuftrag.Station).Adresse = "" Then
                    SK(gAuftrag.Station).Adresse = adress
                End If


                Try

                    ' Port 6860. The call blocks the job's thread until the connect succeeds or
                    ' fails.
                    SK(gAuftrag.Station).SK.Connect(Net.IPAddress.Parse(adress), 6860)

                    SK(gAuftrag.Station).Status = 2

                    ' After these are set, a Read or Write on the connection throws after one
                    ' second instead of blocking.
                    Const RCV_TIMEOUT As Integer = 1000
                    Const SND_TIMEOUT As Integer = 1000

                    'CE will die settings nicht
                    If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                    Else
                        SK(gAuftrag.Station).SK.ReceiveTimeout = RCV_TIMEOUT
                        SK(gAuftrag.Station).SK.SendTimeout = SND_TIMEOUT
                    End If

                    status = 14

                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "connected to " & adress, -2, MyArray)
                    End If

                    ' Each new connection gets an empty receive buffer. ReceiveLength is not
                    ' touched here; ConnectionFailed and the close paths set it to 0.
                    SK(gAuftrag.Station).TCPBuffer = New Byte(2 * 10240) {}


                    If lAuto Is Nothing Then GoTo cplus2
                    ' Stored #AUTO commands are replayed only when pStatus2 is set, which
                    ' GetTCPBuffer does on a version reply. It is cleared first, so one version
                    ' reply allows one replay.
                    If pStatus2 Then
                        pStatus2 = False

                        Dim stream As System.Net.Sockets.NetworkStream


                        If lAuto.Count > 0 Then
                            stream = SK(gAuftrag.Station).SK.GetStream()
                            For Each astructauto As StructAuto In lAuto.Values

                                If astructauto.Station = gAuftrag.Station Then
                                    For n = 0 To astructauto.Befehl.Length - 1
                                        ' One byte per character, using the code Asc gives for the
                                        ' system ANSI code page.
                                        bBuffer(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(astructauto.Befehl, n + 1, 1)), Byte)
                                    Next
                                    If DebugMode Then
                                        Dim sAusgabe As String = "Auto-> "
                                        For i = 1 To astructauto.Befehl.Length
                                            ' The trace shows bytes from 30 upward as characters
                                            ' and lower ones as bracketed hex, so a line feed
                                            ' appears as [A].
                                            If bBuffer(i - 1) > 29 Then
                                                sAusgabe &= Microsoft.VisualBasic.Strings.Chr(bBuffer(i - 1))
                                            Else
                                                sAusgabe &= "[" & Hex(bBuffer(i - 1)) & "]"
                                            End If
                                        Next
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & sAusgabe, -2, MyArray)
                                    End If

                                    stream.Write(bBuffer, 0, astructauto.Befehl.Length)

                                    ' A 20 ms pause between replayed commands.
                                    Sleep(20)
                                End If

                            Next
                        End If


                    End If
cplus2:
                Catch ex As Exception
                    status = 15
                    SK(gAuftrag.Station).Status = 1

                    ' Every failed connect marks the station and counts it, even though the caller
                    ' only gets an error callback.
                    FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
                    FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                    If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0


                    ' Cleared so that ConnectionFailed reports status word 0 to the status
                    ' address.
                    pStatus = False
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Cannot connect to " & adress & " " & ex.ToString, CShort(status), MyArray)

                    ' ConnectionFailed sets the slot back to 0 and closes the client, so the next
                    ' job to this station starts with a new TcpClient.
                    ConnectionFailed()
                    Exit Sub
                End Try

                Exit Sub
            End If

            ' Connected slot: the job is built and sent from here on.
            If SK(gAuftrag.Station).Status = 2 Then
                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 1
                status = 20
                Dim stream As System.Net.Sockets.NetworkStream
                Try

                    ' GetStream throws when the client is no longer connected; the slot is then
                    ' reset through ConnectionFailed and the job is dropped.
                    stream = SK(gAuftrag.Station).SK.GetStream()
                Catch ex As Exception
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "cannot connect to socket,close and reopen", 0, MyArray)

                    pStatus = False
                    ConnectionFailed()
                    Exit Sub
                End Try

                ' With no name, nothing is sent. The job is acknowledged as a read with count 0,
                ' and pending replies are polled once.
                Select Case gAuftrag.GlobalName
                    Case ""

                        Sleep(10)
                        MyArray(1) = 2
                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Bufferabfrage", -2, MyArray)
                        End If

                        GetTCPBuffer()
                        Exit Sub

                    Case Else
                        Dim o As Integer = 0
                        Dim p As Integer = 0
                        ' When the name holds a pair of double quotes and the closing quote is not
                        ' followed by a space, a space is put right after it, so "Lamp"Level
                        ' becomes "Lamp" Level. A closing quote at the very end gets a trailing
                        ' space, which the later Trim removes.
                        o = InStr(1, gAuftrag.GlobalName, Chr(34))
                        If o > 0 Then
                            p = InStr(o + 1, gAuftrag.GlobalName, Chr(34))
                            If p > 0 Then
                                If Mid(gAuftrag.GlobalName, p + 1, 1) <> Space(1) Then
                                    Dim sname As String = gAuftrag.GlobalName

                                    sname = sname.Insert(p, Space(1))

                                    gAuftrag.GlobalName = sname
                                End If
                            End If
                        End If


                        ' The name STATUS, in any case, marks the status address. GR/PV are kept
                        ' in StatusGR/Statuspv, which GetTCPBuffer and ConnectionFailed report to.
                        ' A read asks the station for its version and starts the watchdog. A write
                        ' closes the connection and reports 0.
                        Select Case gAuftrag.GlobalName.ToUpper
                            Case "STATUS"
                                StatusGR = gAuftrag.GR
                                Statuspv = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Statusabfrage", -2, MyArray)

                                If gAuftrag.Auftragstyp = 2 Then
                                    ' The version request replaces the job's name; the name STATUS
                                    ' itself is never registered in lAuftrag.
                                    gAuftrag.GlobalName = "System Version.Full"
                                    Dim mystring As String = "#GET" & vbLf & _
                                     gAuftrag.GlobalName & vbLf & "END" & vbLf
                                    ' Cleared before the request is sent, so received data since
                                    ' this point is what lets the watchdog end without a timeout.
                                    pStatus = False
                                    'Timer ausführen..
                                    If Not PStatusThreadRunning Then

                                        PStatusThread = New System.Threading.Thread(AddressOf pStatusThread_SUB)
                                        ' Fehlertoleranz 1 gives 2500 ms. A watchdog that is
                                        ' already running is not restarted, so a second STATUS job
                                        ' during its countdown shares the first deadline.
                                        PStatusThread_Time = 1500 + Fehlertoleranz * 1000
                                        PStatusThread.Priority = Threading.ThreadPriority.Lowest

                                        PStatusThreadRunning = True
                                        PStatusThread.Start()

                                    End If


                                    For n = 0 To mystring.Length - 1
                                        bBuffer(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(mystring, n + 1, 1)), Byte)
                                    Next

                                    Try

                                        stream.Write(bBuffer, 0, mystring.Length)
                                    Catch ex As Exception
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "cannot write to socket,close and reopen", 0, MyArray)

                                        pStatus = False
                                        ConnectionFailed()
                                        Exit Sub
                                    End Try


                                    MyArray(1) = 2
                                    MyArray(25) = 0
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV
                                    ' The read is acknowledged at once with count 0. The status
                                    ' value 1 arrives later from GetTCPBuffer as a separate report
                                    ' with job number 0.
                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                Else

                                    ' Writing to STATUS ends the session: the station gets a
                                    ' reset, its client is closed and the slot goes back to 0, and
                                    ' the host sees a type-4 report with value 0.
                                    If SK(gAuftrag.Station).Status = 2 Then
                                        SendSessionClose()
                                        SK(gAuftrag.Station).SK.Close()
                                    End If

                                    SK(gAuftrag.Station).Status = 0

                                    MyArray(1) = 4
                                    MyArray(25) = 1
                                    MyArray(30) = 0
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV


                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                End If

                                Ergebnis = ""

                                Sleep(20)

                                ' Replies that are already waiting are processed before the job
                                ' returns.
                                GetTCPBuffer()


                                Exit Sub

                            ' The name SYSTEM and the names P:, L: and G: alone are left as they
                            ' are.
                            Case "SYSTEM"


                            Case "P:", "L:", "G:"
                            Case Else
                                ' A name whose first quote is at position 1 or 2 gets the prefix
                                ' P:, so "Lamp" Level becomes P:"Lamp" Level. The name is
                                ' registered in lAuftrag with this prefix.
                                If InStr(1, gAuftrag.GlobalName, Strings.Chr(34)) > 0 AndAlso _
                                InStr(1, gAuftrag.GlobalName, Strings.Chr(34)) < 3 Then
                                    gAuftrag.GlobalName = "P:" & gAuftrag.GlobalName
                                End If

                        End Select

                        ' Acknowledges with count 0 and polls replies without sending anything
                        ' when the name is empty.
                        If gAuftrag.GlobalName.Length = 0 Then
                            MyArray(1) = 2
                            MyArray(25) = 0
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""

                            ' Pumps pending window messages on this thread; a job call that comes
                            ' in that way is dropped by the guard in DRANETRA_Auftrag.
                            Doevents()
                            Sleep(20)

                            GetTCPBuffer()
                            Exit Sub
                        End If

                        ' Registration step by data area. In area 3, reads with refresh mode 2 are
                        ' registered and acknowledged without sending, and wait for events from
                        ' the station. Other area 3 jobs and all area 1 jobs are not registered,
                        ' and area 2 registers only in its own branch below. Area 0 and any other
                        ' value register here.
                        Select Case gAuftrag.Datenbereich
                            Case 2

                            Case 1

                            Case 3
                                If gAuftrag.Auftragstyp = 2 And gAuftrag.AuffrischModus = 2 Then

                                    CheckGlobalName(gAuftrag)
                                    MyArray(1) = 2
                                    MyArray(25) = 0
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV
                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                    Ergebnis = ""


                                    Exit Sub

                                End If

                            Case Else
                                CheckGlobalName(gAuftrag)

                        End Select


                        'AUTO
                        Select Case gAuftrag.Datenbereich

                            ' Area 0 handles variables. With refresh mode 2 and a non-zero offset,
                            ' a subscription is sent first, but only the first time its text is
                            ' seen. The ID is GR * 256 + PV + 1, so GR 2 and PV 5 give ID=518.
                            Case 0
                                If gAuftrag.AuffrischModus = 2 AndAlso gAuftrag.Offset <> 0 Then
                                    Dim ID As String = CInt((gAuftrag.GR * 256) + gAuftrag.PV + 1).ToString
                                    Dim sHeader As String = "#AUTO ID=" & ID & vbLf & "" & gAuftrag.GlobalName
                                    Dim astructauto As StructAuto
                                    astructauto.Befehl = sHeader & vbLf & "END" & vbLf
                                    If lAuto Is Nothing Then GoTo AutoEnde
                                    If Not lAuto.ContainsKey(astructauto.Befehl) Then
                                        lAuto.Add(astructauto.Befehl, astructauto)

                                        For n = 0 To astructauto.Befehl.Length - 1
                                            bBuffer(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(astructauto.Befehl, n + 1, 1)), Byte)
                                        Next
                                        If DebugMode Then
                                            Dim sAusgabe As String = "Auto-> "
                                            For i = 1 To astructauto.Befehl.Length
                                                If bBuffer(i - 1) > 29 Then
                                                    sAusgabe &= Microsoft.VisualBasic.Strings.Chr(bBuffer(i - 1))
                                                Else
                                                    sAusgabe &= "[" & Hex(bBuffer(i - 1)) & "]"
                                                End If
                                            Next
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & sAusgabe, -2, MyArray)
                                        End If


                                        stream.Write(bBuffer, 0, astructauto.Befehl.Length)

                                        ' A 10 ms pause between the subscription and the #GET or
                                        ' #SET that follows on the same stream.
                                        Sleep(10)
                                    End If


                                End If

AutoEnde:

                                Select Case gAuftrag.Auftragstyp
                                    Case 2
                                        ' A read becomes #GET, a line feed, then the name.
                                        gAuftrag.GlobalName = "#GET" & vbLf & gAuftrag.GlobalName
                                    Case 3
                                        ' A write becomes #SET. A name that already holds "="
                                        ' carries its own value. Otherwise "=value" is built from
                                        ' MyArray word 30 onward, according to the value type.
                                        gAuftrag.GlobalName = "#SET" & vbLf & gAuftrag.GlobalName
                                        If InStr(1, gAuftrag.GlobalName, "=") > 0 Then
                                        Else
                                            'Variable und Werte anhängen
                                            Dim wert As String = ""
                                            Select Case gAuftrag.VarTyp
                                                Case 0, 2, 3
                                                    ' Types 0, 2 and 3 send word 30 in decimal; type 1
                                                    ' sends false for 0 and true for any other value.
                                                    wert = CStr(MyArray(30))
                                                Case 1
                                                    If MyArray(30) = 0 Then wert = "false" Else wert = "true"
                                                Case 4
                                                    ' Word 30 is the low half: words 1 and 2 give bytes
                                                    ' 01 00 02 00 and the value 131073.
                                                    wert = I2ToInt32(MyArray(30), MyArray(31)).ToString
                                                Case 5
                                                    ' The same low-then-high word order read as a
                                                    ' Single: words 0 and 16256 give bytes 00 00 80 3F,
                                                    ' which is 1.0.
                                                    wert = Int2ToSingle(MyArray(30), MyArray(31)).ToString

                                                Case 6 'Word array
                                                    Dim s As String = ""
                                                    ' Anzahl words become text, high byte first, and
                                                    ' bytes below 30 are dropped: word 16706 (bytes 41
                                                    ' and 42) gives AB, and 16640 gives just A. Any
                                                    ' other type appends "=" with nothing after it.
                                                    For i = 0 To gAuftrag.Anzahl - 1
                                                        Dim w As Short = MyArray(30 + i)
                                                        Dim b() As Byte = BitConverter.GetBytes(w)
                                                        If b(1) > 29 Then
                                                            s &= Chr(b(1))
                                                        End If
                                                        If b(0) > 29 Then
                                                            s &= Chr(b(0))
                                                        End If
                                                    Next
                                                    wert = s

                                                Case Else
                                            End Select

                                            gAuftrag.GlobalName &= "=" & wert
                                        End If

                                    Case Else
                                End Select
                                ' Trim removes the space left by the quote step, and every
                                ' lowercase p: in the whole text becomes P:. The frame ends with a
                                ' line feed, END and a line feed, for example #SET, P:"Lamp"
                                ' Level=50, END on separate lines.
                                gAuftrag.GlobalName = gAuftrag.GlobalName.Trim
                                gAuftrag.GlobalName = Strings.Replace(gAuftrag.GlobalName, "p:", "P:")
                                gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10) & "END" & Chr(10)

                            ' Area 1 handles method calls, and only writes are prefixed and
                            ' acknowledged. With value word 30 = 0, the first start call found
                            ' (case-insensitive) is swapped for its stop call: .Blindopen()
                            ' becomes .BlindStop(). A light-fading match blocks the other swaps.
                            ' The write is reported as type 4 with count 1 before anything is
                            ' sent; a read in area 1 sends the name text as is.
                            Case 1
                                If gAuftrag.Auftragstyp = 3 Then


                                    If MyArray(30) = 0 Then
                                        Dim vorher As String = gAuftrag.GlobalName

                                        gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, "lightstartfading(true)", "LightStopFading()")
                                        gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, "lightstartfading(false)", "LightStopFading()")
                                        Dim StopFadingFlag As Boolean = (gAuftrag.GlobalName <> vorher)
                                        If Not StopFadingFlag Then
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, "startfading(true)", "StopFading()")
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, "startfading(false)", "StopFading()")
                                        End If


                                        If Not StopFadingFlag Then
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, ".Angleopen()", ".AngleStop()")
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, ".Angleclose()", ".AngleStop()")
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, ".Blindopen()", ".BlindStop()")
                                            gAuftrag.GlobalName = sReplace(gAuftrag.GlobalName, ".Blindclose()", ".BlindStop()")
                                        End If


                                    End If

                                    gAuftrag.GlobalName = "#CALL" & vbLf & gAuftrag.GlobalName
                                    MyArray(1) = 4
                                    MyArray(25) = 1
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV

                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                End If

                                gAuftrag.GlobalName = gAuftrag.GlobalName.Trim
                                gAuftrag.GlobalName = Strings.Replace(gAuftrag.GlobalName, "p:", "P:")
                                gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10) & "END" & Chr(10)


                            ' Area 2 handles events. A read with refresh mode 2 is only registered
                            ' and acknowledged with value 0; nothing is sent.
                            Case 2
                                If gAuftrag.AuffrischModus = 2 And gAuftrag.Auftragstyp = 2 Then
                                    CheckGlobalName(gAuftrag)
                                    MyArray(1) = 4
                                    MyArray(30) = 0
                                    MyArray(25) = 1
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV


                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "SpecialEventAdress at(" _
                                                                & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString _
                                                                & ")=" & gAuftrag.GlobalName, -2, MyArray)
                                    End If

                                    Exit Sub
                                End If

                                ' Otherwise a write, or refresh mode 2, becomes an #AUTO
                                ' subscription with the same GR * 256 + PV + 1 ID. It is
                                ' acknowledged first, recorded in lAuto, and sent below by the
                                ' shared write.
                                If gAuftrag.Auftragstyp = 3 Or gAuftrag.AuffrischModus = 2 Then

                                    Dim ID As String = CInt((gAuftrag.GR * 256) + gAuftrag.PV + 1).ToString

                                    gAuftrag.GlobalName = "#AUTO ID=" & ID & vbLf & gAuftrag.GlobalName
                                    MyArray(1) = 4
                                    MyArray(30) = 0
                                    MyArray(25) = 1
                                    MyArray(13) = gAuftrag.GR
                                    MyArray(14) = gAuftrag.PV
                                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                    Dim astructauto As StructAuto
                                    astructauto.Befehl = gAuftrag.GlobalName & vbLf & "END" & vbLf
                                    If lAuto Is Nothing Then GoTo AutoEnde2
                                    If Not lAuto.ContainsKey(astructauto.Befehl) Then
                                        lAuto.Add(astructauto.Befehl, astructauto)
                                    End If

                                End If
AutoEnde2:
                                gAuftrag.GlobalName = gAuftrag.GlobalName.Trim
                                gAuftrag.GlobalName = Strings.Replace(gAuftrag.GlobalName, "p:", "P:")
                                gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10) & "END" & Chr(10)

                            ' Area 3 handles free text. A write with refresh mode 2 whose name
                            ' does not start with # is built like an area 0 #SET and sent through
                            ' SendBuffer. A failed write there throws into the outer catch. The
                            ' job is reported with its own type and count.
                            Case 3
                                If gAuftrag.Auftragstyp = 3 Then
                                    Dim Flag As Boolean = False

                                    If gAuftrag.AuffrischModus = 2 AndAlso Not Microsoft.VisualBasic.Left(gAuftrag.GlobalName, 1) = "#" Then

                                        gAuftrag.GlobalName = "#SET" & vbLf & gAuftrag.GlobalName

                                        If InStr(1, gAuftrag.GlobalName, "=") > 0 Then
                                        Else
                                            'Variable und Werte anhängen
                                            Dim wert As String = ""
                                            Select Case gAuftrag.VarTyp
                                                Case 0, 2, 3
                                                    wert = CStr(MyArray(30))
                                                Case 1
                                                    If MyArray(30) = 0 Then wert = "false" Else wert = "true"
                                                Case 4
                                                    wert = I2ToInt32(MyArray(30), MyArray(31)).ToString
                                                Case 5
                                                    wert = Int2ToSingle(MyArray(30), MyArray(31)).ToString
                                                Case 6 'Word array
                                                    Dim s As String = ""
                                                    For i = 0 To gAuftrag.Anzahl - 1
                                                        Dim w As Short = MyArray(30 + i)
                                                        Dim b() As Byte = BitConverter.GetBytes(w)
                                                        If b(1) > 29 Then
                                                            s &= Chr(b(1))
                                                        End If
                                                        If b(0) > 29 Then
                                                            s &= Chr(b(0))
                                                        End If
                                                    Next
                                                    wert = s
                                                Case Else
                                            End Select

                                            gAuftrag.GlobalName &= "=" & wert
                                        End If

                                        gAuftrag.GlobalName = gAuftrag.GlobalName.Trim
                                        gAuftrag.GlobalName = Strings.Replace(gAuftrag.GlobalName, "p:", "P:")
                                        gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10) & "END" & Chr(10)
                                        Flag = True

                                        SendBuffer(gAuftrag.GlobalName)
                                        MyArray(1) = gAuftrag.Auftragstyp
                                        MyArray(25) = gAuftrag.Anzahl
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        Exit Sub


                                    ElseIf Not Flag And MyArray(30) = 0 Then

                                        MyArray(1) = 4
                                        MyArray(30) = 0
                                        MyArray(25) = 1
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        MyArray(1) = gAuftrag.Auftragstyp
                                        MyArray(25) = gAuftrag.Anzahl
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                        Exit Sub
                                    End If

                                End If


                                ' Text holding "=" that does not start with #: a read whose only
                                ' "=" is the last character becomes #GET, for example P:x= becomes
                                ' a #GET for P:x=, and a write becomes #SET. A read with text
                                ' after the "=" keeps no prefix.
                                If InStr(1, gAuftrag.GlobalName, "=") > 0 And Not Microsoft.VisualBasic.Left(gAuftrag.GlobalName, 1) = "#" Then
                                    Select Case gAuftrag.Auftragstyp
                                        Case 2
                                            If InStr(1, gAuftrag.GlobalName, "=") = gAuftrag.GlobalName.Length Then
                                                gAuftrag.GlobalName = "#GET" & vbLf & gAuftrag.GlobalName
                                            End If

                                        Case 3
                                            gAuftrag.GlobalName = "#SET" & vbLf & gAuftrag.GlobalName
                                    End Select

                                    gAuftrag.GlobalName = gAuftrag.GlobalName.Trim
                                    gAuftrag.GlobalName = Strings.Replace(gAuftrag.GlobalName, "p:", "P:")
                                    gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10) & "END" & Chr(10)
                                Else
                                    ' Any other text is sent as given, with a line feed added at
                                    ' the end if it is missing. Text that starts with #AUTO and a
                                    ' space, in any case, is also stored in lAuto with its station
                                    ' so it is sent again after a reconnect.
                                    gAuftrag.GlobalName = gAuftrag.GlobalName
                                    If Strings.Right(gAuftrag.GlobalName, 1) <> Chr(10) Then
                                        gAuftrag.GlobalName = gAuftrag.GlobalName & Chr(10)
                                    End If
                                    If Strings.Left(gAuftrag.GlobalName.ToUpper, 6) = "#AUTO " Then
                                        Dim astructauto As StructAuto
                                        astructauto.Befehl = gAuftrag.GlobalName
                                        astructauto.Station = gAuftrag.Station

                                        If Not lAuto.ContainsKey(astructauto.Befehl) Then
                                            lAuto.Add(astructauto.Befehl, astructauto)
                                        End If
                                    End If

                                End If

                        End Select

                        ' Grows the buffer for long text; every path above ends up writing from
                        ' here.
                        If gAuftrag.GlobalName.Length > bBuffer.Length Then
                            ReDim bBuffer(gAuftrag.GlobalName.Length)
                        End If

                        For n = 0 To gAuftrag.GlobalName.Length - 1
                            bBuffer(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(gAuftrag.GlobalName, n + 1, 1)), Byte)
                        Next

                        If DebugMode Then
                            Dim sAusgabe As String = "-> "
                            For i = 1 To gAuftrag.GlobalName.Length
                                If bBuffer(i - 1) > 29 Then
                                    sAusgabe &= Microsoft.VisualBasic.Strings.Chr(bBuffer(i - 1))
                                Else
                                    sAusgabe &= "[" & Hex(bBuffer(i - 1)) & "]"
                                End If
                            Next

                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & sAusgabe, -2, MyArray)

                        End If

                        Try
                            stream.Write(bBuffer, 0, gAuftrag.GlobalName.Length)
                        Catch ex As Exception
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "cannot write to socket..close and reopen.", 0, MyArray)

                            pStatus = False
                            ConnectionFailed()
                            Exit Sub
                        End Try

                        ' The 30 ms pause and one poll let a quick reply be mapped before the
                        ' job's own completion report, which goes out with count 0.
                        Sleep(30)

                        GetTCPBuffer()

                        MyArray(1) = gAuftrag.Auftragstyp
                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        Exit Sub
                End Select

            End If

        Catch ex As Exception
            ' Any exception not handled above resets the slot to 0 after a session reset and
            ' close, and reports error code 10009 with the message. ConnectionFailed then reports
            ' the status word and resets the slot again.
            If SK(gAuftrag.Station).Status = 2 Then
                Try
                    SendSessionClose()
                    SK(gAuftrag.Station).SK.Close()
                Catch
                End Try
            End If

            SK(gAuftrag.Station).Status = 0

            Ergebnis = ex.Message

            status = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & z1.ToString & " " & Ergebnis, CShort(10000 + status), MyArray)
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "close and reopen...", 0, MyArray)
            pStatus = False
            ConnectionFailed()
            Exit Sub
        Finally
        End Try
        Ergebnis = ""
    End Sub

    ''' <summary>
    ''' Replaces only the first match, ignoring case, and leaves the rest of the text as it is. With
    ''' abcXYZdef, xyz and Q: the position is 4, the left part is abc, the right part is 9 - 4 - 3 +
    ''' 1 = 3 characters (def), and the result is abcQdef.
    ''' </summary>
    Private Function sReplace(ByVal instring As String, ByVal ToReplace As String, ByVal NewString As String) As String
        Dim iPos As Integer
        iPos = InStr(1, instring.ToLower, ToReplace.ToLower)
        If iPos > 0 Then
            instring = Left(instring, iPos - 1) & NewString & Right(instring, instring.Length - iPos - Len(ToReplace) + 1)
        End If
        sReplace = instring
    End Function

    ''' <summary>
    ''' Joins two words into a Single, i1 as the low half, in the same byte order that GetTCPBuffer
    ''' uses to split a Single. If anything throws, 0 is returned.
    ''' </summary>
    Function Int2ToSingle(ByVal i1 As Short, ByVal i2 As Short) As Single
        Try

            Dim b1() As Byte
            Dim b2() As Byte
            Dim b4() As Byte
            b1 = System.BitConverter.GetBytes(i1)
            b2 = System.BitConverter.GetBytes(i2)
            ReDim b4(3)
            b1.CopyTo(b4, 0)
            b2.CopyTo(b4, 2)
            Int2ToSingle = System.BitConverter.ToSingle(b4, 0)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Joins two words into an Int32 with w1 as the low half: 1 and 2 give 131073.
    ''' </summary>
    Function I2ToInt32(ByVal w1 As Short, ByVal w2 As Short) As Integer
        Dim b1() As Byte
        Dim b2() As Byte
        Dim b4() As Byte
        b1 = System.BitConverter.GetBytes(w1)
        b2 = System.BitConverter.GetBytes(w2)
        ReDim b4(3)
        b1.CopyTo(b4, 0)
        b2.CopyTo(b4, 2)
        I2ToInt32 = System.BitConverter.ToInt32(b4, 0)
    End Function

    ''' <summary>
    ''' Byte1 is the high byte: 0x12 and 0x34 give 4660. Only the first two of the three buffer
    ''' bytes are read.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

        Dim bBuffer(2) As Byte
        bBuffer(0) = Byte2
        bBuffer(1) = Byte1

        B2I = System.BitConverter.ToInt16(bBuffer, 0)

    End Function

    ''' <summary>
    ''' The reverse split: bWert1 gets the low byte, so 4660 gives 0x34 and 0x12.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

        Dim srcbytes() As Byte
        ReDim srcbytes(2)
        srcbytes = System.BitConverter.GetBytes(iWert)
        bWert1 = srcbytes(0)
        bWert2 = srcbytes(1)

    End Sub

    ''' <summary>
    ''' Pads to at least two hex digits: 10 gives 0A, while 300 gives 12C.
    ''' </summary>
    Function ByteToHex(ByVal b As Integer) As String


        On Error Resume Next
        ByteToHex = Hex(b)
        If Len(ByteToHex) < 2 Then
            ByteToHex = "0" & ByteToHex
        End If

    End Function

    ''' <summary>
    ''' Holds the last exception message in GoForGold for the error report, and is cleared when a
    ''' job completes.
    ''' </summary>
    Dim Ergebnis As String
    Dim z1 As Integer

    ''' <summary>
    ''' Blocks the calling thread, which is the host's job thread inside GoForGold.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Runs pending Windows Forms messages on the calling thread.
    ''' </summary>
    Public Sub Doevents()

        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Writes raw bytes to the current job's station. Every error, including a missing or closed
    ''' client, is swallowed, so the caller cannot tell whether the bytes went out.
    ''' </summary>
    Public Sub SendBuffer(ByVal Data() As Byte, ByVal bytelength As Integer)

        Try

            Dim stream As System.Net.Sockets.NetworkStream = SK(gAuftrag.Station).SK.GetStream()
            'CE will timeout nicht
            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

            Else
                stream.ReadTimeout = 1000
                stream.WriteTimeout = 1000
            End If

            stream.Write(Data, 0, bytelength)
            stream = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Also targets the current job's station. Errors reach the caller; SendSessionClose catches
    ''' them. An empty string writes zero bytes.
    ''' </summary>
    Public Sub SendBuffer(ByVal sData As String)
        Dim bAnzahl As Integer
        Dim Data() As Byte
        Dim n As Integer
        Try
            bAnzahl = sData.Length
            ReDim Data(bAnzahl - 1)
            For n = 0 To bAnzahl - 1
                Data(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(sData, n + 1, 1)), Byte)
            Next


            Dim stream As System.Net.Sockets.NetworkStream = SK(gAuftrag.Station).SK.GetStream()
            stream.ReadTimeout = 1000
            stream.WriteTimeout = 1000


            stream.Write(Data, 0, bAnzahl)
            stream = Nothing

            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "> " & sData, -2, MyArray)
            End If


        Catch ex As Exception
            ' Rethrows with the original stack, so the caller's catch sees the socket error.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Drops every pending received byte of one slot. The slot's buffer must already exist, which
    ''' the connect step guarantees.
    ''' </summary>
    Public Sub LeereBuffer(ByVal Index As Integer)
        SK(Index).ReceiveLength = 0
        Array.Clear(SK(Index).TCPBuffer, 0, SK(Index).TCPBuffer.Length)
    End Sub

    Public WithEvents GetBufferTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Tick phase, 0 to 999, taken at a wall-clock second boundary by InitMilliSeconds.
    ''' </summary>
    Dim MilliSeconds_offset As Integer
    Dim GetTCPbufferLock As New Object

    ''' <summary>
    ''' Reads every connected slot, cuts complete #...END messages out of its buffer and acts on
    ''' them: #ERROR codes can drop the station, a version reply sets the status word, and
    ''' name=value lines are written into a block for the registered job. Both the poll thread and
    ''' GoForGold call it.
    ''' </summary>
    Public Sub GetTCPBuffer()
        Static GetTCPbufferflag As Boolean
        Static sekzaehler As Integer
        Static sekold As Integer
        ' Reports from here go through a block of their own: the poll thread runs this while the
        ' job thread fills the class's MyArray for its own reports.
        Dim MyArray(300) As Short

        SyncLock GetTCPbufferLock
            ' Only this check is locked, not the body. A caller that finds a run in progress
            ' returns, but each time it notices a new wall-clock second it counts one. When the
            ' count reaches 5, the flag is taken over and this caller runs too, so a run stuck for
            ' about five seconds no longer blocks polling.
            If GetTCPbufferflag Then
                If sekzaehler <> Second(Now) Then
                    sekzaehler = Second(Now)
                    sekold = sekold + 1
                End If
                If sekold < 5 Then
                    Exit Sub
                Else
                    GetTCPbufferflag = False
                    sekold = 0
                End If
            Else
                GetTCPbufferflag = True
            End If
        End SyncLock


        Dim bAnzahl As Integer
        Dim sresponse As String = ""
        Dim progress As Integer = 0
        Dim auftragTemp As Auftrag_Structure

        bAnzahl = 0
        ' Last slot entered, whose buffer the catch clears.
        Dim lastSK As Integer = 0
        Try
            For i As Integer = 0 To 255

                If SK(i).Status = 2 And Not IsNothing(SK(i).SK) Then

                    lastSK = i

                    Dim stream As System.Net.Sockets.NetworkStream = SK(i).SK.GetStream()
                    'CE will timeout nicht
                    If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

                    Else
                        stream.ReadTimeout = 1000
                        stream.WriteTimeout = 1000
                    End If


                    ' Reads only when bytes are waiting, so the poll never blocks. New bytes go
                    ' after the ones already held, up to the end of the buffer.
                    If stream.DataAvailable Then


                        Try
                            bAnzahl = stream.Read(SK(i).TCPBuffer, SK(i).ReceiveLength, SK(i).TCPBuffer.Length - SK(i).ReceiveLength)
                        Catch ex As Exception
                            ' A failed read counts as zero new bytes; what is already buffered is
                            ' still parsed.
                            bAnzahl = 0
                        End Try

                        SK(i).ReceiveLength = SK(i).ReceiveLength + bAnzahl

                        If SK(i).ReceiveLength > 0 Then
                            ' Any pending data counts as a sign of life and lets a waiting status
                            ' watchdog exit without a timeout.
                            pStatus = True
                            ' Decoded with the system ANSI code page, and written back with the
                            ' same encoding when a remainder stays in the buffer.
                            sresponse = System.Text.Encoding.Default.GetString(SK(i).TCPBuffer, 0, SK(i).ReceiveLength)
                            If DebugMode AndAlso sresponse.Length > 1000 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "BufferLen=" & sresponse.Length.ToString, -2, MyArray)

                            Dim ende As Boolean = False
                            While Not ende
                                ' A message runs from "#" to "END". A header with no END yet is
                                ' kept for the next read; only a full line before it is dropped.
                                Dim starterror As Integer = InStr(sresponse, "#")
                                Dim enderror As Integer = InStr(sresponse, "END")
                                progress = 1
                                If starterror > 0 And enderror = 0 Then
                                    ' For example, junk, a line feed and then #OK with no END yet:
                                    ' # is at 6 and the line feed at 5, so the first five
                                    ' characters are dropped and #OK onward waits in the buffer.
                                    enderror = InStr(sresponse, Chr(10))
                                    If enderror > 0 And enderror < starterror Then
                                        Try

                                            If sresponse.Length - enderror > 0 Then
                                                sresponse = Right(sresponse, sresponse.Length - enderror)
                                            Else
                                                sresponse = ""
                                            End If
                                            SK(i).ReceiveLength = System.Text.Encoding.Default.GetBytes(sresponse, 0, sresponse.Length, SK(i).TCPBuffer, 0)
                                        Catch ex As Exception
                                            SK(i).ReceiveLength = 0
                                        End Try
                                    End If
                                    enderror = 0
                                End If
                                progress = 2
                                ' The message runs from # up to, but not including, the first END.
                                ' When no complete message is found, the loop ends and the bytes
                                ' stay for the next poll.
                                If starterror > 0 And enderror > starterror Then

                                    Dim messageerror As String = Microsoft.VisualBasic.Mid(sresponse, starterror, enderror - starterror)

                                    ' The error text is always passed on. The code is the first
                                    ' word after #ERROR, so #ERROR 412 text gives 412. With
                                    ' nothing after the code there is no space, and no code is
                                    ' acted on. A code below 300 only removes the message.
                                    If Left(messageerror, 6) = "#ERROR" Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, messageerror, -2, MyArray)

                                        progress = 3
                                        messageerror = Right(messageerror, messageerror.Length - 6).Trim
                                        Dim iPos As Integer = InStr(1, messageerror, " ")
                                        If iPos > 1 Then
                                            messageerror = Left(messageerror, iPos - 1)
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "ERRCode bei " & sresponse, -2, MyArray)
                                            Dim i1 As Integer = CInt(messageerror)
                                            ' A code of 300 or more clears the buffer, closes the
                                            ' replying station and returns. Codes 400–499
                                            ' first send a session reset and trace up to 100 reply
                                            ' bytes.
                                            If i1 > 299 Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Critical Error=" & i1.ToString, 0, MyArray)
                                                If i1 > 399 And i1 < 500 Then
                                                    Dim sNeu As String = "#CALL" & vbLf & "System Session.Reset()" & vbLf & "END" & vbLf
                                                    Dim bBuffer() As Byte = New Byte(sNeu.Length - 1) {}
                                                    For n As Integer = 0 To sNeu.Length - 1
                                                        bBuffer(n) = CType(Microsoft.VisualBasic.Strings.Asc(Microsoft.VisualBasic.Strings.Mid(sNeu, n + 1, 1)), Byte)
                                                    Next
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sNeu, 0, MyArray)
                                                    Try
                                                        stream.Write(bBuffer, 0, sNeu.Length)

                                                        Sleep(100)
                                                        If stream.DataAvailable Then

                                                            bAnzahl = stream.Read(SK(i).TCPBuffer, 0, 100)

                                                            Dim sAusgabe As New System.Text.StringBuilder
                                                            For z As Integer = 0 To bAnzahl - 1
                                                                sAusgabe.Append(Chr(SK(i).TCPBuffer(z)))
                                                            Next
                                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sAusgabe.ToString, 0, MyArray)
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                End If


                                                LeereBuffer(i)
                                                SK(i).ReceiveLength = 0
                                                sresponse = ""
                                                ' Cleared here because this early return skips the
                                                ' clearing at the end.
                                                GetTCPbufferflag = False
                                                SK(i).Status = 0
                                                Try
                                                    If Not IsNothing(SK(i).SK) Then
                                                        SendSessionCloseAn(i)
                                                        SK(i).SK.Close()
                                                    End If
                                                Catch
                                                End Try


                                                Sleep(100)
                                                Exit Sub


                                            End If
                                        End If
                                    End If

                                    ' Only #OK and #EVENT messages carry values; any other reply
                                    ' is removed without effect.
                                    If Left(messageerror, 3) = "#OK" Or Left(messageerror, 6) = "#EVENT" Then
                                        'extrahieren
                                        progress = 4

                                        ' A reply to the version request confirms the connection.
                                        ' It sets pStatus and pStatus2 and, when a status address
                                        ' is known, reports 1 there with job number 0.
                                        If InStr(1, LCase(messageerror), "system version.full") > 0 Then

                                            If DebugMode Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() _
                                                & "Connection ok: " _
                                                & Right(messageerror, Len(messageerror) - InStr(1, messageerror, "=")), _
                                                0, MyArray)
                                            End If
                                            pStatus = True
                                            pStatus2 = True
                                            If StatusGR > -1 And Statuspv > -1 Then
                                                MyArray(1) = 2
                                                MyArray(25) = 1
                                                MyArray(13) = CShort(StatusGR)
                                                MyArray(14) = CShort(Statuspv)
                                                MyArray(30) = 1
                                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Status setzen auf 1", -2, MyArray)

                                            End If
                                        Else

                                            ' The header line is dropped and each remaining line
                                            ' is read as name=value. For a line P:"Lamp"
                                            ' Level=75.6, the name is P:"Lamp" Level and the value
                                            ' text is 75.6.
                                            Dim opindex As Integer = InStr(1, messageerror, Chr(10))
                                            progress = 5

                                            If opindex > 0 Then
                                                messageerror = Right(messageerror, messageerror.Length - opindex)
                                            End If

                                            Dim messageerror2() As String = Split(messageerror, Chr(10))
                                            For t As Integer = 0 To messageerror2.Length - 1
                                                messageerror = messageerror2(t)
                                                If messageerror.Length > 0 Then
                                                    opindex = InStr(messageerror, "=")
                                                    progress = 6

                                                    If opindex > 0 Then
                                                        Dim messageerror5 As String = ""
                                                        ' A line ending in "=" yields the value 0.
                                                        If messageerror.Length - opindex > 0 Then
                                                            messageerror5 = Right(messageerror, messageerror.Length - opindex)
                                                        Else
                                                            messageerror5 = "0"
                                                        End If

                                                        Dim ersterChr10 As Integer = InStr(1, messageerror5, Chr(10))
                                                        If ersterChr10 > 0 Then
                                                            messageerror5 = Left(messageerror5, ersterChr10 - 1)
                                                        End If

                                                        ' Any value containing true or false, in any case,
                                                        ' becomes 1 or 0. One containing NaN becomes -1, or
                                                        ' 1000 when the line mentions Intensity.
                                                        If InStr(1, messageerror5.ToLower, "true") > 0 Then
                                                            messageerror5 = "1"
                                                        End If

                                                        If InStr(1, messageerror5.ToLower, "false") > 0 Then
                                                            messageerror5 = "0"
                                                        End If

                                                        If InStr(1, messageerror5, "NaN") > 0 Then
                                                            messageerror5 = "-1"
                                                            If InStr(1, messageerror, "Intensity") > 0 Then messageerror5 = "1000"
                                                        End If


                                                        Dim globalname As String = Left(messageerror, opindex - 1)
                                                        ' Tries the exact name first, then without a leading
                                                        ' P:, so a reply prefixed with P: still finds a job
                                                        ' registered without it.
                                                        auftragTemp = GetAuftrag(globalname)
                                                        If auftragTemp.GlobalName.Length > 0 Then
                                                        Else
                                                            If Left(globalname, 2) = "P:" Then
                                                                auftragTemp = GetAuftrag(Right(globalname, globalname.Length - 2))
                                                            End If
                                                        End If
                                                        If auftragTemp.GlobalName.Length > 0 Then
                                                            ' The report goes as a read, with the registered
                                                            ' job's count and GR/PV, into this method's own
                                                            ' block.
                                                            MyArray(1) = 2
                                                            MyArray(25) = auftragTemp.Anzahl
                                                            MyArray(13) = auftragTemp.GR
                                                            MyArray(14) = auftragTemp.PV
                                                            Try
                                                                Select Case auftragTemp.VarTyp
                                                                    Case 0, 1, 2, 3, 7
                                                                        ' Parsed with the invariant culture, cut toward zero
                                                                        ' and converted to Int16: 75.6 gives 75 and -2.9
                                                                        ' gives -2. A value beyond Int16, such as 40000,
                                                                        ' throws into the catch.
                                                                        MyArray(30) = Convert.ToInt16(Microsoft.VisualBasic.Conversion.Fix(Double.Parse(messageerror5, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)))

                                                                    Case 4
                                                                        ' Parsed with the current culture and split into
                                                                        ' words, low half first: 131073 gives 1 in word 30
                                                                        ' and 2 in word 31.
                                                                        Dim bbuffer() As Byte = BitConverter.GetBytes(CInt(messageerror5))
                                                                        MyArray(30) = System.BitConverter.ToInt16(bbuffer, 0)
                                                                        MyArray(31) = System.BitConverter.ToInt16(bbuffer, 2)
                                                                    Case 5
                                                                        ' The current culture's decimal separator, read from
                                                                        ' how 3.14 is printed, replaces the one in the
                                                                        ' value, so 1.5 parses on a comma culture too.
                                                                        Dim testval As Single = 3.14F
                                                                        If InStr(1, testval.ToString, ".") > 0 Then
                                                                            messageerror5 = Replace(messageerror5, ",", ".")
                                                                        End If
                                                                        If InStr(1, testval.ToString, ",") > 0 Then
                                                                            messageerror5 = Replace(messageerror5, ".", ",")
                                                                        End If

                                                                        Dim bbuffer() As Byte = BitConverter.GetBytes(CSng(messageerror5))
                                                                        MyArray(30) = System.BitConverter.ToInt16(bbuffer, 0)
                                                                        MyArray(31) = System.BitConverter.ToInt16(bbuffer, 2)
                                                                    Case 6
                                                                        ' Surrounding quotes are removed, the text is padded
                                                                        ' with spaces or cut to Anzahl * 2 characters, and
                                                                        ' each pair becomes one word, high byte first: AB
                                                                        ' gives 16706. A first character with code 128 or
                                                                        ' more exceeds Int16, and the conversion throws into
                                                                        ' the catch.
                                                                        If Left(messageerror5, 1) = Chr(34) Then
                                                                            messageerror5 = Microsoft.VisualBasic.Right(messageerror5, messageerror5.Length - 1)
                                                                        End If
                                                                        If Microsoft.VisualBasic.Right(messageerror5, 1) = Chr(34) Then
                                                                            messageerror5 = Microsoft.VisualBasic.Left(messageerror5, messageerror5.Length - 1)
                                                                        End If
                                                                        Dim wertstring As String = ""
                                                                        wertstring = Microsoft.VisualBasic.Left(messageerror5 & Space(auftragTemp.Anzahl * 2), auftragTemp.Anzahl * 2)
                                                                        Dim z_Am As Integer = 0
                                                                        For l As Integer = 1 To wertstring.Length Step 2
                                                                            Dim bytestring As String = Microsoft.VisualBasic.Right("00" & Microsoft.VisualBasic.Hex(Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Mid(wertstring, l, 1))), 2)
                                                                            bytestring = bytestring & Microsoft.VisualBasic.Right("00" & Microsoft.VisualBasic.Hex(Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Mid(wertstring, l + 1, 1))), 2)
                                                                            Dim ervarheximal As Integer = CInt(Microsoft.VisualBasic.Val("&H" & bytestring))
                                                                            MyArray(30 + z_Am) = CShort(ervarheximal)
                                                                            z_Am = z_Am + 1
                                                                        Next

                                                                    Case Else

                                                                        Exit Select

                                                                End Select
                                                            Catch
                                                                If DebugMode Then
                                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "ERR convert Number(" & auftragTemp.GR.ToString & "/" & auftragTemp.PV.ToString & ") " & auftragTemp.VarTyp.ToString & "  = " & messageerror5, 0, MyArray)
                                                                End If
                                                            End Try
                                                            ' Sent even after a failed conversion; the value
                                                            ' words then hold whatever this block held before.
                                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "OK VDF(" & auftragTemp.GR.ToString & "/" & auftragTemp.PV.ToString & ") = " & messageerror, -2, MyArray)
                                                            End If
                                                        Else
                                                            If DebugMode Then
                                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Not in VDF! = " & messageerror, -2, MyArray)
                                                            End If
                                                        End If

                                                    End If

                                                End If
                                            Next

                                        End If
                                    End If
                                    progress = 7
                                    ' Removes the message together with END and the character
                                    ' after it, usually the line feed. #OK, line feed, END, line
                                    ' feed, rest is cut after 5 + 3 = 8 characters, leaving rest.
                                    ' The remainder is written back to the start of the buffer for
                                    ' the next pass of the loop.
                                    If sresponse.Length - enderror - 3 > 0 Then
                                        sresponse = Right(sresponse, sresponse.Length - enderror - 3)
                                    Else
                                        sresponse = ""
                                    End If
                                    If sresponse.Length = 0 Then
                                        SK(i).ReceiveLength = 0
                                    Else
                                        SK(i).ReceiveLength = System.Text.Encoding.Default.GetBytes(sresponse, 0, sresponse.Length, SK(i).TCPBuffer, 0)
                                    End If
                                Else
                                    ende = True
                                End If
                            End While

                        ElseIf SK(i).TCPBuffer(0) <> 0 Then


                            ' No bytes are counted but the buffer still holds old data: it is
                            ' zeroed so stale text cannot be parsed again.
                            Array.Clear(SK(i).TCPBuffer, 0, SK(i).TCPBuffer.Length)

                            SK(i).ReceiveLength = 0

                        End If

                    End If

                End If

            Next
        Catch ex As Exception

            ' On any exception, the progress stage (1 to 7) and the text being parsed are traced,
            ' and the buffer of the slot in work is emptied.
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, progress.ToString & " Excep. NR: " & ex.ToString, -2, MyArray)
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Excep.Content: " & sresponse, -2, MyArray)
            End If
            LeereBuffer(lastSK)
        Finally
        End Try

        ' Clearing the flag lets the next caller in.
        GetTCPbufferflag = False
    End Sub

    ''' <summary>
    ''' Loop body of Event_Thread. The thread is not marked as a background thread, so it keeps
    ''' running until DRANETRA_Beenden sets the stop flag.
    ''' </summary>
    Public Sub THREAD_GetTCPBuffer()
        While Not p_Beendenflag
            System.Threading.Thread.Sleep(50)

            GetTCPBuffer()
        End While
    End Sub
    ''' <summary>
    ''' Set by any received data. It is cleared before a status request and on connection failures,
    ''' and the watchdog and ConnectionFailed read it.
    ''' </summary>
    Dim pStatus As Boolean = False
    ''' <summary>
    ''' Set by a version reply and cleared once GoForGold has replayed the #AUTO commands on a new
    ''' connection.
    ''' </summary>
    Dim pStatus2 As Boolean = False
    ''' <summary>
    ''' -1 means no STATUS job has been seen, so no status reports are sent.
    ''' </summary>
    Dim StatusGR As Integer = -1
    Dim Statuspv As Integer = -1

    ''' <summary>
    ''' Reports the connection state to the status address, 1 if pStatus is set and 0 otherwise,
    ''' with job number 0. It then resets and closes the slot of the station in gAuftrag, which is
    ''' the latest job's station even when the watchdog thread calls this.
    ''' </summary>
    Sub ConnectionFailed()
        ' A block of its own, as in GetTCPBuffer: this also runs on the status thread.
        Dim MyArray(300) As Short
        If StatusGR > -1 And Statuspv > -1 Then
            MyArray(1) = 2
            MyArray(25) = 1
            MyArray(13) = CShort(StatusGR)
            MyArray(14) = CShort(Statuspv)
            If Not pStatus Then
                MyArray(30) = 0
            Else
                MyArray(30) = 1
            End If
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "Status setzen auf " & MyArray(30).ToString, 0, MyArray)
        End If
        SK(gAuftrag.Station).Status = 0

        SK(gAuftrag.Station).ReceiveLength = 0
        Try
            If Not IsNothing(SK(gAuftrag.Station).SK) Then
                SendSessionClose()
                SK(gAuftrag.Station).SK.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sends the session reset to the latest job's station; any error, such as a closed client, is
    ''' swallowed.
    ''' </summary>
    Private Sub SendSessionClose()
        Try
            SendBuffer("#CALL" & vbLf & "System Session.Reset()" & vbLf & "END" & vbLf)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends the session reset to the given station. All errors are swallowed.
    ''' </summary>
    Private Sub SendSessionCloseAn(ByVal Index As Integer)
        Try
            Dim Data() As Byte = System.Text.Encoding.Default.GetBytes("#CALL" & vbLf & "System Session.Reset()" & vbLf & "END" & vbLf)
            SK(Index).SK.GetStream().Write(Data, 0, Data.Length)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Watchdog started by a STATUS read. PStatusThreadRunning keeps a second one from starting
    ''' while it runs.
    ''' </summary>
    Dim PStatusThread As Threading.Thread
    Dim PStatusThreadRunning As Boolean = False
    Dim PStatusThread_Time As Integer
    ''' <summary>
    ''' Counts in 10 ms steps, so real time runs somewhat longer because Sleep can oversleep. It
    ''' ends quietly as soon as the stop flag or pStatus is set. With a limit of 2500 it fails on
    ''' the 251st step (i = 2510), reports through the class MyArray and calls ConnectionFailed.
    ''' </summary>
    Private Sub pStatusThread_SUB()
        Dim i As Integer = 0
        Dim Fehler As Boolean = False
        While Not Fehler
            Threading.Thread.Sleep(10)
            i = i + 10
            If i > PStatusThread_Time Then Fehler = True
            If p_Beendenflag Then
                PStatusThreadRunning = False
                Exit Sub
            End If
            If pStatus Then
                PStatusThreadRunning = False
                Exit Sub
            End If
        End While

        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, TimeStamp() & "time elapsed for Status Timer .. close and reopen", -2, MyArray)
        ConnectionFailed()


        PStatusThreadRunning = False

    End Sub

    ''' <summary>
    ''' On Windows CE, busy-waits until the wall-clock second changes, up to about one second, then
    ''' keeps the tick count modulo 1000 as the phase of a second boundary. A negative tick count
    ''' gives a negative remainder, which is moved into 0 to 999.
    ''' </summary>
    Private Sub InitMilliSeconds()
        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
            Dim sek As Integer = 0
            Dim sekcompare As Integer = 0

            sek = Now.Second
            sekcompare = sek
            While sekcompare = sek

                sekcompare = Now.Second
            End While
            MilliSeconds_offset = Environment.TickCount Mod 1000
            If MilliSeconds_offset < 0 Then MilliSeconds_offset += 1000

        End If
    End Sub

    ''' <summary>
    ''' Estimates milliseconds within the current second. With offset 300, a tick remainder of 450
    ''' gives 150 and 200 gives 900. An equal remainder gives 0.
    ''' </summary>
    Private Function Milliseconds() As Integer
        Dim new_offset As Integer
        new_offset = Environment.TickCount Mod 1000
        If new_offset < 0 Then new_offset += 1000
        If new_offset >= MilliSeconds_offset Then
            Milliseconds = new_offset - MilliSeconds_offset
        Else
            Milliseconds = 1000 + new_offset - MilliSeconds_offset
        End If
        If Milliseconds < 0 Then Milliseconds = 0
        If Milliseconds > 999 Then Milliseconds = 999
    End Function
    ''' <summary>
    ''' Prefix for trace text in the form {t=HH:mm:ss,fff} followed by a space. On Windows CE the
    ''' milliseconds come from the tick-based estimate in Milliseconds.
    ''' </summary>
    Private Function TimeStamp() As String


        If System.Environment.OSVersion.Platform = PlatformID.WinCE Then

            TimeStamp = _
                "{t=" & Format(DateTime.Now.Hour, "00") & _
                ":" & Format(DateTime.Now.Minute, "00") & _
                ":" & Format(DateTime.Now.Second, "00") & _
                "," & Format(Milliseconds(), "000") & "} "
        Else
            TimeStamp = "{t=" & System.DateTime.Now.ToString("HH:mm:ss,fff") & "} "
        End If

    End Function

    ''' <summary>
    ''' Combines the current date and time parts into one Long by weighting each part. Years after
    ''' 2000 have 2000 subtracted first. If anything throws, 0 is returned.
    ''' </summary>
    Private Function GetSeconds() As Long
        Dim lJahr As Long
        Dim lTag As Long
        Dim lMonat As Long
        Dim lStunde As Long
        Dim lMinute As Long
        Dim lSekunde As Long

        Dim lGesamt As Long

        Try
            lJahr = System.DateTime.Now.Year
            lTag = System.DateTime.Now.Day
            lMonat = System.DateTime.Now.Month
            lStunde = System.DateTime.Now.Hour
            lMinute = System.DateTime.Now.Minute
            lSekunde = System.DateTime.Now.Second
            lGesamt = 0

            If lJahr > 2000 Then lJahr = lJahr - 2000
            lGesamt = lJahr * 980294400
            lGesamt = lGesamt + (lMonat * 2678400)
            lGesamt = lGesamt + (lTag * 86400)
            lGesamt = lGesamt + (lStunde * 3600)
            lGesamt = lGesamt + (lMinute * 60)
            lGesamt = lGesamt + lSekunde
            GetSeconds = lGesamt
        Catch ex As Exception
            Dim sAusgabe As String

            sAusgabe = ex.ToString
            sAusgabe = sAusgabe

        End Try

    End Function
End Class
