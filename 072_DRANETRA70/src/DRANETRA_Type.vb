' Drives TCP client connections for a host that hands in numbered jobs as Int16 arrays, and
' answers through the HostCallBack object. DRANETRA_INIT prepares the channel once. Each
' DRANETRA_Auftrag copies the job into gAuftrag and MyArray and runs GoForGold synchronously.
' GoForGold moves the station's SK slot from Status 0 (create TcpClient) to 1 (connect) to 2
' (connected), reads waiting bytes with HoleDaten, and then serves the job by Auftragstyp and
' GlobalName. Received bytes pile up in ByteBuffer until a type 3 "receive" or "receivelength" job
' clears them through LeereBuffer, and the BinNochDran and IsRunning flags make a call that
' arrives while another is running return at once.
Imports Schnittstellen
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text

''' <summary>
''' Every report to the host goes through HostCallBack, so it must be set before DRANETRA_INIT or
''' DRANETRA_Auftrag is called.
''' </summary>
Public Class DRANETRA_Type
    Implements iDRANETRA_Type
    ''' <summary>
    ''' Backing field for HostCallBack; every DRANETRA_AuftragFertig, DRANETRA_Ereignis and
    ''' DRANETRA_Fehler call in this class goes through it.
    ''' </summary>
    Private m_DRANETRA_Status As iDRANETRA_Status
    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property



    ''' <summary>
    ''' Working copy of the current job (301 Int16 slots). DRANETRA_Auftrag fills it from iVKKDat,
    ''' replies put GR at 13, PV at 14 and Anzahl at 25, and data words start at index 30. It is
    ''' handed back whole in DRANETRA_AuftragFertig, so slots a reply does not write keep what the
    ''' host passed in.
    ''' </summary>
    Dim MyArray(300) As Int16
    ''' <summary>
    ''' Job number of the current call, echoed in every DRANETRA_AuftragFertig so the host can match
    ''' the reply.
    ''' </summary>
    Dim m_AuftragNR As Int16

    Private Const Version As String = "TCP Open V1.4.2"
    Dim m_KanalNR As Int16          'Kanalnummer     
    Dim SollAnzahl As Int32          'Das Datenfeld, welches am I/O-Modul abgefragt wird

    Dim STACKBUFFER As String

    ''' <summary>
    ''' ASCII text of received bytes, appended only in debug mode and emptied by LeereBuffer.
    ''' </summary>
    Dim Buffer As String = String.Empty
    ''' <summary>
    ''' Received bytes accumulated across calls, with ByteBufferlength counting the valid ones.
    ''' HoleDaten appends only while the total stays below 1024, so LeereBuffer needs to zero just
    ''' the first 1024 entries.
    ''' </summary>
    Dim ByteBuffer(2048) As Byte
    Dim ByteBufferlength As Integer
    ''' <summary>
    ''' One connection slot per station, indexed by gAuftrag.Station, so a Station outside 0 to 255
    ''' makes the indexing throw.
    ''' </summary>
    Dim SK(255) As Socket_struct
    ''' <summary>
    ''' Holds the stream last taken from a TcpClient; HoleDaten and SendTCPBytes reassign it before
    ''' each use.
    ''' </summary>
    Dim stream As Net.Sockets.NetworkStream
    Dim z1 As Integer       'Für for Schleife
    Dim Ergebnis As String
    ''' <summary>
    ''' Connection status reported to the host. Bit 0 is set after a connect or a send, and every
    ''' detected drop resets it to 0. It is a single field shared by all stations, and a type 3
    ''' "status" job overwrites it with MyArray(30).
    ''' </summary>
    Dim m_Status As Int16  'Status Auftrag

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim ModusEvent As Boolean
    ''' <summary>
    ''' Time of the last received data or of the last send/sendlength job; GoForGold closes the
    ''' socket when this gets too old.
    ''' </summary>
    Dim Letzte_Empfang_Zeit As DateTime
    ''' <summary>
    ''' Current job, overwritten by each DRANETRA_Auftrag call; every SK access in GoForGold goes
    ''' through its Station.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure
    ''' <summary>
    ''' One host job, filled from fixed iVKKDat indices in DRANETRA_Auftrag.
    ''' </summary>
    Structure Auftrag_Structure
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim VarTyp As Int16
        ''' <summary>
        ''' The value 2 arms the receive or receive-length event for the station, so HoleDaten
        ''' pushes data as it arrives.
        ''' </summary>
        Dim AuffrischModus As Int16
        Dim Intervall As Int16
        Dim Datenbereich As Int16
        ''' <summary>
        ''' Index into SK; for stations above 0 it is also added to the last dotted part of
        ''' ServerName to form the address.
        ''' </summary>
        Dim Station As Int16
        Dim VarZeit As Int16
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        ''' <summary>
        ''' GoForGold serves type 2 (answer from the buffer and the connection state) and type 3
        ''' (send, set the send length or status, clear the buffer); other values only run the
        ''' connection steps.
        ''' </summary>
        Dim Auftragstyp As Int16  'Empfang, Senden, ASCII , Binär...
    End Structure

    Dim RefNR As Int16
    ''' <summary>
    ''' Registration of a host target for pushed data: Aktiv = 1 means armed, GR and PV address the
    ''' host variable, and Anzahl caps the words. Wert holds the last reported status for
    ''' EventStatus and the running received byte count for EventReceiveLength.
    ''' </summary>
    Structure EventItem
        Dim Aktiv As Int16
        Dim GR As Int16
        Dim PV As Int16
        Dim Anzahl As Int16
        Dim Time1 As Single
        Dim Buffer As String
        Dim Wert As Integer
    End Structure
    ''' <summary>
    ''' Per-station connection state. Status 0 means no usable socket (rebuild on next call), 1
    ''' means TcpClient created but not connected, and 2 means connected. A Sendlength of 0 means a
    ''' send uses Anzahl * 2 bytes.
    ''' </summary>
    Structure Socket_struct
        Dim SK As TcpClient
        Dim Status As Int16 'Kanal Status
        Dim Adresse As String
        Dim Port As Integer
        Dim EventReceive As EventItem
        Dim EventStatus As EventItem
        Dim EventReceiveLength As EventItem
        Dim Sendlength As Integer 'Sendelänge in Byte
    End Structure

    Dim DebugMode As Boolean
    ''' <summary>
    ''' Timeout factor: GoForGold disconnects after more than Fehlertoleranz * 10 seconds without
    ''' activity, e.g. iVKKInit(4) = 2 gives 3 and so 30 seconds.
    ''' </summary>
    Dim Fehlertoleranz As Int16 'Zeit in Sekunden
    ''' <summary>
    ''' Keeps iVKKInit(19) in full; connections take their port from TopicName instead.
    ''' </summary>
    Dim Port As Integer
    ''' <summary>
    ''' Guards GoForGold against a second entry while one call is still running; each early exit of
    ''' GoForGold clears it again.
    ''' </summary>
    Dim IsRunning As Boolean
    ''' <summary>
    ''' Guards DRANETRA_Auftrag: a job arriving while the previous one is still processing is
    ''' dropped without any DRANETRA_AuftragFertig reply.
    ''' </summary>
    Dim BinNochDran As Boolean

#Region "Public Sub - DRANETRA_TCP_Client -"

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Stores the channel number, reads the debug bit, writes 0 back into the host's iVKKInit(9)
    ''' through the ByRef array, resets both reentrancy flags, and blanks Adresse and Port of all
    ''' 256 slots so HoleDaten skips stations that were never connected. Any exception is reported
    ''' through DRANETRA_Fehler rather than thrown.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_INIT

        Try
            m_KanalNR = KanalNR

            ' iVKKInit(19) serves as both debug flag (bit 0) and port, so an odd value there turns
            ' debug output on; this line never turns it off.
            If iVKKInit(19) And &H1 Then
                DebugMode = True
            End If

            iVKKInit(9) = 0

            ' Starts the timeout clock now; left at its default date, the first GoForGold would
            ' see a huge gap and disconnect at once.
            Letzte_Empfang_Zeit = Date.Now

            IsRunning = False
            BinNochDran = False

            Port = iVKKInit(19)           'Port  mitgeben

            Fehlertoleranz = iVKKInit(4) + 1

            'DRANETRA Status
            iVKKInit(9) = 0

            ' Only address and port are reset; existing TcpClient objects and their Status stay
            ' untouched.
            For z1 As Integer = 0 To 255
                SK(z1).Adresse = ""
                SK(z1).Port = 0
            Next

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " & ex.ToString, 0, MyArray)
        End Try

    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        ' Plain flag check: no queueing, so the host must resend a dropped job.
        If BinNochDran = True Then
            Exit Sub
        End If
        BinNochDran = True

        ' Bit 0 of iVKKDat(29) sets debug output for this job and overrides the setting from
        ' DRANETRA_INIT.
        If (iVKKDat(29) And &H1) <> 0 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ' The job fields come from fixed iVKKDat positions: 1 type, 13 GR, 14 PV, 15 VarTyp, 22
        ' Station, 23 Datenbereich, 24 Offset, 25 Anzahl, 26 AuffrischModus, 27 Intervall.
        m_AuftragNR = AuftragNR

        'Auftrag übernehmen
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.AuffrischModus = iVKKDat(26)
        gAuftrag.Intervall = iVKKDat(27)
        ' The server name is trimmed because it is parsed as an IP address; TopicName is trimmed
        ' later where it becomes the port.
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        ' Copies the whole host array so replies carry the host's own fields back. For a send job,
        ' MyArray(30) onward are the words to transmit. An iVKKDat with more than 301 elements
        ' makes this copy throw.
        For z1 As Int16 = 0 To UBound(iVKKDat)
            MyArray(z1) = iVKKDat(z1)
        Next

        ' Runs the whole job synchronously, including any blocking connect, before the guard flag
        ' is cleared.
        GoForGold()

        BinNochDran = False

    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
        Catch
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Event layout: length 4, GR, PV, Anzahl, then the current m_Status, which Wert then takes
    ''' as well.
    ''' </summary>
    Public Sub SendeStatus()
        ' Besides the event, a DRANETRA_AuftragFertig is sent with a fresh zero array sized like
        ' MyArray, carrying GR, PV, a count of 1 at 25 and the status at 30. Nothing is sent
        ' unless a "status" job has armed EventStatus, and errors are swallowed.
        Try
            If SK(gAuftrag.Station).EventStatus.Aktiv = 1 Then
                Dim idata1(4) As Int16
                idata1(0) = 4           'Länge
                idata1(1) = SK(gAuftrag.Station).EventStatus.GR
                idata1(2) = SK(gAuftrag.Station).EventStatus.PV
                idata1(3) = SK(gAuftrag.Station).EventStatus.Anzahl
                idata1(4) = m_Status   'Status Reserve 1        

                SK(gAuftrag.Station).EventStatus.Wert = m_Status    'Verbindungsstatus

                m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, idata1)

                'Zusätzlich NCM_AuftragFertig senden 
                ReDim idata1(UBound(MyArray))
                idata1(25) = 1     'Anzahl 1 Event
                idata1(13) = SK(gAuftrag.Station).EventStatus.GR
                idata1(14) = SK(gAuftrag.Station).EventStatus.PV
                idata1(30) = m_Status
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, idata1)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the steps in a fixed order on SK(gAuftrag.Station): timeout check, arming the status
    ''' event, drop detection, socket (re)creation, connect, then serving the job. A failed connect
    ''' reports error 10008 and returns, and the next job starts again from a new socket.
    ''' </summary>
    Public Sub GoForGold()
        Static i As Integer
        i += 1
        If i > 32000 Then i = 0

        If IsRunning = True Then Exit Sub
        IsRunning = True
        Dim readBuf() As Byte = New Byte(10240) {}
        Dim ipa As String  'IP-Adresse des Servers

        Dim tcpPort As Int32
        Dim Schritt As Int16
        Try
            'Verbindung schliessen falls Timeout Fehlertoleranz * 10 ist.
            Dim Timeout As Long = DateDiff(DateInterval.Second, Letzte_Empfang_Zeit, Date.Now)
            If Timeout > (Fehlertoleranz * 10) Then
                Letzte_Empfang_Zeit = Date.Now
                If DebugMode = True Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Disconnect socket while timeout receive", 0, MyArray)
                End If

                SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                m_Status = 0  'Status
                Try
                    SK(gAuftrag.Station).SK.Client.Close()
                Catch ex As Exception

                End Try
                Try
                    ' Dropping the client object makes the Status 0 block below create a new
                    ' TcpClient; a missing SK makes the .Client access throw, which is caught.
                    If SK(gAuftrag.Station).SK.Client IsNot Nothing Then
                        SK(gAuftrag.Station).SK = Nothing
                    End If
                Catch ex As Exception

                End Try
                ' Short pause between closing the old socket and the reconnect further down in
                ' this call.
                Thread.Sleep(100)
            End If
        Catch ex As Exception

        End Try

        ' Any job named "status" arms the station's status event once; later jobs keep the first
        ' GR, PV and Anzahl until a type 2 "status" job rewrites them.
        Select Case gAuftrag.GlobalName.ToLower
            Case "status"  '**************
                If SK(gAuftrag.Station).EventStatus.Aktiv = 0 Then
                    SK(gAuftrag.Station).EventStatus.GR = gAuftrag.GR
                    SK(gAuftrag.Station).EventStatus.PV = gAuftrag.PV
                    SK(gAuftrag.Station).EventStatus.Anzahl = gAuftrag.Anzahl
                    SK(gAuftrag.Station).EventStatus.Wert = 0
                    SK(gAuftrag.Station).EventStatus.Aktiv = 1
                End If
        End Select

        ' TcpClient.Client.Connected reflects only the last socket operation, so a silent drop is
        ' seen here only after a read or write has failed.
        If SK(gAuftrag.Station).SK IsNot Nothing Then
            If SK(gAuftrag.Station).Status > 0 Then
                If SK(gAuftrag.Station).SK.Client.Connected = False Then
                    If DebugMode = True Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Disconnected", 0, MyArray)
                    End If
                    SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                    m_Status = 0  'Status
                    Try
                        SK(gAuftrag.Station).SK.Client.Close()
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If

        ' For a connected station the check above has already zeroed Status and m_Status, so this
        ' branch mostly runs when bit 0 of the shared m_Status is still set while this station's
        ' Status is 0; unlike the check above it reports the drop through SendeStatus.
        If SK(gAuftrag.Station).Status = 2 Or (m_Status And 1) > 0 Then
            If SK(gAuftrag.Station).SK IsNot Nothing AndAlso SK(gAuftrag.Station).SK.Client.Connected = False Then
                SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                m_Status = 0  'Status
                Try
                    SK(gAuftrag.Station).SK.Client.Close()
                Catch ex As Exception

                End Try

                SendeStatus()
            End If
        End If

        ' Status 0: close any old client and create a new one. NoDelay turns off Nagle's algorithm
        ' so short writes go out at once.
        If SK(gAuftrag.Station).Status = 0 Then
            Try
                If SK(gAuftrag.Station).SK IsNot Nothing Then
                    Try
                        SK(gAuftrag.Station).SK.Close()
                    Catch ex As Exception

                    End Try

                End If
                If SK(gAuftrag.Station).SK Is Nothing = False Then
                    SK(gAuftrag.Station).SK = Nothing
                End If
                SK(gAuftrag.Station).SK = New TcpClient
                SK(gAuftrag.Station).Status = 1                'Socket erstellt
                SK(gAuftrag.Station).SK.NoDelay = True
            Catch ex As Exception
                ' On failure the job is abandoned with IsRunning cleared so the next call can
                ' retry, and SendeStatus reports the unchanged m_Status.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error create socket..", 0, MyArray)
                IsRunning = False
                Ergebnis = ""
                SendeStatus()
                Exit Sub
            End Try
        End If

        Schritt = 2
        'Verbindung aufbauen, falls status =1
        If SK(gAuftrag.Station).Status = 1 Then
            Schritt = 3
            'IP-Adresse organisieren
            If gAuftrag.Station = 0 Then
                ipa = gAuftrag.ServerName
                SK(gAuftrag.Station).Adresse = ipa
            Else
                Dim Pos As Int16
                Dim s1, s2 As String
                Dim w As Int16
                Pos = InStr(1, gAuftrag.ServerName, ".")
                If Pos > 0 Then
                    Pos = InStr(Pos + 1, gAuftrag.ServerName, ".")
                    If Pos > 0 Then
                        Pos = InStr(Pos + 1, gAuftrag.ServerName, ".")
                        If Pos > 0 Then
                            s1 = Left(gAuftrag.ServerName, Pos)
                            s2 = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - Pos)
                            w = CInt(s2)
                            ipa = s1 & (w + gAuftrag.Station)
                        End If
                    End If
                End If
                SK(gAuftrag.Station).Adresse = ipa
            End If

            Schritt = 4
            'Port aus Topic
            If Trim(gAuftrag.TopicName) = "" Or (Val(Trim(gAuftrag.TopicName)) = 0) Then
                tcpPort = 1000
            Else
                tcpPort = CType(gAuftrag.TopicName, Int32)
            End If
            SK(gAuftrag.Station).Port = tcpPort

            Schritt = 5
            'Verbindung aufbauen
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connecting to " & ipa, 0, MyArray)
            Try
                ' Connect blocks the host's call until it succeeds or fails.
                SK(gAuftrag.Station).SK.Connect(IPAddress.Parse(ipa), tcpPort)
                SK(gAuftrag.Station).Status = 2                'Socket verbunden
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & ipa, 0, MyArray)
                SK(gAuftrag.Station).SK.LingerState.Enabled = False
                ' Bit 0 of m_Status tells the host the link is up; SendeStatus passes it on if the
                ' status event is armed.
                m_Status = m_Status Or 1  'Status

                If m_Status = 0 Then m_Status = 1

                SendeStatus()
            Catch ex As Exception
                SK(gAuftrag.Station).Status = 0 'geht nicht
                IsRunning = False
                Ergebnis = ""
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & ipa & " " & ex.ToString, 10008, MyArray)
                m_Status = 0  'Status
                SendeStatus()
                Exit Sub
            End Try

        End If  'nur Aufbauen falls Nr 1 erreicht wurde


        ' Schritt records how far the call got, so the catch below reports 10000 + Schritt, e.g.
        ' 10006 for a failure while serving the job.
        Schritt = 6
        Try
            'Socket ist verbunden Nr 2
            If SK(gAuftrag.Station).Status = 2 Then

                Try
                    ' Reads whatever is waiting before the job is served, so type 2 answers see
                    ' the newest bytes.
                    HoleDaten(gAuftrag.Station)
                Catch ex As Exception            'Fehler im Timeout toleriern

                End Try

                Select Case gAuftrag.Auftragstyp
                    Case 2 'Recive, Recivelength, Status
                        Select Case gAuftrag.GlobalName.ToLower
                            Case "receive"
                                ' Arms receive pushes: from now on HoleDaten sends each arrival as
                                ' an event instead of waiting for a receive job.
                                If gAuftrag.AuffrischModus = 2 Then
                                    SK(gAuftrag.Station).EventReceive.GR = gAuftrag.GR
                                    SK(gAuftrag.Station).EventReceive.PV = gAuftrag.PV
                                    SK(gAuftrag.Station).EventReceive.Anzahl = gAuftrag.Anzahl
                                    SK(gAuftrag.Station).EventReceive.Buffer = ""
                                    SK(gAuftrag.Station).EventReceive.Aktiv = 1
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                Dim GerAongerade As Boolean = True
                                Dim B1, B2 As Byte
                                Dim Char1 As Int32  'Datenarray Länge
                                Dim I16Wert As Int16

                                ' Decodes the buffer into big-endian words at MyArray(30). With 5
                                ' bytes and Anzahl 10 the length is odd, so Char1 = 2 + 1 = 3 and
                                ' the last word is byte 4 as high byte with 0 as low byte. More
                                ' than Anzahl * 2 bytes are cut down to exactly that even length,
                                ' and ByteBufferlength itself keeps the cut value. A single byte
                                ' becomes that byte high with 32 low.
                                If ByteBufferlength Mod 2 > 0 Then
                                    GerAongerade = False
                                End If

                                If ByteBufferlength > 0 Then
                                    If ByteBufferlength > (gAuftrag.Anzahl * 2) Then
                                        ByteBufferlength = gAuftrag.Anzahl * 2
                                        GerAongerade = True
                                    End If

                                    'Wieviele Bytes haben wir empfangen?
                                    Char1 = ByteBufferlength \ 2

                                    If GerAongerade = False Then
                                        Char1 += 1
                                    End If

                                    If ByteBufferlength = 1 Then
                                        'aufzeichnen
                                        I16Wert = B2I(ByteBuffer(0), 32)
                                        MyArray(30) = I16Wert
                                    Else
                                        Dim lastbyte As Byte = 0
                                        For z1 As Integer = 0 To Char1 - 1
                                            B1 = ByteBuffer(z1 * 2)
                                            B2 = ByteBuffer(z1 * 2 + 1)
                                            If (z1 = (Char1 - 1)) And (GerAongerade = False) Then B2 = lastbyte
                                            I16Wert = B2I(B1, B2)
                                            MyArray(30 + z1) = I16Wert
                                        Next
                                    End If
                                End If

                                'Verbindung offen halten vorläufig
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            ' Rechecks the link, re-arms the status event with this job's GR, PV
                            ' and Anzahl and resets its Wert, then returns m_Status in
                            ' MyArray(30).
                            Case "status"
                                If SK(gAuftrag.Station).SK IsNot Nothing Then
                                    If SK(gAuftrag.Station).Status > 0 Then
                                        If SK(gAuftrag.Station).SK.Client.Connected = False Then
                                            If DebugMode = True Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Disconnected", 0, MyArray)
                                            End If
                                            SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                                            m_Status = 0  'Status
                                            Try
                                                SK(gAuftrag.Station).SK.Client.Close()
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Else
                                        SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                                        m_Status = 0  'Status
                                    End If
                                Else
                                    SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                                    m_Status = 0  'Status
                                End If
                                SK(gAuftrag.Station).EventStatus.GR = gAuftrag.GR
                                SK(gAuftrag.Station).EventStatus.PV = gAuftrag.PV
                                SK(gAuftrag.Station).EventStatus.Anzahl = gAuftrag.Anzahl
                                SK(gAuftrag.Station).EventStatus.Wert = 0
                                SK(gAuftrag.Station).EventStatus.Aktiv = 1

                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                MyArray(30) = m_Status
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            Case "receivelength"

                                ' Returns ByteBufferlength, the bytes buffered now, not the
                                ' running count kept in EventReceiveLength.Wert.
                                If gAuftrag.AuffrischModus = 2 Then
                                    SK(gAuftrag.Station).EventReceiveLength.GR = gAuftrag.GR
                                    SK(gAuftrag.Station).EventReceiveLength.PV = gAuftrag.PV
                                    SK(gAuftrag.Station).EventReceiveLength.Anzahl = gAuftrag.Anzahl
                                    SK(gAuftrag.Station).EventReceiveLength.Aktiv = 1
                                End If

                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                MyArray(30) = ByteBufferlength
                                IsRunning = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                        End Select
                    Case 3  'Send
                        Select Case gAuftrag.GlobalName.ToLower
                            Case "sendlength"
                                ' Stores the host's byte count from MyArray(30) for later sends;
                                ' it also refreshes the timeout clock. There is no Exit Sub, so
                                ' the call ends through the shared code after the Select.
                                Letzte_Empfang_Zeit = Date.Now 'Empfangszeit ist eigentlich Sendezeit
                                If DebugMode = True Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Sendlength=" & MyArray(30).ToString, 0, MyArray)
                                End If
                                SK(gAuftrag.Station).Sendlength = MyArray(30)
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                            ' Each word from MyArray(30) is sent high byte first: BitConverter
                            ' gives low byte first on little-endian hosts, so the two are swapped,
                            ' e.g. 0x1234 goes out as 0x12, 0x34.
                            Case "send"
                                Letzte_Empfang_Zeit = Date.Now 'Empfangszeit ist eigentlich Sendezeit
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                Dim Stack As String = ""
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "sending...", 0, MyArray)
                                Dim myByteArray(gAuftrag.Anzahl * 2) As Byte
                                For z1 As Integer = 0 To gAuftrag.Anzahl - 1
                                    Dim w As Int16
                                    Dim Hi, Low As Byte
                                    Dim iWert() As Byte
                                    w = MyArray(30 + z1)
                                    iWert = BitConverter.GetBytes(w)
                                    Low = iWert(0)
                                    Hi = iWert(1)
                                    iWert(1) = Low
                                    iWert(0) = Hi
                                    If DebugMode = True Then
                                        Stack = Stack & Chr(Hi) & Chr(Low)
                                    End If
                                    iWert.CopyTo(myByteArray, z1 * 2)
                                Next
                                If DebugMode = True Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "->" & Stack, 0, MyArray)
                                End If
                                ' ReDim Preserve sets the exact length. With Anzahl 3 (6 bytes), a
                                ' Sendlength of 5 drops the last byte and a Sendlength of 8
                                ' appends two zero bytes; Anzahl 0 and no Sendlength sends an
                                ' empty array.
                                If SK(gAuftrag.Station).Sendlength > 0 Then
                                    ReDim Preserve myByteArray(0 To SK(gAuftrag.Station).Sendlength - 1)
                                Else
                                    ReDim Preserve myByteArray(0 To (gAuftrag.Anzahl * 2) - 1)
                                End If
                                ' A write failure is rethrown by SendTCPBytes and lands in the
                                ' outer catch, which reports 10006 and forces a reconnect; no
                                ' DRANETRA_AuftragFertig is sent then.
                                SendTCPBytes(gAuftrag.Station, myByteArray)
                                IsRunning = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                m_Status = m_Status Or 1  'Status
                                If m_Status = 0 Then m_Status = 1
                                Exit Sub   'Timeout macht letztendlich Reconnect...
                            ' The host writes the wanted status into MyArray(30): 1 keeps the
                            ' connection, and any other value closes the socket and zeroes
                            ' m_Status, so the next job reconnects.
                            Case "status"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_Status = MyArray(30)
                                IsRunning = False
                                Select Case m_Status
                                    Case 1
                                        Exit Select
                                    Case Else
                                        If SK(gAuftrag.Station).Status > 0 Then
                                            If DebugMode = True Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Disconnect socket", 0, MyArray)
                                            End If
                                            SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                                            m_Status = 0  'Status
                                        Else
                                            SK(gAuftrag.Station).Status = 0                'Socket nicht mehr verfügbar
                                            m_Status = 0  'Status
                                        End If
                                        'verbindung schliessen
                                        Try
                                            SK(gAuftrag.Station).SK.Client.Close()
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If SK(gAuftrag.Station).SK.Client IsNot Nothing Then
                                                SK(gAuftrag.Station).SK = Nothing
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        ' Pause after closing, before the status event and the
                                        ' reply.
                                        Thread.Sleep(100)
                                End Select

                                ' The status event fires only when the state changed. idata1(4)
                                ' carries the new value.
                                If SK(gAuftrag.Station).EventStatus.Aktiv = 1 Then
                                    If SK(gAuftrag.Station).EventStatus.Wert <> m_Status Then
                                        Dim idata1(4) As Int16
                                        idata1(0) = 4           'Länge
                                        idata1(1) = SK(gAuftrag.Station).EventStatus.GR
                                        idata1(2) = SK(gAuftrag.Station).EventStatus.PV
                                        idata1(3) = SK(gAuftrag.Station).EventStatus.Anzahl
                                        idata1(4) = m_Status   'Status Reserve 1        

                                        SK(gAuftrag.Station).EventStatus.Wert = m_Status    'Verbindungsstatus

                                        m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, idata1)
                                    End If
                                End If

                                IsRunning = False
                                'Auftrag fertig
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub   'Timeout macht letztendlich Reconnect...
                            ' The reply goes out first and the buffer is cleared afterwards.
                            ' LeereBuffer also pushes a zero-filled receive event when one is
                            ' armed, which clears the host's variables.
                            Case "receive"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                'Auftrag fertig
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                LeereBuffer(gAuftrag.Station)
                                IsRunning = False
                            Case "receivelength"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                'Auftrag fertig
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                LeereBuffer(gAuftrag.Station)
                                IsRunning = False

                        End Select
                End Select

                ' Set once by a job with Datenbereich 256 on a connected socket; nothing shown
                ' here resets it.
                If ModusEvent = False Then
                    If gAuftrag.Datenbereich = 256 Then ModusEvent = True
                End If
            End If
        Catch ex As Exception
            ' Any exception while serving the job marks the station Status 0 so the next call
            ' rebuilds the socket; the host gets only the DRANETRA_Fehler with code 10000 +
            ' Schritt and no DRANETRA_AuftragFertig.
            Ergebnis = ex.Message
            IsRunning = False
            Ergebnis = ""
            SK(gAuftrag.Station).Status = 0 'geht nicht + neu aufbauen
            m_Status = 0  'Status
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.Message, 10000 + Schritt, MyArray)
            Exit Sub
        End Try

        IsRunning = False
        Ergebnis = ""
        'Empfangs-Auftrag baut bei Timeout verbindung wieder auf...
    End Sub

    ''' <summary>
    ''' Writes all bytes to the station's network stream. On failure it marks gAuftrag.Station
    ''' unusable, which equals Station when called from GoForGold, and rethrows so the caller
    ''' reports it.
    ''' </summary>
    Sub SendTCPBytes(ByVal Station As Integer, ByVal Bytes() As Byte)
        Try
            stream = SK(Station).SK.GetStream
            stream.Write(Bytes, 0, Bytes.Length)
        Catch ex As Exception
            SK(gAuftrag.Station).Status = 0 'geht nicht 
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Builds a big-endian word: Byte1 is the high byte and Byte2 the low byte on little-endian
    ''' hosts, e.g. B2I(0x12, 0x34) = 4660 and B2I(0xFF, 0xFF) = -1. Only the first two of the three
    ''' array entries are read.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim bits(2) As Byte
        Dim bWert1 As Int16
        bits(0) = Byte2
        bits(1) = Byte1
        bWert1 = BitConverter.ToInt16(bits, 0)
        Return bWert1
    End Function

    ''' <summary>
    ''' Splits a word in BitConverter order, so bWert1 is the low byte on little-endian hosts, the
    ''' opposite order from the send path.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim dbWert() As Byte = New Byte(2) {}
        dbWert = BitConverter.GetBytes(iWert)
        bWert1 = dbWert(0)
        bWert2 = dbWert(1)
    End Sub
    ''' <summary>
    ''' Splits a 32-bit value into two words, low half first on little-endian hosts: 0x00010002
    ''' gives w1 = 2 and w2 = 1.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Int16, ByRef w2 As Int16) 'Wert aufteilen
        Try
            Dim bWert() As Byte = New Byte(3) {}
            bWert = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(bWert, 0)
            w2 = BitConverter.ToInt16(bWert, 2)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Empties the receive buffer and the running byte count. If the receive event is armed, it
    ''' pushes Anzahl zero words, plus a zero length block when the length event is armed, so the
    ''' host's variables read empty too. idata(0) holds the index just past the last entry written,
    ''' e.g. Anzahl 3 gives 7, and 11 with the length block added.
    ''' </summary>
    Private Sub LeereBuffer(ByVal Station As Int32)
        Buffer = ""
        ByteBufferlength = 0
        SK(Station).EventReceiveLength.Wert = 0
        For z1 As Integer = 0 To 1023
            ByteBuffer(z1) = 0
        Next

        If SK(Station).EventReceive.Aktiv = 1 Then
            SK(Station).EventReceive.Buffer = ""
            Dim anzahl As Int32 = SK(Station).EventReceive.Anzahl
            Dim idata(3 + anzahl) As Int16
            idata(0) = anzahl + 4
            idata(1) = SK(Station).EventReceive.GR
            idata(2) = SK(Station).EventReceive.PV
            idata(3) = anzahl
            For z1 As Integer = 0 To anzahl - 1
                idata(4 + z1) = 0
            Next

            'Sende-Länge mitrechnen
            If SK(Station).EventReceiveLength.Aktiv = 1 Then
                Dim i As Int32 = idata(0)
                ReDim Preserve idata(i + 4)
                idata(i) = SK(Station).EventReceiveLength.GR
                idata(i + 1) = SK(Station).EventReceiveLength.PV
                idata(i + 2) = SK(Station).EventReceiveLength.Anzahl
                idata(i + 3) = 0
                idata(0) = i + 4
            End If

            m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, idata)
        End If

    End Sub
    ''' <summary>
    ''' Turns each character into its Asc code, one byte per character; an empty string gives an
    ''' empty array.
    ''' </summary>
    Private Function String2Array(ByVal Instring As String) As Byte()
        Dim InByteBuffer(Instring.Length - 1) As Byte
        For n As Integer = 1 To Instring.Length
            InByteBuffer(n - 1) = Asc(Mid(Instring, n, 1))
        Next
        Return InByteBuffer
    End Function
    ''' <summary>
    ''' Non-blocking read: it reads only when DataAvailable is true, at most 2049 bytes per call.
    ''' New bytes go into ByteBuffer and refresh the timeout clock. If the receive event is armed,
    ''' the whole accumulated buffer is pushed to the host, not just the new chunk. Errors are
    ''' reported and force a reconnect.
    ''' </summary>
    Public Sub HoleDaten(ByVal Station As Int32)

        ' Stations never set up keep the Port 0 and empty Adresse from DRANETRA_INIT and are skipped.
        If SK(Station).Port = 0 Then Exit Sub
        If SK(Station).Adresse.Length < 1 Then Exit Sub

        Dim myReadBuffer(2048) As Byte
        Dim n As Integer
        Try
            myReadBuffer = New Byte(2048) {}

            ' GetStream throws when the client is not connected; the catch below reports that and
            ' sets Status 0.
            stream = SK(Station).SK.GetStream

            If stream.DataAvailable Then
                n = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
            Else
                Exit Sub
            End If

            ' Read returns 0 when the peer has closed its side, so nothing is stored.
            If n = 0 Then Exit Sub

            Letzte_Empfang_Zeit = Date.Now
            Dim idata(1) As Int16
            idata(0) = -1
            idata(1) = n

            If myReadBuffer.Length > 0 Then
                If DebugMode = True Then
                    Buffer += Encoding.ASCII.GetString(myReadBuffer, 0, n)
                End If

                ' A chunk is appended only if the total stays below 1024 bytes; otherwise the
                ' whole chunk is dropped after already being read from the stream. For example,
                ' 1000 buffered plus 30 new bytes is dropped.
                If ByteBufferlength < (1024 - n) Then
                    Array.Copy(myReadBuffer, 0, ByteBuffer, ByteBufferlength, n)
                    ByteBufferlength += n
                    If DebugMode = True Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "bytebufferlength=" & ByteBufferlength.ToString, 0, MyArray)
                        Dim Stack As String
                        For z2 As Integer = 0 To ByteBufferlength
                            Stack = Stack & Chr(ByteBuffer(z2))
                        Next
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "inhalt=" & Stack, 0, MyArray)
                    End If
                End If
            End If

            'Wir haben hier eine Anzahl Bytes empfangen, die wir jetzt in die Empfangsvariable eintragen.
            If ByteBufferlength > 0 Then
                ' Decodes like the type 2 receive job but pads an odd last byte with 32. For
                ' example, 3 bytes with Anzahl 5 give Char1 = 2, words B2I(b0, b1) and B2I(b2,
                ' 32), and a header of 6, GR, PV, 2.
                If SK(Station).EventReceive.Aktiv = 1 Then
                    Dim cAnzahl As Int32 = SK(Station).EventReceive.Anzahl
                    'aufzeichnen
                    Dim Char1 As Int32 = ByteBufferlength \ 2   'Anzahl empfangene Bytes geteilt durch 2
                    Dim GerAongerade As Boolean = False
                    Dim lastbyte As Byte = 32 'Leerzeichen

                    If ByteBufferlength Mod 2 > 0 Then
                        GerAongerade = False
                        Char1 += 1
                    Else
                        GerAongerade = True
                    End If

                    If Char1 > cAnzahl Then Char1 = cAnzahl

                    'Array dimensionieren 
                    Dim data() As Int16

                    ReDim data(3 + Char1)
                    data(0) = Char1 + 4
                    data(1) = SK(Station).EventReceive.GR
                    data(2) = SK(Station).EventReceive.PV
                    data(3) = Char1

                    ' Running total of bytes since the last LeereBuffer. It is capped at 32767
                    ' when placed in the event, so 40000 is reported as 32767.
                    SK(Station).EventReceiveLength.Wert += n

                    For z1 As Integer = 0 To Char1 - 1
                        Dim B1, B2 As Byte
                        Dim I16Wert As Int16
                        B1 = ByteBuffer(z1 * 2)
                        B2 = ByteBuffer(z1 * 2 + 1)
                        If (z1 = (Char1 - 1)) And (GerAongerade = False) Then B2 = lastbyte

                        I16Wert = B2I(B1, B2)

                        data(4 + z1) = I16Wert
                    Next

                    'Sende-Länge mitrechnen
                    If SK(Station).EventReceiveLength.Aktiv = 1 Then
                        Dim i As Int32 = data(0)
                        ReDim Preserve data(i + 4)
                        data(i) = SK(Station).EventReceiveLength.GR
                        data(i + 1) = SK(Station).EventReceiveLength.PV
                        data(i + 2) = SK(Station).EventReceiveLength.Anzahl
                        data(i + 3) = CShort(Math.Min(SK(Station).EventReceiveLength.Wert, CInt(Int16.MaxValue)))

                        data(0) = i + 4
                    End If

                    m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, data)
                End If
            End If
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "err:" & ex.ToString, 0, MyArray)
            ' Marks gAuftrag.Station, not the Station argument; the two match when called from
            ' GoForGold.
            SK(gAuftrag.Station).Status = 0 'geht nicht + neu aufbauen
        End Try
    End Sub

#Region "Public Sub - Auxiliary stuff -"

#End Region

End Class
