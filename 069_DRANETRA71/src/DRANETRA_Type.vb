' Talks to a serial line adapter over a DLE-framed telegram protocol to read and write blocks of
' 16-bit words at one station, for a host reached through iDRANETRA_Type and the HostCallBack
' object. DRANETRA_INIT opens the port at 9600 baud 8O1 and InitHMI probes the adapter, switching
' the local rate and retrying while it stays silent; DRANETRA_Auftrag copies a job into gAuftrag
' and MyArray and runs it through GoForGold. Each exchange sends STX alone and waits in WarteDLE
' for a DLE. It then sends the DLE-doubled telegram with DLE, ETX, an XOR checksum and a closing
' DLE, and reads the reply with WarteNachricht or WarteNachrichtOhneDLE. Received bytes pile up in
' the shared Buffer string through GetBuffer, so every sender clears Buffer first. Results go back
' through DRANETRA_AuftragFertig and failures through DRANETRA_Fehler, and all waits block the
' calling thread.
Imports System.Threading

Imports System.IO.Ports
Imports OpenNETCF.IO.Serial
Imports Schnittstellen

''' <summary>
''' One instance serves one channel (m_KanalNR) and one connected station at a time. The flags
''' BinNochDran and IsRunning make a job call that arrives while another is running return at once,
''' with no callback.
''' </summary>
Public Class DRANETRA_Type
    Implements iDRANETRA_Type

    ''' <summary>
    ''' DRANETRA_INIT sets this False on every platform, so SerialPortW is the port in use. OpenNETCF is
    ''' a field fixed at True, so "UseSerPortDLL = OpenNETCF" only tests this flag.
    ''' </summary>
    Dim UseSerPortDLL As Boolean
    Dim OpenNETCF As Boolean = True

    ''' <summary>
    ''' Host callback used for every result and error report. GoForGold calls it without a null
    ''' check, so HostCallBack must be set before the first DRANETRA_Auftrag; DRANETRA_INIT needs it
    ''' only when the debug bit is set, and a missing callback there ends in error 1007 through its
    ''' Catch.
    ''' </summary>
    Dim m_DRANETRA_Status As iDRANETRA_Status

    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal value As iDRANETRA_Status)
            m_DRANETRA_Status = value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Job array handed back to the host in every callback. Header values sit at indices 0 to 29
    ''' and data words start at index 30, so word i of a read or write lives at 29 + i. Index 1 is
    ''' set to 1 when the station rejects a request, and 13, 14 and 25 are overwritten with GR, PV
    ''' and Anzahl before completion. With 301 slots the data area holds at most 271 words (29 + 271
    ''' = 300).
    ''' </summary>
    Private MyArray(300) As Short
    Dim m_AuftragNR As Short

    ''' <summary>
    ''' One job as filled in by DRANETRA_Auftrag. Auftragstyp 2 reads and 3 writes.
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
        Dim Auftragstyp As Short ' 1=Init 2=Read 3=Write
    End Structure
    Const Version As String = "S7 HMI V1.52 "
    Dim m_KanalNR As Short
    ''' <summary>
    ''' Only one of the two port objects is used, chosen by comparing UseSerPortDLL with OpenNETCF;
    ''' both are created with the instance, and the COM1 name is replaced in DRANETRA_INIT.
    ''' </summary>
    Public WithEvents SerialPort As New Global.OpenNETCF.IO.Serial.Port("COM1")
    Public WithEvents SerialPortW As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Only slot 31 is touched, counting MPI_Lesen calls.
    ''' </summary>
    Dim SK_Status(255) As Short
    Dim z1 As Integer
    Dim Ergebnis As String
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim DebugMode As Boolean
    ''' <summary>
    ''' SPB is the one-byte rate code that SetBaudrate sends, 0 until DRANETRA_INIT matches a speed.
    ''' Fehlertoleranz stretches the wait timeouts and several retry counts: the wait loops allow 2
    ''' or 3 plus this many second ticks, and the disconnect and transfer loops repeat while their
    ''' counter stays within it.
    ''' </summary>
    Dim SPB, Fehlertoleranz As Short
    Dim Baudrate As String
    ''' <summary>
    ''' Target line speed in tens of baud, e.g. 3840 for 38400, the unit SetBaudratePORT takes.
    ''' </summary>
    Dim SpeedBaudrate As Short
    ''' <summary>
    ''' True once GoForGold has moved adapter and port to SpeedBaudrate; while False each job first
    ''' renegotiates the rate.
    ''' </summary>
    Dim Baudratechanged As Boolean
    ''' <summary>
    ''' OwnMpi and HighMpi go into the InitHMI telegram; OldStation holds the connected station, 0
    ''' meaning none.
    ''' </summary>
    Dim OwnMpi, HighMpi, OldStation As Short
    ''' <summary>
    ''' IsRunning guards GoForGold and BinNochDran guards DRANETRA_Auftrag; each must be cleared on
    ''' every exit path, or later jobs are silently dropped.
    ''' </summary>
    Dim IsRunning As Boolean
    Dim BinNochDran As Boolean
    ''' <summary>
    ''' Tick counts for the debug timing reports; TT0 is set at job entry and TT3 at completion.
    ''' </summary>
    Dim TT0, TT1, TT2, TT3 As Long
    ''' <summary>
    ''' Set by MPI_Connect on an accepted reply; DRANETRA_Beenden disconnects only when it is True.
    ''' </summary>
    Dim Verbunden As Boolean = False
    ''' <summary>
    ''' Set True only by InitHMI after an accepted reply; GoForGold clears it after repeated faults
    ''' so the next job reinitialises the adapter.
    ''' </summary>
    Dim vInitHMI As Boolean = False
    Dim LastMPI As Integer
    ''' <summary>
    ''' Framing control characters with codes 16, 2, 3 and 21, compared against received text and
    ''' sent through Seriell_Output.
    ''' </summary>
    Dim DLE As String = Chr(16)
    Dim STX As String = Chr(2)
    Dim ETX As String = Chr(3)
    Dim NAK As String = Chr(21)
    Dim SollAnzahl As Integer
    Dim STACKBUFFER As String
    Const SocketTyp As Integer = 0

    Dim Verbindungshandle As Integer

    ''' <summary>
    ''' Receive accumulator shared by all exchanges. GetBuffer appends to it, callers clear it
    ''' before sending STX so the wait functions see only the new answer, and CheckMessage clears it
    ''' once a frame is accepted or rejected.
    ''' </summary>
    Dim Buffer As String

    ''' <summary>
    ''' Reopens whichever port is active and repeats the adapter probe of DRANETRA_INIT without
    ''' reporting a result; GoForGold calls it after repeated single-block read faults. The first
    ''' InitHMI runs at whatever rate the port currently has.
    ''' </summary>
    Public Sub Init()
        Baudratechanged = False
        OldStation = 0
        IsRunning = False
        BinNochDran = False
        Dim Rueck As Boolean
        If Me.UseSerPortDLL = OpenNETCF Then
            If SerialPort.IsOpen Then
                SerialPort.Close()
            End If

            Call Sleep(10)
            SerialPort.Open()

        Else
            If SerialPortW.IsOpen Then
                SerialPortW.Close()
            End If

            Call Sleep(10)
            SerialPortW.Open()
        End If


        ' Probe order after the current rate is 9600, 57600, 115200, 19200 and 38400 baud, each
        ' set locally through SetBaudratePORT in tens of baud before another InitHMI. The chain
        ' stops at the first success, leaving the port at that rate; 4800 is not tried.
        Rueck = InitHMI(OwnMpi, HighMpi)
        If Not Rueck Then
            SetBaudratePORT(960)
            Rueck = InitHMI(OwnMpi, HighMpi)
            If Not Rueck Then
                SetBaudratePORT(5760)
                Rueck = InitHMI(OwnMpi, HighMpi)
                If Not Rueck Then
                    SetBaudratePORT(11520)
                    Rueck = InitHMI(OwnMpi, HighMpi)
                    If Not Rueck Then
                        SetBaudratePORT(1920)
                        Rueck = InitHMI(OwnMpi, HighMpi)
                        If Not Rueck Then
                            SetBaudratePORT(3840)
                            Rueck = InitHMI(OwnMpi, HighMpi)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Host array layout: 1 COM number, 3 highest address, 4 error tolerance, 5 target speed in
    ''' tens of baud, 7 own address, bit 0 of 19 debug. Index 9 returns the result: 0 ready, 1000
    ''' port number outside 1 to 99, 1007 port not open or any exception, 1008 no adapter answer at
    ''' any tried rate.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT

        Try

            If System.Environment.OSVersion.Platform = PlatformID.WinCE Then
                Me.UseSerPortDLL = OpenNETCF
            Else
                Me.UseSerPortDLL = False
            End If
            Me.UseSerPortDLL = False

            m_KanalNR = KanalNR

            ' The debug flag is only ever set here; DRANETRA_Auftrag overwrites it from each job's
            ' own array.
            If (iVKKInit(19) And 1) <> 0 Then
                DebugMode = True
            End If
            iVKKInit(9) = 0
            Dim Rueck As Boolean

            Baudratechanged = False
            OldStation = 0
            IsRunning = False
            BinNochDran = False

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, MyArray)

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "USE NETCF=" & Me.UseSerPortDLL.ToString, 0, MyArray)

            ' Out-of-range port numbers, e.g. 0 or 100, end here with 1000 before any port is
            ' touched.
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If

            If Me.UseSerPortDLL = OpenNETCF Then
                ' The OpenNETCF path appends a colon, giving names like COM3:, while the
                ' System.IO.Ports path uses COM3.
                SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
                If SerialPort.IsOpen Then
                    SerialPort.Close()
                End If

                SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_9600
                SerialPort.DetailedSettings.AbortOnError = True

            Else
                If SerialPortW.IsOpen Then
                    SerialPortW.Close()
                End If

                SerialPortW.PortName = "COM" & iVKKInit(1).ToString


                SerialPortW.BaudRate = 9600

            End If

            ' The target speed is clamped before it is mapped to SPB: values under 480 become 480
            ' and 1440 becomes 960, since the table has no 14400 code. For example 3840 gives SPB
            ' 4. A value that matches no case, such as 2400, leaves SPB at its previous value, 0
            ' on first use.
            SpeedBaudrate = iVKKInit(5)
            If SpeedBaudrate < 480 Then SpeedBaudrate = 480
            If SpeedBaudrate = 1440 Then SpeedBaudrate = 960
            Select Case SpeedBaudrate
                Case 480
                    SPB = 1
                Case 960
                    SPB = 2
                Case 1920
                    SPB = 3
                Case 3840
                    SPB = 4
                Case 5760
                    SPB = 5
                Case 11520
                    SPB = 6

            End Select

            ' Both paths start at 9600 baud, 8 data bits, odd parity and one stop bit, the rate at
            ' which the first InitHMI probe runs.
            If Me.UseSerPortDLL = OpenNETCF Then
                SerialPort.Settings.Parity = Global.OpenNETCF.IO.Serial.Parity.odd
                SerialPort.Settings.ByteSize = 8
                SerialPort.Settings.StopBits = Global.OpenNETCF.IO.Serial.StopBits.one

                SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_9600

                SerialPort.InputLen = 0
                SerialPort.RThreshold = 1
                SerialPort.SThreshold = 0
                SerialPort.DetailedSettings.RTSControl = Global.OpenNETCF.IO.Serial.RTSControlFlows.enable

                SerialPort.Open()


                If Not SerialPort.IsOpen Then
                    iVKKInit(9) = 1007
                    Exit Sub
                End If
            Else

                SerialPortW.BaudRate = 9600
                SerialPortW.DataBits = 8
                SerialPortW.Parity = System.IO.Ports.Parity.Odd
                SerialPortW.StopBits = System.IO.Ports.StopBits.One
                SerialPortW.Handshake = System.IO.Ports.Handshake.None
                SerialPortW.RtsEnable = False
                SerialPortW.RtsEnable = True
                SerialPortW.DtrEnable = False

                ' Reception on this port is polled: the DataReceived handler for SerialPortW is
                ' empty and GetBuffer is called from the wait loops.
                SerialPortW.ReceivedBytesThreshold = 1
                SerialPortW.Open()
                If Not SerialPortW.IsOpen Then
                    iVKKInit(9) = 1007
                    Exit Sub
                End If

                Try
                    ' Errors while discarding stale bytes are swallowed so setup continues.
                    SerialPortW.DiscardInBuffer()
                    SerialPortW.DiscardOutBuffer()
                Catch ex As Exception
                    Dim ReadString As String = ""
                    ReadString = ex.ToString
                End Try

            End If

            ' HighMpi is capped at 31 and 0 also means 31. Fehlertoleranz is the host value plus
            ' one, with anything above 3 forced to 2: 0 gives 1, 2 gives 3, 5 gives 2.
            OwnMpi = iVKKInit(7)
            HighMpi = iVKKInit(3)
            If HighMpi > 31 Then HighMpi = 31
            If HighMpi = 0 Then HighMpi = 31
            Fehlertoleranz = (iVKKInit(4) + 1S)
            If Fehlertoleranz > 3S Then Fehlertoleranz = 2S

            ' Same probe order as Init, but each success writes 0 to index 9 and only a failure at
            ' all six rates writes 1008.
            Rueck = InitHMI(OwnMpi, HighMpi)
            If Rueck = True Then
                iVKKInit(9) = 0
            Else

                SetBaudratePORT(960)
                Rueck = InitHMI(OwnMpi, HighMpi)
                If Rueck = True Then
                    iVKKInit(9) = 0
                Else
                    SetBaudratePORT(5760)
                    Rueck = InitHMI(OwnMpi, HighMpi)
                    If Rueck Then
                        iVKKInit(9) = 0
                    Else
                        SetBaudratePORT(11520)
                        Rueck = InitHMI(OwnMpi, HighMpi)
                        If Rueck Then
                            iVKKInit(9) = 0
                        Else
                            SetBaudratePORT(1920)
                            Rueck = InitHMI(OwnMpi, HighMpi)
                            If Rueck Then
                                iVKKInit(9) = 0
                            Else
                                SetBaudratePORT(3840)
                                Rueck = InitHMI(OwnMpi, HighMpi)
                                If Rueck = True Then
                                    iVKKInit(9) = 0
                                Else
                                    iVKKInit(9) = 1008
                                End If
                            End If
                        End If
                    End If
                End If

            End If
        Catch
            ' Any exception, including a missing callback in debug mode, reports 1007.
            iVKKInit(9) = 1007
        End Try

    End Sub

    ''' <summary>
    ''' Job array layout: 1 job type, 13 GR, 14 PV, 15 VarTyp, 22 station, 23 data area, 24 offset,
    ''' 25 word count, bit 0 of 29 debug. iVKKDat itself is never written back; results reach the
    ''' host only through MyArray in the callbacks. A call made while the previous one is still
    ''' running returns immediately and produces no callback.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, _
                           ByVal sServerName As String, _
                               ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        If BinNochDran Then Exit Sub
        BinNochDran = True

        If (iVKKDat(29) And 1) <> 0 Then
            DebugMode = True
        Else
            DebugMode = False
        End If
        m_AuftragNR = AuftragNR
        'Daten in Auftragstabelle einschreiben
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        ' Reads copy only the 30 header values, the data area being filled by the read; writes
        ' copy the whole array so the words from index 30 on are sent, which needs a host array of
        ' at most 301 elements since MyArray ends at 300. Any other job type copies nothing and
        ' MyArray keeps the previous job's contents.
        Select Case gAuftrag.Auftragstyp
            Case 2
                For i As Short = 0 To 29
                    MyArray(i) = iVKKDat(i)
                Next
            Case 3
                For i As Short = 0 To UBound(iVKKDat)
                    MyArray(i) = iVKKDat(i)
                Next
        End Select
        '----------------------------------------------------------
        'Auftragsanfang für Zeitmessungen dokumentieren

        TT0 = Environment.TickCount

        ' GoForGold does all the work synchronously; BinNochDran is cleared only after it returns.
        GoForGold()
        BinNochDran = False
    End Sub
    ''' <summary>
    ''' Disconnects only when a connection was made; Fehlertoleranz 0 limits MPI_DeConnect and
    ''' SetBaudrate9600 to one STX attempt each, so shutdown does not wait through retries. The
    ''' active port is then closed, all errors are swallowed and iVKKInit is not used.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden

        Try
            If Verbunden Then
                Fehlertoleranz = 0
                Call MPI_DeConnect()
                Call SetBaudrate9600()
            End If

            If Me.UseSerPortDLL = OpenNETCF Then
                SerialPort.Close()
            Else
                SerialPortW.Close()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs the job in gAuftrag. It negotiates the line speed, reinitialises the adapter when
    ''' needed, connects the station, then reads or writes. Completion goes to DRANETRA_AuftragFertig,
    ''' failures to DRANETRA_Fehler. The Static counters persist across jobs. The third consecutive
    ''' fault, or code 64, clears vInitHMI so the next job reinitialises the adapter.
    ''' </summary>
    Sub GoForGold()
        Static Aufrufzaehler As Integer
        Static FehlerBlockLesen As Integer
        Static FehlerLesen As Integer
        Static FehlerSchreiben As Integer
        ' Aufrufzaehler wraps to 0 after 32000 and is counted even for calls that return at the
        ' IsRunning check.
        Aufrufzaehler += 1
        If Aufrufzaehler > 32000 Then Aufrufzaehler = 0
        Dim tStr As String
        TT1 = Environment.TickCount
        ' A nested call returns here without any callback.
        If IsRunning Then Exit Sub
        IsRunning = True

        Dim wert() As Byte = New Byte(10240) {}

        ' Handle 1 is sent as the connection handle byte in every read and write telegram.
        Dim Handle As Short = 1S
        Dim Myxxx As Integer

        'Verbindung überprüfen

        If Not Baudratechanged Then
            ' SetBaudrate asks the adapter, at the current port rate, to switch to code SPB. A -1
            ' means it answered, so the local port follows, e.g. SpeedBaudrate 1920 sets 19200
            ' baud, and Baudratechanged stops further attempts. Without an answer the adapter is
            ' asked for 9600 again and the next job retries the switch.
            Myxxx = SetBaudrate()
            If Myxxx = -1 Then
                SetBaudratePORT(SpeedBaudrate)
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Baudrate ->" & SpeedBaudrate.ToString, 0, MyArray)
                Baudratechanged = True
            Else
                'Wieder retour auf 9600 Baud...
                SetBaudrate9600()
            End If
        End If

        ' InitHMI's return value is ignored; vInitHMI, which it sets itself, is checked instead.
        ' This failure is reported as 10008 even outside debug mode.
        If Not vInitHMI Then
            InitHMI(OwnMpi, HighMpi)

            If Not vInitHMI Then
                IsRunning = False
                Ergebnis = ""
                tStr = "Cannot init HMI Adapter"
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, 10008, MyArray)
                Exit Sub
            End If
        End If


        ' OldStation 0 means no connection, and only one station is served. A job for another
        ' station disconnects and fails with 10110, clearing OldStation and Baudratechanged. That error is
        ' reported only in debug mode.
        If OldStation = 0 Then
            If MPI_Connect(gAuftrag.Station) Then
                ' A station number of 0 is never kept in OldStation, so such jobs connect anew
                ' each time.
                OldStation = gAuftrag.Station
            Else
                tStr = "Cannot connect to station"
                Myxxx = 10110
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, Myxxx, MyArray)
                IsRunning = False
                Ergebnis = ""
                Exit Sub
            End If

        ElseIf OldStation <> gAuftrag.Station Then
            'Überprüfen ob gewechselt werden muss
            MPI_DeConnect()
            OldStation = 0
            Baudratechanged = False
            tStr = "Cannot connect to station"
            Myxxx = 10110
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, Myxxx, MyArray)
            IsRunning = False
            Ergebnis = ""
            Exit Sub
        End If


        Dim AnzGanz, AnzResdt As Short
        Dim tBuff() As Short

        Try

            ' Jobs above 100 words are split into 100-word chunks plus a remainder. Offsets count
            ' bytes, two per word, so Anzahl 250 at offset 0 gives AnzGanz 2 and AnzResdt 50, read
            ' at byte offsets 0, 200 and 400. tMaxSize is an Object holding a Short, so this
            ' arithmetic is late bound.
            Dim tMaxSize As Object = 100S
            'Size messen/setzen
            If gAuftrag.Anzahl > tMaxSize Then
                AnzGanz = gAuftrag.Anzahl \ tMaxSize
                AnzResdt = CShort(gAuftrag.Anzahl - AnzGanz * tMaxSize)
                'Immer komplett lesen....
                '       M1 M50 M100 MOD50 ANZ
                If gAuftrag.Auftragstyp = 2 Then
                    ' MPI_Lesen stores chunk word j at tBuff(29 + j), so 301 slots hold a full
                    ' 100-word chunk.
                    ReDim tBuff(300)
                    For p2 = 1S To AnzGanz
                        ' MPI_Lesen returns -1 after copying data, a station code when the reply
                        ' is rejected and 0 when no reply came, so a nonzero value here covers
                        ' both success and rejection.
                        Myxxx = MPI_Lesen(Handle, gAuftrag.Datenbereich, gAuftrag.Offset + ((p2 - 1S) * tMaxSize * 2S), CShort(tMaxSize), tBuff)
                        If Myxxx <> 0 Then
                            ' A rejection marks MyArray(1), drops the remainder and leaves the
                            ' loop; the host still gets AuftragFertig. FehlerBlockLesen is reset
                            ' only when it triggers a reinit, so rejections add up across jobs
                            ' until the third one, or code 64, clears vInitHMI.
                            If Myxxx <> -1 Then
                                FehlerBlockLesen += 1
                                If FehlerBlockLesen > 2 Or Myxxx = 64 Then
                                    Me.vInitHMI = False
                                    FehlerBlockLesen = 0
                                    Ergebnis = "Restart !!! & rejected from SPS Code="
                                End If
                                MyArray(1) = 1
                                AnzResdt = 0
                                Exit For
                            End If
                            For j As Short = 1S To tMaxSize
                                ' Chunk p2 lands after the previous chunks: for p2 = 2, j = 1 goes
                                ' to MyArray(130).
                                MyArray(29S + j + (p2 - 1S) * tMaxSize) = tBuff(29S + j)
                            Next
                        Else
                            ' A zero return means no reply after all attempts; the job ends with
                            ' 10080 and no completion callback.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, 10080, MyArray)
                            IsRunning = False
                            Exit Sub
                        End If
                    Next
                    'Restliche lesen
                    If AnzResdt > 0 Then
                        ' The remainder starts after AnzGanz full chunks: with 250 words it is 50
                        ' words at byte offset 400, copied to MyArray(230) through MyArray(279).
                        Myxxx = MPI_Lesen(Handle, gAuftrag.Datenbereich, gAuftrag.Offset + ((AnzGanz * tMaxSize) * 2S), AnzResdt, tBuff)
                        If Myxxx <> 0 Then
                            If Myxxx <> -1 Then
                                FehlerBlockLesen += 1
                                If FehlerBlockLesen > 2 Or Myxxx = 64 Then
                                    Me.vInitHMI = False
                                    FehlerBlockLesen = 0
                                    Ergebnis = "Restart !!! & rejected from SPS Code="
                                End If
                                MyArray(1) = 1
                            End If
                            For j = 1S To AnzResdt
                                MyArray(29S + AnzGanz * tMaxSize + j) = tBuff(29S + j)
                            Next
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, 10080, MyArray)
                            IsRunning = False
                            Exit Sub
                        End If
                    End If
                    ' GR, PV and Anzahl are written back into their header slots so the host can
                    ' match the completion to its job.
                    MyArray(25) = gAuftrag.Anzahl
                    'Return the differential
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    IsRunning = False
                    '----------------------------------------------------------
                    'Auftragsende für Zeitmessungen dokumentieren
                    TT3 = Environment.TickCount
                    ' Debug report of the time from TT0 in DRANETRA_Auftrag to TT3 in seconds,
                    ' e.g. 1250 ticks prints 1.25s. Data areas below 30000 are shown as DB numbers
                    ' and 30000 to 30002 with the letters M, E and A; other areas print nothing.
                    If DebugMode Then
                        If MyArray(1) = 1 Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Request DB=" & gAuftrag.Datenbereich.ToString & " Off=" & gAuftrag.Offset.ToString & " rejected from SPS", 0, MyArray)
                        Else
                            Select Case gAuftrag.Datenbereich
                                Case 0 To 29999
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "DB" & gAuftrag.Datenbereich.ToString & "." & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & CStr((TT3 - TT0) / 1000) & "s", 0, MyArray)
                                Case 30000
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "M" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)

                                Case 30001
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "E" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)

                                Case 30002
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "A" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)
                            End Select
                        End If
                    End If
                    Exit Sub
                End If
            Else
                'Anzahl <= tMaxSize  also
                '       M100 M50 M1 MOD50 ANZ
                Select Case gAuftrag.Auftragstyp
                    Case 2

                        TT2 = Environment.TickCount
                        ' Single-block read straight into MyArray, data words landing at index 30
                        ' onward.
                        Myxxx = MPI_Lesen(Handle, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, MyArray)
                        If Myxxx <> 0 Then
                            ' A rejection counts towards FehlerLesen; the third in a row, or code
                            ' 64, reopens the port and reprobes the adapter through Init, clears
                            ' vInitHMI and reports 10815 with the text 815, without AuftragFertig.
                            ' Ergebnis is emptied before the report, so the message carries no
                            ' reason.
                            If Myxxx <> -1 Then
                                FehlerLesen += 1
                                If FehlerLesen > 2 Or Myxxx = 64 Then
                                    Init()
                                    Me.vInitHMI = False
                                    FehlerLesen = 0
                                    Ergebnis = "Restart !!! & rejected from SPS Code="
                                    IsRunning = False
                                    Ergebnis = ""
                                    z1 = 815S
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + z1, MyArray)
                                    Exit Sub
                                End If
                            Else
                                ' A successful read (-1) resets FehlerLesen, so this counter,
                                ' unlike FehlerBlockLesen, counts consecutive rejections.
                                FehlerLesen = 0
                            End If
                            ' Below the restart threshold a rejected read still completes
                            ' normally, flagged only by MyArray(1) = 1.
                            If Myxxx <> -1 Then
                                MyArray(1) = 1
                            End If

                            MyArray(25) = gAuftrag.Anzahl
                            'Return the differential
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            IsRunning = False
                            '----------------------------------------------------------
                            'Auftragsende für Zeitmessungen dokumentieren
                            TT3 = Environment.TickCount

                            If DebugMode Then
                                If MyArray(1) = 1 Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "RequestDB=" & gAuftrag.Datenbereich.ToString & "." & gAuftrag.Offset.ToString & " rejected from SPS Code=" & Myxxx.ToString, 0, MyArray)
                                Else
                                    Select Case gAuftrag.Datenbereich
                                        Case 0 To 29999
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "DB" & gAuftrag.Datenbereich.ToString & ".DW" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)
                                        Case 30000
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "MW" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)

                                        Case 30001
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "EW" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)

                                        Case 30002
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "AW" & gAuftrag.Offset.ToString & " Anz=" & gAuftrag.Anzahl.ToString & " in " & (CStr((TT3 - TT0) / 1000)) & "s", 0, MyArray)
                                    End Select
                                End If
                            End If
                            Exit Sub
                        Else
                            ' No reply: 10080 is reported and the miss counts toward FehlerLesen;
                            ' Myxxx is 0 here, so only the count can trigger Init. The job then
                            ' ends at the bottom of the method without AuftragFertig.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, 10080, MyArray)
                            IsRunning = False
                            FehlerLesen += 1
                            If FehlerLesen > 2 Or Myxxx = 64 Then
                                Init()
                                Me.vInitHMI = False
                                FehlerLesen = 0
                                Ergebnis = "Restart !!! & rejected from SPS Code="
                            End If

                        End If

                    Case 3
                        TT2 = Environment.TickCount

                        ' Writes send Anzahl words from MyArray(30) onward in a single telegram.
                        Myxxx = MPI_Schreiben(Handle, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, MyArray)

                        If Myxxx <> 0 Then

                            ' Same counting as reads: three consecutive rejections, or code 64,
                            ' clear vInitHMI and report 10011 (z1 is 11), without calling Init and
                            ' without AuftragFertig.
                            If Myxxx <> -1 Then
                                FehlerSchreiben += 1
                                If FehlerSchreiben > 2 Or Myxxx = 64 Then
                                    Me.vInitHMI = False
                                    FehlerSchreiben = 0
                                    Ergebnis = "Restart !!! & rejected from SPS Code="
                                    IsRunning = False
                                    Ergebnis = ""
                                    z1 = 011S
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + z1, MyArray)
                                    Exit Sub
                                End If
                            Else
                                FehlerSchreiben = 0
                            End If


                            If Myxxx <> -1 Then
                                MyArray(1) = 1
                            End If

                            MyArray(25) = gAuftrag.Anzahl
                            'Return the differential
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            '----------------------------------------------------------
                            'Auftragsende für Zeitmessungen dokumentieren
                            TT3 = Environment.TickCount

                            If DebugMode Then
                                If MyArray(1) = 1 Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Request(DB=" & gAuftrag.Datenbereich.ToString & " Off=" & gAuftrag.Offset.ToString & " rejected from SPS", 0, MyArray)
                                Else
                                    ' The debug text gives the written size in bits, 16 per word.
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "write(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & "/" & "0" & "/" & CStr(gAuftrag.Anzahl * 16) & ") in " & (CStr((TT3 - TT0) / 1000)) & " sec", 0, MyArray)
                                End If
                            End If

                            ' For writes the debug report comes before AuftragFertig; for reads it
                            ' comes after.
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            IsRunning = False
                            Exit Sub
                        Else
                            ' No reply to a write reports 10090 and counts toward FehlerSchreiben.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tStr, 10090, MyArray)
                            IsRunning = False
                            FehlerSchreiben += 1
                            If FehlerSchreiben > 2 Or Myxxx = 64 Then
                                Me.vInitHMI = False
                                FehlerSchreiben = 0
                                Ergebnis = "Restart !!! & rejected from SPS Code="
                            End If
                            Exit Sub
                        End If

                End Select
            End If

        Catch ex As Exception
            ' Any exception in the transfer ends the job with 10047 and the exception message.
            Ergebnis = ex.Message
            IsRunning = False
            z1 = 47S
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + z1, MyArray)
            Exit Sub
        End Try

        IsRunning = False
        Ergebnis = ""
    End Sub
    ''' <summary>
    ''' Value is the rate in tens of baud. The OpenNETCF path maps only the listed values and
    ''' applies them with UpdateSettings, leaving the rate unchanged for any other; the
    ''' System.IO.Ports path multiplies by ten, so 5760 gives 57600. Errors are swallowed, so
    ''' callers cannot tell whether the rate took effect.
    ''' </summary>
    Private Sub SetBaudratePORT(ByVal Value As Short)
        Try

            If Me.UseSerPortDLL = OpenNETCF Then
                Select Case Value
                    Case 11S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_110
                    Case 30S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_300
                    Case 60S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_600
                    Case 120S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_1200
                    Case 240S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_2400
                    Case 960S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_9600
                    Case 1440S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_14400
                    Case 1920S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_19200
                    Case 3840S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_38400
                    Case 5760S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_57600
                    Case 11520S
                        SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_115200
                End Select
                SerialPort.UpdateSettings()
            Else
                SerialPortW.BaudRate = Value * 10

            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds a Short from a high byte and a low byte: on a little-endian machine B2I(1, 2) gives
    ''' 258 (&amp;H0102). Only the first two of the three array slots are read.
    ''' </summary>
    Private Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim W(2) As Byte
        W(0) = Byte2
        W(1) = Byte1
        B2I = BitConverter.ToInt16(W, 0)
    End Function
    ''' <summary>
    ''' Splits a Short into its bytes in machine order: on a little-endian machine 258 gives bWert1
    ''' = 2 and bWert2 = 1. W is replaced by the two-byte array from GetBytes.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim W(2) As Byte
        W = BitConverter.GetBytes(iWert)
        bWert1 = W(0)
        bWert2 = W(1)
    End Sub

    ''' <summary>
    ''' Polls about every millisecond and returns the first received character, which callers
    ''' compare with DLE. Time is counted in changes of the clock's seconds field, and the wait ends
    ''' once 2 + Fehlertoleranz changes have passed; with Fehlertoleranz 1 that is between 2 and 3
    ''' seconds. On timeout or exception the result is Nothing, which never equals DLE.
    ''' </summary>
    Private Function WarteDLE() As String
        Dim iWert As Integer
        Dim iZaehler As Integer
        Try
            iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            iZaehler = 0
1:          Sleep(1)
            If Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now) <> iWert Then
                iZaehler = iZaehler + 1
                iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            End If
            GetBuffer()

            If Len(Buffer) > 0 Then
                If Microsoft.VisualBasic.Left(Buffer, 1) = DLE Then
                    WarteDLE = DLE
                Else
                    WarteDLE = Microsoft.VisualBasic.Left(Buffer, 1)
                End If
            Else
                If iZaehler < 2 + Fehlertoleranz * 1S Then GoTo 1
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Accepts whatever has arrived at the first poll that finds data, without checking the frame
    ''' or sending a DLE acknowledgement; SetBaudrate and SetBaudrate9600 only test it for
    ''' non-empty. It waits for 3 + Fehlertoleranz second changes, then sends NAK and returns
    ''' Nothing, which compares equal to "" in Visual Basic.
    ''' </summary>
    Private Function WarteNachrichtOhneDLE() As String
        Dim iWert As Integer
        Dim iZaehler As Integer
        Dim myMsg, myMsg1 As String
        Try
            iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            iZaehler = 0
1:          System.Threading.Thread.Sleep(1)
            If Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now) <> iWert Then
                iZaehler = iZaehler + 1
                iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            End If
            GetBuffer()

            If Len(Buffer) > 0 Then
                myMsg = Buffer
                myMsg1 = Buffer

                WarteNachrichtOhneDLE = myMsg1
            Else
                If iZaehler < 3 + Fehlertoleranz * 1S Then GoTo 1
                Seriell_Output(NAK)
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "WarteNachricht Timeout", 0, MyArray)
            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Each poll passes the whole Buffer to CheckMessage, which returns nothing until a complete
    ''' frame has arrived, so partial replies keep the loop waiting. A result starting with FEHLER
    ''' is answered with NAK and gives "". An accepted frame is acknowledged inside CheckMessage and
    ''' returned with its doubled DLEs collapsed. On timeout the result is Nothing; InitHMI and
    ''' MPI_Connect read its Length, which throws into their Catch and so counts as failure.
    ''' </summary>
    Private Function WarteNachricht() As String
        Dim iWert As Integer
        Dim iZaehler As Integer
        Dim myMsg, myInMsg, mInMsg As String
        Try
            iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            iZaehler = 0
