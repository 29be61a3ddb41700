' Carries host-issued read and write jobs to controller stations over TCP, through a gateway on
' port 1099, and reports each result back through HostCallBack. DRANETRA_INIT builds a table of up
' to 257 station slots. Each slot gets a default address on the local subnet, and an INI file next
' to the assembly can override it. DRANETRA_Auftrag copies one job from the host's word array into
' gAuftrag and MyArray, then runs GoForGold synchronously. GoForGold connects on first use, builds
' a 16-byte header with Leseauftrag or schreibauftrag, sends it and collects the reply. It then
' calls DRANETRA_AuftragFertig or DRANETRA_Fehler. Only one job is held at a time, so the guard
' flags and the shared fields gAuftrag, MyArray and Anzahlerwarte tie the steps together in that
' order.
Imports Schnittstellen
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    ''' <summary>
    ''' Receives every progress, debug and error message and each finished job. Set it before
    ''' DRANETRA_INIT, which reports through it whether or not the INI file was found.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' The one job in progress. DRANETRA_Auftrag fills it from the host's word array, and GoForGold
    ''' and the frame builders read it.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> _
    Structure Auftrag_Structure
        Public GR As Int16
        Public PV As Int16
        Public Offset As Int16
        ''' <summary>
        ''' Number of 16-bit words. GoForGold refuses jobs above 110.
        ''' </summary>
        Public Anzahl As Int16
        Public VarTyp As Int16
        Public AuffrischModus As Int16
        ''' <summary>
        ''' &amp;H7530 to &amp;H7534 select markers, inputs, outputs, timers and counters. Any other
        ''' value is taken as a data block number.
        ''' </summary>
        Public Datenbereich As Int16
        ''' <summary>
        ''' Used directly as an index into SK, so it must lie in 0..256.
        ''' </summary>
        Public Station As Int16
        Public VarZeit As Int16
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        ''' <summary>
        ''' 2 means read and 3 means write. Any other value makes GoForGold send no frame.
        ''' </summary>
        Public Auftragstyp As Int16
    End Structure
    ''' <summary>
    ''' Word buffer handed to every host callback. Indices 0..29 mirror the job header words, and
    ''' read results or write data start at index 30.
    ''' </summary>
    Dim MyArray(300) As Int16
    ''' <summary>
    ''' Echoed back to the host in DRANETRA_AuftragFertig.
    ''' </summary>
    Dim m_AuftragNR As Int16
    Private Const Version As String = "V1.2.6 S7 IBH NetLink"
    Dim m_KanalNR As Int16
    ''' <summary>
    ''' Expected reply length in bytes. The frame builders set it to 16 plus 2 per word, and
    ''' GoForGold lowers it to 16 for writes. The reply loop stops once this many bytes have
    ''' arrived.
    ''' </summary>
    Dim Anzahlerwarte As Integer
    ''' <summary>
    ''' Extra seconds the reply loop waits. DRANETRA_INIT sets it to iVKKInit(4) + 1.
    ''' </summary>
    Dim Fehlertoleranz As Integer = 1


    ''' <summary>
    ''' Wraps back to 0 when it would reach &amp;HFF, so 255 is never sent.
    ''' </summary>
    Dim MessageNR As Byte ' increasing for each message
    ''' <summary>
    ''' Station number put in request byte 8 when neither the INI file nor an earlier job gave one.
    ''' </summary>
    Const MPI_NR_Default As Byte = 2

    ' Station-states
    Const NOT_CONN As Byte = 1
    ''' <summary>
    ''' Slot status values: 0 means no client and NOT_CONN means a client exists but is not
    ''' connected. After a successful connect GoForGold steps the value 2, 3, 4 in one call, and 4
    ''' means the stream may be used.
    ''' </summary>
    Const CONN_FAILED As Byte = 2
    Const RW_FAILED As Byte = 3

    ' IBH-Link Port:
    Const IBHLINK_PORT As Integer = 1099
    Const IBHLINK_READ_MAX As Byte = 222
    Const IBHLINK_WRITE_MAX As Byte = 216

    ' Ident-Codes:
    Const MPI_TASK As Byte = &H3
    ''' <summary>
    ''' Request bytes 0 and 1 of every frame.
    ''' </summary>
    Const HOST As Byte = &HFF

    ''' <summary>
    ''' Request byte 2. A write adds 2 per data word.
    ''' </summary>
    Const MSG_SIZE As Byte = &H8
    Const MSG_PARAM_LEN As Byte = &H8

    Const INPUT_AREA As Byte = &H0
    Const OUTPUT_AREA As Byte = &H1

    ''' <summary>
    ''' Request byte 6, chosen by the frame builders from Datenbereich.
    ''' </summary>
    Const MPI_READ_WRITE_DB As Byte = &H31
    Const MPI_GET_OP_STATUS As Byte = &H32
    Const MPI_READ_WRITE_M As Byte = &H33
    Const MPI_READ_WRITE_IO As Byte = &H34
    Const MPI_READ_WRITE_CNT As Byte = &H35
    Const MPI_READ_WRITE_TIM As Byte = &H36
    Const MPI_DISCONNECT As Byte = &H3F

    ' Task DataTypes
    Const TASK_TDT_UINT8 As Byte = &H5
    ''' <summary>
    ''' Request byte 14. The builders finish with UINT8 and a byte count in byte 13.
    ''' </summary>
    Const TASK_TDT_UINT16 As Byte = &H6

    ' Task FunctionCodes
    Const TASK_TFC_READ As Byte = &H1
    ''' <summary>
    ''' Request byte 15.
    ''' </summary>
    Const TASK_TFC_WRITE As Byte = &H2

    ' Confirmation ErrorCodes
    Const CON_OK As Byte = &H0
    ''' <summary>
    ''' Confirmation codes arrive in reply byte 5. GoForGold reports any nonzero value there as
    ''' error 10000 plus that value.
    ''' </summary>
    Const CON_UE As Byte = &H1
    Const CON_RR As Byte = &H2
    Const CON_RS As Byte = &H3
    Const CON_NA As Byte = &H11
    Const CON_DS As Byte = &H12
    Const CON_LR As Byte = &H14
    Const CON_IV As Byte = &H15
    Const CON_TO As Byte = &H30
    Const CON_SE As Byte = &H39

    ' Reject ErrorCodes
    Const REJ_IV As Byte = &H85
    Const REJ_PDU As Byte = &H86
    Const REJ_OP As Byte = &H87

    ''' <summary>
    ''' One entry per station: the TCP client, its status, the gateway IP address and the station
    ''' number sent in request byte 8.
    ''' </summary>
    Structure Socket_struct
        Dim SK As TcpClient
        Dim Status As Int16
        Dim Adresse As String
        Dim MPI_NR As Byte
    End Structure


    ''' <summary>
    ''' Indexed directly by station number 0..256. INIT resets and fills slots 0..255, and the INI
    ''' file may set any slot.
    ''' </summary>
    Dim SK(256) As Socket_struct

    ''' <summary>
    ''' Its Tick reruns GoForGold. While it is enabled, DRANETRA_Auftrag accepts no new job.
    ''' </summary>
    Dim Timer1 As New Timer
    Dim z1 As Integer
    ''' <summary>
    ''' Holds an exception message only until it is reported. DRANETRA_Auftrag starts a job only
    ''' when this is empty, and the paths that end a job reset it.
    ''' </summary>
    Dim Ergebnis As String

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim gAuftrag As Auftrag_Structure, RefNR As Int16
    Dim GlbAnzahl As Int16

    Dim DebugMode As Boolean
    ''' <summary>
    ''' True while GoForGold talks to a station. A nested GoForGold call returns at once.
    ''' </summary>
    Dim IsRunning As Boolean
    ''' <summary>
    ''' True for the whole of DRANETRA_Auftrag, including GoForGold and its callbacks. A job that
    ''' arrives meanwhile is dropped, not queued.
    ''' </summary>
    Dim BinNochDran As Boolean

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Resets the driver and rebuilds the station table. Each slot first gets an address on the
    ''' local subnet whose last octet is the slot number, then INI lines override single slots. Any
    ''' exception ends in a message box, leaving the table as far as it got.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As System.Int16, ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_INIT
        Try
            Dim i As Integer
            Dim line As String
            Dim s As DirectoryInfo, f As FileInfo
            Dim Adr As String
            Dim LocalIP As String
            Dim IPHosts As IPHostEntry

            m_KanalNR = KanalNR
            ' Bit 0 of word 19 turns on debug messages. Word 29 of a later job overrides it.
            If (iVKKInit(19) And &H1) Then
                DebugMode = True
            End If
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False
            ' Example: iVKKInit(4) = 2 gives 3, so the reply loop in GoForGold ends after the
            ' wall-clock second has changed five times.
            Fehlertoleranz = iVKKInit(4) + 1

            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
            End If
            Try

                ' Takes the host's first address and cuts it after the third dot, so "a.b.c.d"
                ' becomes "a.b.c.". An address with fewer dots stays whole. A failed lookup leaves
                ' LocalIP Nothing, which makes each default address just the slot number.
                IPHosts = Dns.GetHostByName(Dns.GetHostName)
                Dim IPAddy() As System.Net.IPAddress = IPHosts.AddressList
                LocalIP = IPAddy(0).ToString()
                Dim p As Integer
                p = InStr(1, LocalIP, ".")
                If p > 0 Then
                    p = InStr(p + 1, LocalIP, ".")
                    If p > 0 Then
                        p = InStr(p + 1, LocalIP, ".")
                        If p > 0 Then
                            LocalIP = Left(LocalIP, p)
                        End If
                    End If
                End If
            Catch
            End Try


            For i = 0 To 255
                ' A slot that already holds a client is closed and set back to 0 so the next job
                ' creates a new client and reconnects. Unused slots stay 0.
                If SK(i).Status <> 0 Then
                    SK(i).SK.Close()
                    SK(i).Status = 0
                End If
                SK(i).MPI_NR = MPI_NR_Default
                ' Example: with LocalIP "a.b.c.", slot 12 gets "a.b.c.12", so by default a
                ' station's gateway is found by its number.
                SK(i).Adresse = LocalIP & i.ToString

            Next i

            Dim mypath As String
            ' The INI file is looked for in the running assembly's directory, not the current
            ' directory.
            mypath = _
            System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName
            mypath = System.IO.Path.GetDirectoryName(mypath)
            If Not (mypath.EndsWith(IO.Path.DirectorySeparatorChar)) Then
                mypath = mypath & IO.Path.DirectorySeparatorChar
            End If
            mypath = mypath & "Dranetra_IBHNET.INI"

            If File.Exists(mypath) Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ini file found :" & mypath, 0, MyArray)
                Dim sr As StreamReader = New StreamReader(mypath, System.Text.Encoding.Default)
                Try
                line = ""
                Dim tmp As Integer
                Dim NetLinkNR As Integer
                Dim StationNR As Integer
                Dim p As Integer

                ' Line format is "Station=Address:Number // comment". For example "5=a.b.c.7:3"
                ' gives slot 5 the address "a.b.c.7" and station number 3.
                Do
                    line = sr.ReadLine()
                    ' Only the end of the file ends reading. An empty line, or a line that
                    ' becomes empty once its "//" comment is cut off, changes nothing.
                    If Not (line Is Nothing) Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-> " & line, 0, MyArray)
                        p = InStr(line, "//")
                        If (p > 0) Then
                            ' Text after "//" is cut off and the rest trimmed. A line without a
                            ' comment keeps any spaces around the address.
                            line = Trim(Left(line, p - 1))
                        End If
                        p = InStr(line, ":")
                        If (p > 0) Then
                            ' Val reads the leading digits. A line without ":" reuses the number
                            ' from the line before, because NetLinkNR is never reset between
                            ' lines.
                            tmp = Val(Right(line, Len(line) - p))
                            NetLinkNR = CType(tmp, Integer)

                            line = Left(line, p - 1)
                        End If
                        p = InStr(line, "=")
                        If (p > 0) Then
                            ' A station number above 256 throws and ends INIT through the outer
                            ' Catch.
                            StationNR = Val(Left(line, p - 1))
                            Adr = Right(line, Len(line) - p)

                        End If
                        ' Station 0 is never written. A slot number is only taken from lines that
                        ' contain "=".
                        If Not (StationNR = 0) Then
                            SK(StationNR).Adresse = Adr
                            ' A number of 0 is replaced by MPI_NR_Default when a job for this slot
                            ' starts.
                            SK(StationNR).MPI_NR = CType(NetLinkNR, Byte)
                        End If
                    End If
                Loop While (Not (line Is Nothing))
                Finally
                ' Closes the reader even when a line throws.
                sr.Close()
                End Try

            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ini file missing:" & mypath, 0, MyArray)
            End If

        Catch ex As Exception
            MsgBox("Error in Driver-INIT " & vbCrLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Host entry point for one job. Word map: 1 is the type, 13 GR, 14 PV, 15 VarTyp, 22 station,
    ''' 23 area, 24 offset, 25 count and 29 the debug flag. The job runs synchronously, so the call
    ''' returns only after the reply, a timeout or an error has been reported.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As System.Int16, ByRef iVKKDat() As Int16, ByVal sServerName As System.String, ByVal sTopicName As System.String, ByVal sGlobalName As System.String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        Dim i As Int16
        Try
            ' Reentry guard. The new job is discarded and the host gets no callback for it.
            If BinNochDran Then Exit Sub
            BinNochDran = True
            If Not Timer1.Enabled And (Ergebnis = "") Then

                m_AuftragNR = AuftragNR
                gAuftrag.Station = iVKKDat(22)
                ' Covers a number of 0 left by an INI line that had no ":".
                If SK(gAuftrag.Station).MPI_NR = 0 Then SK(gAuftrag.Station).MPI_NR = MPI_NR_Default

                gAuftrag.GR = iVKKDat(13)
                gAuftrag.PV = iVKKDat(14)
                gAuftrag.VarTyp = iVKKDat(15)

                gAuftrag.Datenbereich = iVKKDat(23)
                gAuftrag.Offset = iVKKDat(24)
                gAuftrag.Anzahl = iVKKDat(25)
                gAuftrag.ServerName = Trim(sServerName)
                gAuftrag.TopicName = sTopicName
                gAuftrag.GlobalName = sGlobalName

                ' Any nonzero word 29 enables debug output for this job and later ones.
                If (iVKKDat(29)) Then
                    DebugMode = True
                Else
                    DebugMode = False
                End If
                gAuftrag.Auftragstyp = iVKKDat(1)
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        ' A read needs only the 30 header words. GoForGold writes the result words
                        ' from index 30 on.
                        For i = 0 To 29
                            MyArray(i) = iVKKDat(i)
                        Next i
                    Case 3
                        ' A write copies all words, so its data from index 30 on reaches the
                        ' frame. More than 301 words make the copy throw, and the Catch drops the
                        ' job with no report.
                        For i = 0 To UBound(iVKKDat)
                            MyArray(i) = iVKKDat(i)
                        Next i
                End Select

                GoForGold()
            End If
            ' Cleared only after GoForGold and its callbacks return. A job submitted from inside
            ' DRANETRA_AuftragFertig is therefore dropped.
            BinNochDran = False
        Catch ex As Exception
            BinNochDran = False
        End Try
    End Sub
    ''' <summary>
    ''' Closes the client of every slot whose status is nonzero, including slot 256, which INIT does
    ''' not reset. Exceptions are swallowed.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
            Dim i As Int16
            For i = 0 To 256
                If SK(i).Status Then
                    SK(i).SK.Close()
                End If
            Next i
            DebugMode = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Tick handler, wired up in New.
    ''' </summary>
    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        Call GoForGold()
    End Sub
    ''' <summary>
    ''' Runs gAuftrag to its end in these steps: connect the station if needed, build the frame,
    ''' drain stale input, send, then collect the reply until Anzahlerwarte bytes arrive or the
    ''' timeout ends it. It then checks confirmation byte 5, copies the data and calls back. The
    ''' client stays open between jobs. An exception closes it and sets status 0, so the next job
    ''' reconnects. locFehlerNR records the step reached and is added to 10000 in error codes.
    ''' </summary>
    Public Sub GoForGold()
        Static c As Integer
        Dim GR As Integer
        Dim d As Integer
        ' Holds the request frame first, then the reply written over it. It is fresh and zeroed on
        ' each call, so any header byte a builder skips is 0.
        Dim Daten(1024 * 10) As Byte
        Dim i As Int16
        Dim z2 As Integer
        Dim ZielLaenge As Int16
        Dim ch As NetworkStream

        c = c + 1
        If c > 10000 Then c = 0
        ' Stops a pending timer rerun so a tick cannot start the same job again.
        Timer1.Enabled = False

        If IsRunning Then
            Exit Sub
        End If
        Dim PDU_Length As Int16
        Dim Schreiberror As Boolean
        Dim p As Integer
        Dim M As Integer
        Dim f2 As Integer
        Dim Offset2 As Int16, Anzahl2 As Int16, Anzahl3 As Int16
        Dim bLenOK As Boolean
        Dim j As Integer
        Dim locFehler As String
        Dim locFehlerNR As Int16
        Dim tReadbyte As Integer
        Static iRunnr As Int16
        Dim loopzaehler As Int16
        Dim tmpStr As String
        Dim zielanzahl As Int16
        Dim x As Int16
        Dim tmpByte As Byte

        IsRunning = True
        Try
            locFehlerNR = 1
            ' The first job for a station creates its client. NoDelay sends the small frames at
            ' once instead of holding them back.
            If SK(gAuftrag.Station).Status = 0 Then
                SK(gAuftrag.Station).SK = New TcpClient()
                SK(gAuftrag.Station).Status = NOT_CONN

                SK(gAuftrag.Station).SK.NoDelay = True

            End If
            locFehlerNR = 2
            If SK(gAuftrag.Station).Status = NOT_CONN Then
                Try
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "try connected to " & SK(gAuftrag.Station).Adresse, 0, MyArray)
                    locFehlerNR = 3
                    ' The address must be a literal IP, because IPAddress.Parse does no name
                    ' lookup. A bad address or a refused connect lands in the Catch below.
                    SK(gAuftrag.Station).SK.Connect(IPAddress.Parse(SK(gAuftrag.Station).Adresse), IBHLINK_PORT)

                    SK(gAuftrag.Station).Status = CONN_FAILED
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & SK(gAuftrag.Station).Adresse, 0, MyArray)
                    End If
                Catch
                    ' Falling back to NOT_CONN makes the next job retry the connect with the same
                    ' client.
                    SK(gAuftrag.Station).Status = NOT_CONN
                    IsRunning = False
                    Ergebnis = ""
                    locFehlerNR = 4
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & SK(gAuftrag.Station).Adresse, &H2710, MyArray)
                    Exit Sub
                End Try
            End If

            ' A fresh connection moves 2, 3, 4 here. A slot already at 4 from an earlier job
            ' passes through unchanged.
            If SK(gAuftrag.Station).Status = CONN_FAILED Then SK(gAuftrag.Station).Status = RW_FAILED
            If SK(gAuftrag.Station).Status = RW_FAILED Then SK(gAuftrag.Station).Status = 4
            locFehlerNR = 5
            If SK(gAuftrag.Station).Status = 4 Then
                Try
                    ch = SK(gAuftrag.Station).SK.GetStream
                    locFehlerNR = 6

                Catch e As Exception
                    Ergebnis = e.Message
                    IsRunning = False
                    locFehlerNR = 91
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & "GETSTREAM:" & Ergebnis, 10000 + locFehlerNR, MyArray)
                    Ergebnis = ""
                    ' Closing and setting status 0 makes the next job create a new client.
                    SK(gAuftrag.Station).SK.Close()
                    SK(gAuftrag.Station).Status = 0
                    Exit Sub
                End Try

                locFehlerNR = 20
                ' MSB ...
                Anzahl3 = &H6E
                ' One frame carries at most 110 words. A larger job is refused with error 10000
                ' and never gets DRANETRA_AuftragFertig.
                If gAuftrag.Anzahl > Anzahl3 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "BLOCKSIZE MUST BE 110 WORDS ONLY  ", 10000, MyArray)
                    IsRunning = False
                    Ergebnis = ""
                    Exit Sub
                    For f2 = 1 To gAuftrag.Anzahl \ Anzahl3 + 1
                        System.Threading.Thread.Sleep(30)
                        ch = SK(gAuftrag.Station).SK.GetStream
                        locFehlerNR = 23
                        Offset2 = gAuftrag.Offset + (f2 - 1) * Anzahl3 * 2
                        GR = gAuftrag.Offset + (f2 - 1) * Anzahl3
                        Anzahl2 = Anzahl3
                        bLenOK = False

                        Select Case gAuftrag.Auftragstyp
                            Case 2
                                ' +++++++++++++++++++++++
                                ZielLaenge = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, Offset2, Anzahl2, Daten)

                                ' Antortlänge:
                                GlbAnzahl = Anzahl2 * 2 + 25
                                z2 = 500
                                locFehlerNR = 24
                            Case 3
                                ' +++++++++++++++++++++++
                                ZielLaenge = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, Offset2, Anzahl2, Daten)
                                For i = 1 To Anzahl2
                                    I2B(MyArray(29 + i + GR), Daten(36 + ((i - 1) * 2)), Daten(35 + ((i - 1) * 2)))
                                Next i

                                ZielLaenge = ZielLaenge + (2 * Anzahl2)
                                ' Antortlänge:
                                GlbAnzahl = 22
                                z2 = 200
                                locFehlerNR = 25
                        End Select
                        locFehlerNR = 26
                        If DebugMode Then
                            tmpStr = "[" & f2.ToString & "]" & "-> "
                            For i = 1 To ZielLaenge
                                tmpStr = tmpStr & Hex(Daten(i - 1)) & ";"
                            Next i
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpStr, -2, MyArray)
                        End If
                        ch.Write(Daten, 0, ZielLaenge)
                        For M = 0 To 1024
                            Daten(M) = 0
                        Next M
                        i = 0

                        j = System.Environment.TickCount() + 0
                        d = System.Environment.TickCount() + 0
                        loopzaehler = 0
                        locFehlerNR = 27
                        Do Until bLenOK
                            If d > (j + z2) Then
                                bLenOK = True
                            End If
                            If loopzaehler >= Anzahlerwarte Then
                                bLenOK = True
                            End If

                            d = System.Environment.TickCount() + 0
                            Sleep(1)

                            If ch.DataAvailable Then
                                i = ch.Read(Daten, loopzaehler, Daten.Length)
                                loopzaehler = loopzaehler + i
                            End If
                        Loop
                        locFehlerNR = 28
                        z2 = d - j
                        locFehlerNR = 2
                        If loopzaehler > 0 Then
                            ' TEXTA HEX-Stream ausgeben ...
                            If DebugMode Then
                                tmpStr = "{" & f2.ToString & "}" & loopzaehler.ToString & "<- "
                                For i = 0 To loopzaehler - 1
                                    tmpStr = tmpStr & Hex(Daten(i)) & ";"
                                Next i
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpStr, -2, MyArray)
                            End If

                            ' test für SPS-end-error
                            If (loopzaehler = 16) Then
                                tmpByte = Daten(5)
                                Select Case tmpByte
                                    Case 0
                                    Case Else
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SPS-ERROR  ", 10000 + Daten(5), MyArray)
                                        IsRunning = False
                                        Ergebnis = ""
                                        Exit Sub
                                End Select
                            End If

                            ' Daten Kopieren
                            Select Case gAuftrag.Auftragstyp
                                Case 2
                                    x = 0
                                    For i = 17 To loopzaehler - 1 Step 2
                                        MyArray(30 + x + GR) = B2I(Daten(i), Daten(i + 1))
                                        x = x + 1
                                    Next i
                                    locFehlerNR = 31
                                    bLenOK = True
                                Case 3
                                    bLenOK = True
                            End Select
                        End If
                        If bLenOK Then
                            Schreiberror = False
                            locFehlerNR = 35
                        Else
                            Schreiberror = True
                            locFehlerNR = 36
                        End If
                    Next f2
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV


                    MyArray(25) = gAuftrag.Anzahl
                    IsRunning = False
                    Ergebnis = ""
                    locFehlerNR = 39
                    If Not Schreiberror Then
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Auftrag fertig", 0, MyArray)
                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpStr, 10000 + locFehlerNR, MyArray)
                    End If
                    Exit Sub

                Else    ' Anzahl3 > gAuftrag.Anzahl 
                End If

                ' kein SB
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        locFehlerNR = 41
                        ' Example: a 10-word read sends 16 bytes and expects 16 + 20 = 36 back.
                        ZielLaenge = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Daten)

                        ' Antortlänge:
                        Anzahlerwarte = 16 + gAuftrag.Anzahl * 2
                    Case 3
                        locFehlerNR = 42
                        ' +++++++++++++++++++++++
                        ZielLaenge = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Daten)
                        GR = 0
                        ' Kopieren
                        For i = 1 To gAuftrag.Anzahl
                            ' Data words follow the 16-byte header, high byte first. For example
                            ' MyArray(30) = 300 puts &H01 in Daten(16) and &H2C in Daten(17).
                            I2B(MyArray(29 + i), Daten(17 + GR + ((i - 1) * 2)), Daten(16 + GR + ((i - 1) * 2)))
                        Next i

                        ' Example: 3 words give 16 + 6 = 22 bytes to send.
                        ZielLaenge = ZielLaenge + (2 * gAuftrag.Anzahl)

                        ' Antortlänge:
                        GlbAnzahl = 22
                        ' A write confirmation is only the 16-byte header, replacing the 16 + 2
                        ' per word that schreibauftrag set.
                        Anzahlerwarte = 16
                End Select

                ' +++++++++++++++++++++++
                locFehlerNR = 429
                ' Bytes left over from an earlier job are read into a throwaway buffer so they are
                ' not taken as the start of this reply. Daten, which holds the request, is
                ' untouched.
                Do While ch.DataAvailable
                    tReadbyte = ch.Read(New Byte(Daten.Length - 1) {}, 0, Daten.Length)
                Loop
                If DebugMode Then
                    locFehlerNR = 43
                    tmpStr = "-> "
                    tmpStr = tmpStr & "[" & ZielLaenge.ToString & "] "
                    For i = 1 To ZielLaenge
                        tmpStr = tmpStr & Hex(Daten(i - 1)) & ";"
                    Next i
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpStr, -2, MyArray)
                End If

                locFehlerNR = 44
                ch.Write(Daten, 0, ZielLaenge)
                Dim tmpMSG As String
                tmpMSG = String.Empty

                If gAuftrag.Auftragstyp = 3 Then
                    z2 = 200
                Else
                    z2 = 500
                End If
                locFehlerNR = 45
                Dim BytesRead As Integer
                BytesRead = 0
                j = System.Environment.TickCount() + 0
                loopzaehler = 0
                ' The timeout counts wall-clock seconds. p holds the current second, each change
                ' adds one, and the loop ends when the count exceeds 1 + Fehlertoleranz. With
                ' Fehlertoleranz at 1 that is the third change, 2 to 3 seconds after sending.
                p = System.DateTime.Now.Second
                Dim wartezykluszaehler As Integer
                Do Until bLenOK
                    If p <> System.DateTime.Now.Second Then
                        p = System.DateTime.Now.Second
                        wartezykluszaehler = wartezykluszaehler + 1
                        If wartezykluszaehler > (1 + Fehlertoleranz) Then
                            bLenOK = True
                        End If
                    End If
                    If loopzaehler >= Anzahlerwarte Then
                        bLenOK = True
                    End If
                    If loopzaehler > 0 Then
                        If DebugMode Then
                            locFehlerNR = 43
                            tmpStr = "<- "
                            Dim t As Int16
                            tmpStr = tmpStr & "[" & loopzaehler.ToString & " / " & Anzahlerwarte.ToString & "] "
                            For t = 1 To loopzaehler
                                tmpStr = tmpStr & Hex(Daten(t - 1)) & ";"
                            Next t
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpStr, -2, MyArray)
                        End If
                    End If
                    ' test für SPS-end-error
                    If (loopzaehler = 16) Then
                        tmpByte = Daten(5)
                        Select Case tmpByte
                            Case 0
                            Case Else
                                locFehlerNR = 46
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SPS-ERROR  ", 10000 + Daten(5), MyArray)
                                IsRunning = False
                                Ergebnis = ""
                                Exit Sub
                        End Select
                    End If

                    d = System.Environment.TickCount() + 0
                    Sleep(1)

                    If ch.DataAvailable Then
                        locFehlerNR = 47
                        ' MSB ...
                        If loopzaehler > -1 AndAlso Daten.Length > 0 Then
                            Try

                                BytesRead = ch.Read(Daten, loopzaehler, Daten.Length - loopzaehler)
                                If (BytesRead > 0) Then
                                    loopzaehler = loopzaehler + BytesRead
                                End If
                            Catch ex As Exception
                                ' A read exception is only logged. The loop keeps waiting until
                                ' the byte count or the timeout ends it.
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, loopzaehler.ToString & "/" & Daten.Length.ToString & "  line " & locFehlerNR.ToString & " ex GetStream: " & ex.ToString, -2, MyArray)
                            End Try

                        End If
                    End If
                Loop

                z2 = d - j
                locFehlerNR = 2
                ch = Nothing

                ' Test OK:
                If loopzaehler >= Anzahlerwarte Then
                    locFehlerNR = 48
                    ' Test auf Fehler:
                    locFehlerNR = 49
                    ' A full-length reply can still carry a refusal in byte 5, which is reported
                    ' the same way as a bare header.
                    tmpByte = Daten(5)
                    Select Case tmpByte
                        Case 0
                        Case Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SPS-ERROR  ", 10000 + Daten(5), MyArray)
                            IsRunning = False
                            Ergebnis = ""
                            Exit Sub
                    End Select

                    If gAuftrag.Auftragstyp = 2 Then
                        ' Puts the job's words 13, 14 and 25 back into MyArray before the
                        ' callback.
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        IsRunning = False
                        Ergebnis = ""

                        x = 0
                        zielanzahl = 16


                        locFehlerNR = 50

                        ' A read reply that is only the 16-byte header carries no data and is
                        ' reported as a wrong DB, offset or length. A 0-word read always ends
                        ' here, since it expects exactly 16 bytes.
                        If zielanzahl = loopzaehler Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SPS-ERROR - DB/Offset/Length wrong", 10000, MyArray)
                            Exit Sub
                        End If

                        ' Each word is two reply bytes, high first, taken from byte 16 on. For
                        ' example a 36-byte reply to a 10-word read fills MyArray(30..39). Copying
                        ' stops at Anzahl words or at the end of either array.
                        For i = zielanzahl To loopzaehler - 1 Step 2
                            If x >= gAuftrag.Anzahl OrElse 30 + x > UBound(MyArray) OrElse i + 1 > UBound(Daten) Then Exit For
                            MyArray(30 + x) = B2I(Daten(i), Daten(i + 1))
                            x = x + 1
                        Next i

                        locFehlerNR = 52
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " LeseAuftrag fertig", 0, MyArray)

                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub

                    Else
                        ' WR-Train
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl
                        IsRunning = False
                        Ergebnis = ""
                        locFehlerNR = 53
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " SchreibAuftrag fertig", 0, MyArray)
                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                    End If
                Else ' if loopzaehler < Anzahlerwarte
                    ' A short read reply is reported as error 10055 with an empty text.
                    If gAuftrag.Auftragstyp = 2 Then

                        IsRunning = False
                        Ergebnis = ""
                        locFehlerNR = 55
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmpMSG, 10000 + locFehlerNR, MyArray)
                        Exit Sub
                    ElseIf gAuftrag.Auftragstyp = 3 Then

                        ' A write whose confirmation did not fully arrive in time is still
                        ' reported as finished.
                        IsRunning = False
                        Ergebnis = ""
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                    End If
                End If
            End If
        Catch e As Exception
            ' Any other exception is reported as 10000 plus the last step reached, and the slot
            ' goes back to 0 so the next job reconnects.
            Ergebnis = e.Message
            IsRunning = False
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + locFehlerNR, MyArray)
            Ergebnis = ""
            If SK(gAuftrag.Station).Status <> 0 Then SK(gAuftrag.Station).SK.Close()
            SK(gAuftrag.Station).Status = 0
            Exit Sub
        End Try

        ' Reached only when the job type is neither 2 nor 3 and the reply stayed short. The slot
        ' returns to NOT_CONN.
        IsRunning = False
        Ergebnis = ""
        SK(gAuftrag.Station).Status = NOT_CONN

    End Sub

    ''' <summary>
    ''' Joins two bytes into a signed word with Byte1 as the high byte. BitConverter reads
    ''' little-endian on the usual .NET platforms, hence the swap. Examples: B2I(&amp;H01, &amp;H2C)
    ''' = 300 and B2I(&amp;HFF, &amp;HFF) = -1.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim Bytes(2) As Byte

        Bytes(0) = Byte2
        Bytes(1) = Byte1
        B2I = BitConverter.ToInt16(Bytes, 0)
    End Function

    ''' <summary>
    ''' Splits a word so that bWert1 gets the low byte and bWert2 the high byte, since BitConverter
    ''' writes little-endian. GoForGold passes the odd frame byte as bWert1, which gives high-first
    ''' order in the frame.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim Bytes(2) As Byte

        Bytes = BitConverter.GetBytes(iWert)
        bWert1 = Bytes(0)
        bWert2 = Bytes(1)
    End Sub

    ''' <summary>
    ''' Fills the 16-byte read header in Daten, sets Anzahlerwarte and returns the frame length 16.
    ''' Byte layout: 0 to 3 are task, host, size and message number; 5 is confirmation; 6 is the
    ''' function; 8 is the station; 9 to 12 hold area and offset; 13 is the byte count; 15 is the
    ''' read flag.
    ''' </summary>
    Public Function Leseauftrag(ByVal Station As Int16, ByVal DBNR As Int16, ByVal Offset As Int16, ByVal anzahl As Int16, ByRef Daten() As Byte) As Int16
        ' Clamped to 110 words so the byte count in byte 13 fits in a byte.
        If anzahl > &H6E Then
            anzahl = &H6E
        End If
        Anzahlerwarte = 16 + anzahl * 2
        Daten(0) = MPI_TASK
        Daten(1) = HOST
        Daten(2) = MSG_SIZE
        MessageNR = MessageNR + 1
        If MessageNR = &HFF Then MessageNR = 0
        Daten(3) = MessageNR

        ' Datenbereich: &H10 bis &HFFF

        ' Bufferlaenge:
        Daten(4) = 0

        ' confirmation:
        Daten(5) = 0

        ' Datenbereich:
        Daten(11) = GetHighByte(Offset)
        ' For marker, I/O, timer and counter areas the offset goes high byte to 11 and low byte to
        ' 12. The data-block case below moves its high byte to 9 and puts the block number in 10
        ' and 11.
        Daten(12) = GetLowByte(Offset)

        ' Bereich:
        Select Case DBNR
            Case &H7530
                Daten(6) = MPI_READ_WRITE_M
            Case &H7531
                Daten(6) = MPI_READ_WRITE_IO
                ' Byte 9 picks the I/O side: 0 for inputs and 1 for outputs, the values of
                ' INPUT_AREA and OUTPUT_AREA.
                Daten(9) = 0
                Daten(10) = 0
            Case &H7532
                Daten(6) = MPI_READ_WRITE_IO
                Daten(9) = 1
                Daten(10) = 0
            Case &H7533
                Daten(6) = MPI_READ_WRITE_TIM
            Case &H7534
                Daten(6) = MPI_READ_WRITE_CNT
            Case Else
                Daten(6) = MPI_READ_WRITE_DB
                ' Example: DBNR 5 with Offset 300 gives bytes 9 to 12 = &H01, &H05, &H00, &H2C.
                Daten(10) = GetLowByte(DBNR)
                Daten(11) = GetHighByte(DBNR)
                Daten(12) = GetLowByte(Offset)
                Daten(9) = GetHighByte(Offset)
        End Select
        ' Station NR-MSB
        Daten(7) = 0

        ' Station NR-LSB
        Daten(8) = SK(Station).MPI_NR

        ' read-block-len:
        Daten(13) = anzahl
        Daten(14) = TASK_TDT_UINT16

        ' data-len:
        Daten(13) = anzahl * 2
        Daten(14) = TASK_TDT_UINT8

        ' read/write-flag:
        Daten(15) = TASK_TFC_READ
        Leseauftrag = &H10
    End Function

    ''' <summary>
    ''' Formats t as four hex digits and parses the first two back: 300 becomes "012C", giving
    ''' &amp;H01. Negative values go through two's complement: -1 becomes "FFFF", giving &amp;HFF.
    ''' </summary>
    Public Function GetHighByte(ByVal t As Int16) As Byte
        Dim tmpStr As String
        tmpStr = "0000"
        tmpStr = Right(tmpStr & Hex(t), 4)
        GetHighByte = "&H" & Mid(tmpStr, 1, 2)
    End Function

    ''' <summary>
    ''' Same as GetHighByte but takes the last two digits: 300 becomes "012C", giving &amp;H2C.
    ''' </summary>
    Public Function GetLowByte(ByVal t As Int16) As Byte
        Dim tmpStr As String
        tmpStr = "0000"
        tmpStr = Right(tmpStr & Hex(t), 4)
        GetLowByte = "&H" & Mid(tmpStr, 3, 2)
    End Function

    ''' <summary>
    ''' Builds the same header as Leseauftrag, with the write flag and byte 2 grown by 2 per data
    ''' word. It appends no data; GoForGold copies the words after the header and adds their length.
    ''' Daten is ByVal, but an array is a reference, so the header lands in the caller's buffer.
    ''' There is no 110-word clamp here, because GoForGold refuses larger jobs first.
    ''' </summary>
    Public Function schreibauftrag(ByVal Station As Int16, ByVal DBNR As Int16, ByVal Offset As Int16, ByVal anzahl As Int16, ByVal Daten() As Byte) As Int16
        Anzahlerwarte = 16 + anzahl * 2

        Daten(0) = MPI_TASK
        Daten(1) = HOST
        ' Example: 3 words give 8 + 6 = 14.
        Daten(2) = MSG_SIZE + (2 * anzahl)

        MessageNR = MessageNR + 1
        If MessageNR = &HFF Then MessageNR = 0

        Daten(3) = MessageNR

        ' Datenbereich: &H10 bis &HFFF

        ' Bufferlaenge:
        Daten(4) = 0

        ' confirmation:
        Daten(5) = 0

        ' Datenbereich:
        Daten(11) = GetHighByte(Offset)
        Daten(12) = GetLowByte(Offset)

        ' Bereich:
        Select Case DBNR
            Case &H7530
                Daten(6) = MPI_READ_WRITE_M
            Case &H7531
                Daten(6) = MPI_READ_WRITE_IO
                Daten(9) = 0
                Daten(10) = 0
            Case &H7532
                Daten(6) = MPI_READ_WRITE_IO
                Daten(9) = 1
                Daten(10) = 0
            Case &H7533
                Daten(6) = MPI_READ_WRITE_TIM
            Case &H7534
                Daten(6) = MPI_READ_WRITE_CNT
            Case Else
                Daten(6) = MPI_READ_WRITE_DB
                Daten(10) = GetLowByte(DBNR)
                Daten(11) = GetHighByte(DBNR)
                Daten(12) = GetLowByte(Offset)
                Daten(9) = GetHighByte(Offset)
        End Select

        ' Station NR-MSB
        Daten(7) = 0

        ' Station NR-LSB
        Daten(8) = SK(Station).MPI_NR

        ' data-len:
        Daten(13) = anzahl * 2
        Daten(14) = TASK_TDT_UINT8

        ' read/write-flag:
        Daten(15) = TASK_TFC_WRITE
        schreibauftrag = &H10

    End Function

    ''' <summary>
    ''' Shows bytes iStart..iStop as hex, separated by ";", in a critical message box titled
    ''' Meldung. It blocks until the box is closed.
    ''' </summary>
    Public Sub ShowHexString(ByVal Meldung As String, ByRef Datas() As Byte, ByVal iStart As Int16, ByVal iStop As Int16)
        Dim i As Integer
        Dim z As String
        For i = iStart To iStop
            z = z & Hex(Datas(i)) & ";"
        Next i
        MsgBox(z, MsgBoxStyle.Critical, Meldung)
    End Sub

    Public Sub New()
        ' The timer starts disabled. Only its Tick is wired here, and that leads back to
        ' GoForGold.
        AddHandler Timer1.Tick, AddressOf Timer1_event
    End Sub


    ''' <summary>
    ''' GoForGold calls this with 1 ms between polls so its reply loops do not spin.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' Processes pending Windows messages on the calling thread.
    ''' </summary>
    Public Sub Doevents()
        Application.DoEvents()
    End Sub
End Class