1:          System.Threading.Thread.Sleep(1)
            If Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now) <> iWert Then
                iZaehler = iZaehler + 1
                iWert = Microsoft.VisualBasic.DateAndTime.Second(Microsoft.VisualBasic.DateAndTime.Now)
            End If
            GetBuffer()

            If Len(Buffer) > 0 Then
                myInMsg = Buffer
                myMsg = CheckMessage(Buffer)
                If myMsg <> "" Then
                    If Microsoft.VisualBasic.Left(myMsg, 6) = "FEHLER" Then
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, myMsg, 0, MyArray)
                        Seriell_Output(NAK)
                        WarteNachricht = ""
                    Else
                        myMsg = RemoveDLE(myMsg)

                        WarteNachricht = myMsg
                    End If
                Else
                    ' Data is present but not yet a complete frame; the same timeout applies,
                    ' after which NAK is sent and, in debug mode, the buffer is reported as hex
                    ' codes separated by semicolons.
                    If iZaehler < 2 + Fehlertoleranz * 1S Then GoTo 1
                    Seriell_Output(NAK)
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "WarteNachricht Timeout : " & Len(Buffer).ToString, 0, MyArray)
                        mInMsg = ""
                        For i As Integer = 1 To Len(Buffer)
                            mInMsg += Hex(Microsoft.VisualBasic.Asc(Mid(Buffer, i, 1)))
                            mInMsg += ";"
                        Next
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Buffer=" & mInMsg, 0, MyArray)
                    End If

                End If
            Else
                ' Nothing received at all: same timeout, NAK and debug dump, which is empty here.
                If iZaehler < 2 + Fehlertoleranz * 1S Then GoTo 1
                Seriell_Output(NAK)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "WarteNachricht Timeout : " & Len(Buffer).ToString, 0, MyArray)
                    mInMsg = ""
                    For i As Integer = 1 To Len(Buffer)
                        mInMsg += Hex(Microsoft.VisualBasic.Asc(Mid(Buffer, i, 1)))
                        mInMsg += ";"
                    Next
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Buffer=" & mInMsg, 0, MyArray)
                End If

            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' A frame is accepted only when it is longer than 5 characters, starts with DLE STX, has ETX
    ''' as its next-to-last character and an odd run of DLEs just before that ETX. An even run means
    ''' those DLEs are all doubled data, so that ETX is data too; the function returns Nothing and
    ''' the caller keeps waiting. On acceptance it clears Buffer and sends DLE as acknowledgement.
    ''' </summary>
    Private Function CheckMessage(ByVal Instring As String) As String
        'Überprüfen ob DLE und STX gleich am Beginn sind und ebenso 
        'DLE und ETX am Ende sind
        Static Instr As String

        Try
            Dim BCC1 As String
            Dim BL As Long
            BL = Len(Instring)
            If BL > 5 Then
                If Instr <> Instring Then
                    Instr = Instring
                End If

                If Microsoft.VisualBasic.Left(Instring, 2) = DLE & STX Then
                    If Microsoft.VisualBasic.Mid(Instring, CInt(BL - 1), 1) = ETX Then

                        ' For ...DLE DLE DLE ETX bcc the run is 3, so the frame ends there; for
                        ' ...DLE DLE ETX bcc the run is 2 and the frame is still open.
                        If ZaehleDLE(Instring, CInt(BL - 2)) Mod 2 = 1 Then
                            BCC1 = Microsoft.VisualBasic.Mid(Instring, CInt(BL), 1)

                            ' Mid from position 3 for BL - 5 characters drops the leading DLE STX
                            ' and the trailing DLE ETX and checksum: a 10-character frame yields
                            ' characters 3 to 7. Doubled DLEs inside are left for RemoveDLE.
                            CheckMessage = Microsoft.VisualBasic.Mid(Instring, 3, CInt(BL - 5))
                            Buffer = ""
                            Sleep(1)
                            Seriell_Output(DLE)
                        End If
                    End If
                Else
                    ' A buffer that does not start with DLE STX is discarded and reported with a
                    ' FEHLER text, which WarteNachricht answers with NAK.
                    Buffer = ""
                    CheckMessage = "FEHLER DLE+STX Begin missing"
                End If
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Counts consecutive DLE characters going backwards from Pos, stopping at the string start.
    ''' For a string ending in x DLE DLE ETX with Pos on the last DLE, it returns 2.
    ''' </summary>
    Private Function ZaehleDLE(ByVal Instring As String, ByVal Pos As Integer) As Integer
        Dim n As Integer = 0
        Do While Pos - n >= 1 AndAlso Microsoft.VisualBasic.Mid(Instring, Pos - n, 1) = DLE
            n += 1
        Loop
        Return n
    End Function
    ''' <summary>
    ''' Alternative frame check that writes a hex dump of each candidate to the console. It locates
    ''' the last DLE ETX pair with InStrRev instead of counting DLEs, requires it after the leading
    ''' DLE STX, acknowledges with DLE and returns the characters in between. For DLE STX a b DLE
    ''' ETX bcc, pStart is 5 and the result is ab. When ETX is not next to last it returns Nothing
    ''' so the caller keeps waiting.
    ''' </summary>
    Private Function CheckMessage2(ByVal Instring As String) As String
        'Überprüfen ob DLE und STX gleich am Beginn sind und ebenso 
        'DLE und ETX am Ende sind
        Static Instr2 As String

        Try
            Dim BL As Long
            BL = Len(Instring)
            If BL > 5 Then

                Dim mMsg As String = ""
                For i As Integer = 1 To Len(Instring)
                    mMsg += Hex(Microsoft.VisualBasic.Asc(Mid(Instring, i, 1)))
                    mMsg += ";"
                Next

                Console.WriteLine("Len=" + Instring.Length.ToString + " # " + mMsg)
                If Instr2 <> Instring Then
                    Instr2 = Instring
                End If

                If Microsoft.VisualBasic.Left(Instring, 2) = DLE & STX Then
                    If Microsoft.VisualBasic.Mid(Instring, CInt(BL - 1), 1) = ETX Then
                        Dim pStart As Integer = InStrRev(Instring, DLE & ETX, -1, CompareMethod.Binary)
                        If pStart > 0 And pStart > 2 Then
                            ' S7 OK
                            If BL > pStart Then
                                Dim BCC1 As String = Microsoft.VisualBasic.Mid(Instring, pStart + 2, 1)
                            End If
                            Buffer = ""
                            Sleep(1)
                            Seriell_Output(DLE)


                            CheckMessage2 = Microsoft.VisualBasic.Mid(Instring, 3, pStart - 3)
                            Exit Function
                        End If


                    Else
                        Console.WriteLine("FEHLER ETX end Missing")
                    End If
                Else
                    Buffer = ""
                    CheckMessage2 = "FEHLER DLE+STX Begin missing"
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Sends the fixed initialisation telegram, whose only variable bytes come from OwnMPI and
    ''' HighMPI, and returns True only for a non-empty reply that is not a FEHLER text. vInitHMI is
    ''' cleared before the handshake, so any failed probe leaves the adapter marked uninitialised;
    ''' exceptions return False.
    ''' </summary>
    Private Function InitHMI(ByVal OwnMPI As Integer, ByVal HighMPI As Integer) As Boolean
        Try

            Dim Telegramm As String

            Telegramm = Chr(1S)
            Telegramm = Telegramm & Chr(3S)
            Telegramm = Telegramm & Chr(2S)
            Telegramm = Telegramm & Chr(0S)
            ' DRANETRA_INIT caps HighMPI at 31, so this byte is at most 39.
            Telegramm = Telegramm & Chr(HighMPI + 8S)
            Telegramm = Telegramm & Chr(1S)               'Opcode-> Initialize
            Telegramm = Telegramm & Chr(159S)             '159
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(60S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(144S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(20S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(5S)
            Telegramm = Telegramm & Chr(2S)
            Telegramm = Telegramm & Chr(OwnMPI)
            Telegramm = Telegramm & Chr(HighMPI)
            Telegramm = Telegramm & Chr(2S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(3S)
            Telegramm = Telegramm & Chr(129S)


            ' DLE doubling is applied to the body before framing; the checksum then covers the
            ' escaped body plus DLE ETX, and a DLE follows it, as in every sender in this class.
            Telegramm = CheckDLE(Telegramm)
            Buffer = ""
            Seriell_Output(STX)
            vInitHMI = False
            ' A single STX attempt is made here; trying other rates is left to the callers.
            If WarteDLE() = DLE Then
                Buffer = ""
                Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)

                Dim myMsg As String = ""
                myMsg = WarteNachricht()
                If myMsg.Length > 0 Then
                    If Microsoft.VisualBasic.Left(myMsg, 6) <> "FEHLER" Then
                        InitHMI = True
                        vInitHMI = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Asks the adapter to switch to rate code SPB, where 1 is 4800 up to 6 for 115200 as mapped in
    ''' DRANETRA_INIT. It returns -1 if anything came back, otherwise 0. It makes three STX attempts
    ''' whatever Fehlertoleranz is. The local port is not changed here; GoForGold does that after a
    ''' -1.
    ''' </summary>
    Private Function SetBaudrate() As Integer
        Try
            Dim Telegramm As String
            Dim iWert As Integer
            Telegramm = "!" & Chr(131S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(SPB)  'Baudrate
            Telegramm = CheckDLE(Telegramm)
Ab1:
            Buffer = ""
            Seriell_Output(STX)         'Am besten immer STX senden, um den Empfänger anzuheben
            If WarteDLE() = DLE Then
                Sleep(10)
                Buffer = ""
                Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)
                Dim myMsg As String = ""
                myMsg = WarteNachrichtOhneDLE()
                If myMsg <> "" Then
                    ' Waits 400 ms in total before returning -1, so the port change that follows
                    ' in GoForGold comes after that pause. A missing or failed reply returns 0.
                    Sleep(300)
                    SetBaudrate = -1
                    Sleep(100)
                End If
            Else
                iWert = iWert + 1S
                If iWert < 3S Then GoTo Ab1
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' This is the same telegram with rate code 2, the code DRANETRA_INIT gives 9600 baud. STX is tried
    ''' up to Fehlertoleranz times, and only once when it is 0.
    ''' </summary>
    Private Function SetBaudrate9600() As Integer
        Try
            Dim Telegramm As String
            Dim iWert As Integer
            Telegramm = "!" & Chr(131S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(2S)  'Baudrate
            Telegramm = CheckDLE(Telegramm)

Ab1:
            Buffer = ""
            Seriell_Output(STX)         'Am besten immer STX senden, um den Empfänger anzuheben
            If WarteDLE() = DLE Then
                Sleep(10)
                Buffer = ""
                Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)
                Dim myMsg As String = ""
                myMsg = WarteNachrichtOhneDLE()
                If myMsg <> "" Then
                    ' GoForGold ignores this result; with no answer the function falls through and
                    ' returns 0.
                    Sleep(200)
                    Return -1
                End If
            Else
                iWert = iWert + 1S
                If iWert < Fehlertoleranz Then GoTo Ab1
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Connects to station MPINR. The payload is the station byte followed by 15 zero bytes; its
    ''' length, 16, is taken before DLE doubling, so station 16 still sends length 16 though the
    ''' escaped payload has 17 characters. The STX handshake is tried up to 10 times with 30 ms
    ''' pauses, independent of Fehlertoleranz, and True needs a non-empty reply that is not a FEHLER
    ''' text.
    ''' </summary>
    Private Function MPI_Connect(ByVal MPINR As Integer) As Boolean
        Try

            Dim Telegramm As String
            Dim Telegramm2 As String
            Dim i As Integer
            Dim iWert As Integer

            Telegramm = CStr(Chr(MPINR))
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            For i = 1S To 12S
                Telegramm = Telegramm & Chr(0S)
            Next
            i = Len(Telegramm)
            Telegramm = CheckDLE(Telegramm)
            Telegramm2 = "!" & Chr(128S)
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = Telegramm2 & Chr(i)        'LÄNGE
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = Telegramm2 & Chr(1S)
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = Telegramm2 & Chr(0S)
            Telegramm2 = CheckDLE(Telegramm2)
            Sleep(30)
Ab1:        Buffer = ""
            Seriell_Output(STX)
            ' Verbunden is cleared on every attempt and set again only by an accepted reply.
            Verbunden = False
            If WarteDLE() = DLE Then
                Sleep(10)
                Buffer = ""
                ' Header and payload go in one frame, with the checksum over both plus DLE ETX.
                Seriell_Output(Telegramm2 & Telegramm & DLE & ETX & BCC(Telegramm2 & Telegramm & DLE & ETX) & DLE)
                Sleep(20)
                Dim myMsg As String = ""
                myMsg = WarteNachricht()
                If myMsg.Length > 0 Then
                    If Microsoft.VisualBasic.Left(myMsg, 6) <> "FEHLER" Then
                        MPI_Connect = True
                        Verbunden = True
                    End If
                End If
            Else
                iWert = iWert + 1S
                Sleep(30)
                If iWert < 10S Then GoTo Ab1

            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sends the disconnect header with length 0 and returns True on any non-empty reply. The STX
    ''' handshake is tried up to Fehlertoleranz times, once when it is 0. Afterwards the local port
    ''' is set back to 9600 baud 8O1 whatever the outcome, so after a station change the next job,
    ''' with Baudratechanged cleared, negotiates again from 9600.
    ''' </summary>
    Private Function MPI_DeConnect() As Boolean
        Try
            Dim Telegramm As String
            Dim iWert As Integer
            Telegramm = "!" & Chr(129S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)        'Länge
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = CheckDLE(Telegramm)
Ab1:
            Buffer = ""
            Seriell_Output(STX)         'Am besten immer STX senden, um den Empfänger anzuheben
            If WarteDLE() = DLE Then
                Sleep(10)
                Buffer = ""
                Call Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)
                Sleep(20)
                Dim myMsg As String = ""
                myMsg = WarteNachricht()
                If myMsg <> "" Then
                    MPI_DeConnect = True
                End If
            Else
                iWert = iWert + 1S
                Sleep(30)
                If iWert < Fehlertoleranz Then GoTo Ab1
            End If
            If Me.UseSerPortDLL = OpenNETCF Then
                SerialPort.Settings.BaudRate = Global.OpenNETCF.IO.Serial.BaudRates.CBR_9600
                SerialPort.Settings.Parity = Global.OpenNETCF.IO.Serial.Parity.odd
                SerialPort.Settings.ByteSize = 8
                SerialPort.Settings.StopBits = Global.OpenNETCF.IO.Serial.StopBits.one
            Else
                SerialPortW.BaudRate = 9600
                SerialPortW.Parity = System.IO.Ports.Parity.Odd
                SerialPortW.DataBits = 8
                SerialPortW.StopBits = System.IO.Ports.StopBits.One

            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads Anzahl words from area DBNR at byte offset Offset and stores word i at DBFeld(29 + i).
    ''' It returns -1 when data were copied, the station's code from the third reply character when
    ''' reply characters 3 and 4 are not both zero, and 0 for a short reply, no reply after all
    ''' attempts or an exception.
    ''' </summary>
    Private Function MPI_Lesen(ByVal Verbindungshandle As Short, ByVal DBNR As Short _
        , ByVal Offset As Short, ByVal Anzahl As Short, ByRef DBFeld() As Short) As Integer

        Try
            Dim i, anzB, iWert As Integer
            Dim Telegramm2 As String
            Dim Telegramm As String
            Dim Funktionscode As Integer

            iWert = 0
            SK_Status(31) = CShort(SK_Status(31) + 1)
            Dim tStartTime As Single = Environment.TickCount
            'Funktionscode setzen
            Anzahl = Anzahl * 2S
            ' Areas 30000 to 30004 get their own function codes and every other value, the data
            ' block numbers, gets 26. MPI_Schreiben uses each of these codes plus one.
            Select Case DBNR
                Case 30000
                    Funktionscode = 20S
                Case 30001
                    Funktionscode = 18S
                Case 30002
                    Funktionscode = 16S
                Case 30003
                    Funktionscode = 22S
                Case 30004
                    Funktionscode = 24S
                Case Else
                    Funktionscode = 26S
            End Select
            'Senden
            If DBNR < 30000 Then
                Dim myLowHightChar As String
                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(DBNR), 4S)
                Telegramm2 = _
                               Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2S)))) & _
                               Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2S))))

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Offset), 4S)
                Telegramm2 = Telegramm2 & _
                          Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2S)))) & _
                          Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2S))))

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Anzahl), 4S)
                Telegramm2 = Telegramm2 & _
                            Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2S)))) & _
                          Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2S))))
            Else
                Dim myLowHightChar As String
                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Offset), 4S)
                Telegramm2 = Telegramm2 & _
                                           Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2S)))) & _
                                           Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2S))))

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Anzahl), 4S)
                Telegramm2 = Telegramm2 & _
                                           Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2S)))) & _
                                           Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2S))))

            End If
            anzB = Len(Telegramm2)
            ' Fixed 10-character header: "!", function code, three zeros, parameter length (6 or
            ' 4), connection handle, 1 and two zeros. The whole telegram is DLE-doubled once.
            Telegramm = "!" & Chr(Funktionscode)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(anzB)
            Telegramm = Telegramm & Chr(Verbindungshandle)
            Telegramm = Telegramm & Chr(1S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = Telegramm & Chr(0S)
            Telegramm = CheckDLE(Telegramm & Telegramm2)

            ' Up to Fehlertoleranz + 2 handshakes, 3 when Fehlertoleranz is 1, with 50 ms pauses;
            ' any non-empty reply, good or bad, ends the loop at once.
            Do While iWert <= Fehlertoleranz + 1S

                Buffer = ""
                Seriell_Output(STX)
                Sleep(1)
                If WarteDLE() = DLE Then
                    Buffer = ""
                    Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)
                    Dim AntTel As String = WarteNachricht()
                    If AntTel <> "" Then
                        ' Reply characters 3 and 4 carry the status; anything but two zero bytes
                        ' is a rejection returned as the code in character 3, such as the 64 that
                        ' GoForGold treats as a restart signal.
                        If Mid(AntTel, 3S, 2S) <> Chr(0S) & Chr(0S) Then
                            MPI_Lesen = Asc(Mid(AntTel, 3S, 1S))
                            Exit Function

                        End If

                        ' Data is copied only when the reply holds all Anzahl bytes after its
                        ' 10-character head. A shorter reply returns 0.
                        If Len(AntTel) >= Anzahl + 10S Then
                            ' Each word is two reply characters from position 11, high byte first:
                            ' characters 01 and 02 give &H0102, 258.
                            For i = 1S To CInt(Anzahl / 2S)
                                Dim myHexBin As String = Microsoft.VisualBasic.Right("00" & Hex(Asc(Mid(AntTel, 11S + (i - 1S) * 2S, 1S))), 2S) _
                                & Microsoft.VisualBasic.Right("00" & Hex(Asc(Mid(AntTel, 12S + (i - 1S) * 2S, 1S))), 2S)
                                DBFeld(29S + i) = CShort(Val("&H" & myHexBin))
                            Next i
                        Else
                            MPI_Lesen = 0
                            Exit Function
                        End If
                        MPI_Lesen = -1
                        Exit Function
                    End If

                End If

                ' Reached after a missing DLE or an empty reply; in debug mode every repeat is
                ' reported.
                Sleep(50S)
                iWert = iWert + 1S
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "WDLE-Repeat:" & iWert.ToString, 0, MyArray)



            Loop
            MPI_Lesen = 0

        Catch ex As Exception

            ' Partial input is dropped so the next exchange starts with an empty Buffer.
            Buffer = ""
            MPI_Lesen = 0


        End Try
    End Function


    ''' <summary>
    ''' Writes Anzahl words from DBFeld(30) onward to area DBNR at byte offset Offset, in one
    ''' telegram laid out like MPI_Lesen's and followed by the data words high byte first. It
    ''' returns -1 when the reply status is two zero bytes, the code from reply character 3
    ''' otherwise, and 0 when no reply came or an exception occurred.
    ''' </summary>
    Private Function MPI_Schreiben(ByVal Verbindungshandle As Short, ByVal DBNR As Short _
            , ByVal Offset As Short, ByVal Anzahl As Short, ByRef DBFeld() As Short) As Integer
        Dim myMsg As String
        Try
            Dim i As Integer
            Dim Telegramm2 As String
            Dim Telegramm As String
            Dim Funktionscode As Integer
            Dim aussen As Integer
            'Funktionscode setzen
            Anzahl = CShort(Anzahl * 2)
            Select Case DBNR
                Case 30000
                    Funktionscode = 21
                Case 30001
                    Funktionscode = 19
                Case 30002
                    Funktionscode = 17
                Case 30003
                    Funktionscode = 23
                Case 30004
                    Funktionscode = 25
                Case Else
                    Funktionscode = 27
            End Select
            'Senden
            Dim myLowHightChar As String
            If DBNR < 30000 Then

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(DBNR), 4)
                Telegramm2 = _
                               Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                               Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))
                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Offset), 4)
                Telegramm2 = Telegramm2 & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))
                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Anzahl), 4)
                Telegramm2 = Telegramm2 & _
                            Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                            Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))
            Else

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Offset), 4)
                Telegramm2 = Telegramm2 & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))

                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(Anzahl), 4)
                Telegramm2 = Telegramm2 & _
                            Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                            Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))
            End If
            ' Data words follow the parameters, so the value 258 is sent as 01 02. GoForGold never
            ' passes more than 100 words here, so the length byte stays within 6 + 200 = 206.
            For i = 1 To CInt(Anzahl / 2)
                myLowHightChar = Microsoft.VisualBasic.Right("0000" & Hex(DBFeld(29S + i)), 4S)
                Telegramm2 = Telegramm2 & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Left(myLowHightChar, 2)))) & _
                              Chr(CInt(Val("&H" & Microsoft.VisualBasic.Right(myLowHightChar, 2))))
            Next i

            aussen = Len(Telegramm2)
            Telegramm = "!" & Chr(Funktionscode)
            Telegramm = Telegramm & Chr(0)
            Telegramm = Telegramm & Chr(0)
            Telegramm = Telegramm & Chr(0)
            Telegramm = Telegramm & Chr(aussen)
            Telegramm = Telegramm & Chr(Verbindungshandle)
            Telegramm = Telegramm & Chr(1)
            Telegramm = Telegramm & Chr(0)
            Telegramm = Telegramm & Chr(0)
            Telegramm = CheckDLE(Telegramm & Telegramm2)

            Dim iWert As Integer

            ' Handshakes repeat only while WarteDLE fails, up to Fehlertoleranz + 1 attempts with
            ' 30 ms pauses; an empty reply after a DLE ends the loop at once with 0.
            Do
                Buffer = ""
                Seriell_Output(STX)
                Sleep(1)
                If WarteDLE() = DLE Then
                    Buffer = ""
                    Seriell_Output(Telegramm & DLE & ETX & BCC(Telegramm & DLE & ETX) & DLE)
                    Sleep(1)
                    myMsg = WarteNachricht()
                    If myMsg <> "" Then

                        If Mid(myMsg, 3, 2) <> Chr(0) & Chr(0) Then
                            MPI_Schreiben = Asc(Mid(myMsg, 3, 1))
                            Exit Function
                        Else
                            MPI_Schreiben = -1
                            Exit Function
                        End If
                    End If
                Else
                    iWert = iWert + 1S
                    Sleep(30S)
                    If iWert <= Fehlertoleranz Then Continue Do

                End If
                Exit Do
            Loop

        Catch ex As Exception

        End Try
        ' Reached only when no reply arrived or an exception was caught; the success and rejection
        ' paths leave earlier.
        MPI_Schreiben = 0
    End Function


    ''' <summary>
    ''' Doubles every DLE so the receiver does not take data for framing: bytes 01 10 02 become 01
    ''' 10 10 02. RemoveDLE undoes it on replies.
    ''' </summary>
    Private Function CheckDLE(ByVal Daten As String) As String
        Try
            Dim i As Integer
            Dim sBuf As String = ""
            For i = 1 To Len(Daten)
                If Mid(Daten, i, 1) = Chr(16S) Then
                    sBuf = sBuf & Chr(&H10S) & Chr(&H10S)
                Else
                    sBuf = sBuf & Mid(Daten, i, 1)
                End If
            Next i
            CheckDLE = sBuf
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' XOR of all characters of Daten; callers pass the escaped telegram with DLE ETX appended. For
    ''' "A" and "B" (&amp;H41, &amp;H42) it returns &amp;H03. An empty string would throw and give
    ''' Nothing.
    ''' </summary>
    Private Function BCC(ByVal Daten As String) As String
        Try
            Dim i As Integer
            Dim sBCC As Byte = CByte(Asc(Left(Daten, 1S)))
            For i = 2 To Len(Daten)
                sBCC = CByte(sBCC Xor Asc(Mid(Daten, i, 1)))
            Next i
            BCC = Chr(sBCC)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Collapses each DLE DLE pair into one DLE and copies everything else: a, DLE, DLE, b becomes
    ''' a, DLE, b. The loop stops once Index reaches the last character, which is appended
    ''' separately when it was not consumed as part of a pair; empty input gives an empty string.
    ''' </summary>
    Private Function RemoveDLE(ByVal Daten As String) As String
        Try

            Dim Index As Integer
            Dim sBuf As String = ""
            Index = 1
            Do
                If Mid(Daten, Index, 2) = DLE & DLE Then
                    sBuf = sBuf & DLE
                    Index = Index + 2S
                Else
                    sBuf = sBuf & Mid(Daten, Index, 1S)
                    Index = Index + 1S
                End If
                If Index >= Len(Daten) Then Exit Do
            Loop
            If Index = Len(Daten) Then
                sBuf = sBuf & Microsoft.VisualBasic.Right(Daten, 1S)
            End If
            RemoveDLE = sBuf
        Catch ex As Exception
        End Try
    End Function

    Private Function String2Array(ByVal Instring As String) As Byte()
        Try

            Dim Wert() As Byte
            ReDim Wert(Instring.Length - 1)

            Dim I As Integer
            For I = 1 To Instring.Length
                Wert(I - 1) = CByte(Asc(Mid(Instring, I, 1)))
            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Converts each character with Asc to one byte and writes them all in one call; a character
    ''' that does not fit a byte throws and is swallowed, so nothing is sent. Nothing is sent either
    ''' when the active port is closed.
    ''' </summary>
    Private Sub Seriell_Output(ByRef Instring As String)
        Try

            Dim Wert() As Byte
            ReDim Wert(Len(Instring) - 1)

            Dim I As Integer
            For I = 1 To Len(Instring)
                Wert(I - 1) = CByte(Asc(Mid(Instring, I, 1)))
            Next I

            If Me.UseSerPortDLL = OpenNETCF Then
                If Not SerialPort.IsOpen Then Exit Sub
                SerialPort.Output = Wert
            Else
                If Not SerialPortW.IsOpen Then Exit Sub
                SerialPortW.Write(Wert, 0, Len(Instring))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub New()
        MyBase.New()

        Try

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Appends every byte waiting in the active port's input to Buffer, decoded with
    ''' Encoding.Default. It is called from the wait loops and, for the OpenNETCF port, also from
    ''' that port's DataReceived event.
    ''' </summary>
    Public Sub GetBuffer()


        Try
            If Me.UseSerPortDLL = OpenNETCF Then
                If Not SerialPort.IsOpen Then Exit Sub


                Dim theBuffer() As Byte = New Byte(SerialPort.InBufferCount - 1) {}


                theBuffer = SerialPort.Input
                If theBuffer.Length > 0 Then
                    Buffer = Buffer + System.Text.Encoding.Default.GetString(theBuffer, 0, theBuffer.Length)

                End If
            Else
                If Not SerialPortW.IsOpen Then Exit Sub
                Dim theBuffer() As Byte, _bytesAvailable, _bytesRead As Integer

                _bytesAvailable = SerialPortW.BytesToRead()

                ' Returns at once when nothing has arrived, leaving Buffer as it is.
                If _bytesAvailable = 0 Then Exit Sub

                theBuffer = New Byte(_bytesAvailable - 1) {}

                _bytesRead = SerialPortW.Read(theBuffer, 0, _bytesAvailable)

                If theBuffer.Length > 0 Then
                    Buffer = Buffer + System.Text.Encoding.Default.GetString(theBuffer, 0, theBuffer.Length)

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The OpenNETCF port feeds Buffer from its receive event as well as through polling.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        GetBuffer()
    End Sub

    ''' <summary>
    ''' Port errors are reported only in debug mode, followed by a 10 ms pause.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError

        Try

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
            Sleep(10)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Blocks the calling thread; the protocol waits run through here or Thread.Sleep.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)

        System.Threading.Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' Processes pending Windows Forms messages on the calling thread.
    ''' </summary>
    Public Sub Doevents()

        System.Windows.Forms.Application.DoEvents()
    End Sub


#Region "Serial Port New"
    ''' <summary>
    ''' Left empty: data on this port is collected only by GetBuffer's polling.
    ''' </summary>
    Private Sub SerialPortW_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPortW.DataReceived
    End Sub

    ''' <summary>
    ''' Reports the error type only in debug mode, then pauses 10 ms.
    ''' </summary>
    Private Sub SerialPortW_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPortW.ErrorReceived
        Try

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & e.EventType.ToString, 0, MyArray)
            Sleep(10)
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
