' Drives a serial host-link channel for a host that calls it through iDRANETRA_Type and gets
' answers back through the iDRANETRA_Status callback. DRANETRA_INIT copies settings from a Short
' array into the SerialPort, or selects a mode with no port, and starts one background loop that
' polls received bytes into bBuffer. DRANETRA_Auftrag copies one job into gAuftrag and MyArray and
' runs GoForGold. GoForGold answers by filling the shared MyArray and calling
' DRANETRA_AuftragFertig or DRANETRA_Fehler. A STATUS job starts a second thread that reports the
' connection state after about five seconds, and DRANETRA_Beenden stops the polling loop, cuts
' that wait short and closes the port.
Imports Schnittstellen

Public Class DRANETRA_Type
    Implements iDRANETRA_Type
    Dim Fertig As Boolean = False

    Dim m_DRANETRA_Status As iDRANETRA_Status

    Dim FlagErrorStatusAktiv As Boolean
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure
    Public FehlerStation(256) As FehlerStationType

    ''' <summary>
    ''' Connection state carried in status reports: ConnectionError turns False into 0 and True into
    ''' 1 in MyArray(30), and GoForGold resets it to False when a status round starts and on any
    ''' error.
    ''' </summary>
    Private pStatus As Boolean = False

    ''' <summary>
    ''' Only one status thread runs at a time: GoForGold sets this flag when it starts
    ''' Thread_ConnectionError, and that thread clears it when done. StatusGR and Statuspv hold the
    ''' GR/PV of the last STATUS job, -1 until one arrives, and go into every status report.
    ''' </summary>
    Private Event_Status_Enabled As Boolean = False
    Private StatusGR As Integer = -1
    Private Statuspv As Integer = -1
    Private Event_Status As System.Threading.Thread

    ''' <summary>
    ''' Shared answer buffer of 301 Shorts passed to every host callback; jobs copy their input into
    ''' it, and GoForGold and ConnectionError overwrite slots 1, 13, 14, 25 and 30 with the answer.
    ''' </summary>
    Private MyArray(300) As Int16


    Public Sub New()
    End Sub

#Region "External interfaces"

    Public WithEvents SerialPort As New System.IO.Ports.SerialPort

    ''' <summary>
    ''' Receive buffer of 1025 bytes filled by GetBuffer; bAnzahl counts the bytes held and is
    ''' capped at the buffer length, and only LeereBuffer sets it back to zero.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public SERBuffer(1024) As Byte
    Public SerbAnzahl As Integer
    Public bAnzahl As Integer
    Dim SK_Status(255) As Short

    ''' <summary>
    ''' Must be set before any job runs: GoForGold, ConnectionError and the debug error handler call
    ''' it directly, and only the catch in DRANETRA_Auftrag checks it for Nothing.
    ''' </summary>
    Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Set(ByVal value As iDRANETRA_Status)
            m_DRANETRA_Status = value
        End Set
        Get
            Return m_DRANETRA_Status
        End Get

    End Property

    ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' True when iVKKInit(7) is 1: no port is opened, nothing is read or written, and jobs are
    ''' answered from MyArray alone.
    ''' </summary>
    Private m_Modus As Boolean = False

#End Region

#Region "External Access"

    ''' <summary>
    ''' Reports its result in iVKKInit(9): 0 for success, 1000 for a COM number outside 1 to 99,
    ''' 10012 for an unknown baud code (with iVKKInit(0) cleared), and 1007 when the port stays
    ''' closed. Early exits return before the polling thread is started.
    ''' </summary>
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        Static EVENT_STARTED As Boolean
        Try
            m_KanalNR = KanalNR

            ' This bit only turns debug mode on; each later job sets or clears it from
            ' iVKKDat(29).
            If (iVKKInit(19) And &H1) Then
                DebugMode = True
            End If

            ' Stored as iVKKInit(4) plus one, so 0 gives 1.
            Fehlertoleranz = iVKKInit(4) + 1
            If iVKKInit(7) = 1 Then

                m_Modus = True
                iVKKInit(9) = 0

            Else
                m_Modus = False
                If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                    iVKKInit(9) = 1000
                    Exit Sub
                End If

                ' For example, iVKKInit(1) = 3 selects COM3.
                SerialPort.PortName = "COM" & iVKKInit(1).ToString
                If SerialPort.IsOpen Then SerialPort.Close()
                ' Defaults of 19200 baud, even parity, 7 data bits and two stop bits. On every
                ' path that reaches Open, the Select and the bit tests below overwrite all of
                ' them.
                SerialPort.BaudRate = 19200
                SerialPort.Parity = IO.Ports.Parity.Even
                SerialPort.DataBits = 7
                SerialPort.StopBits = IO.Ports.StopBits.Two
                SerialPort.Handshake = IO.Ports.Handshake.None

                ' iVKKInit(5) carries the baud rate divided by ten and truncated: 960 selects
                ' 9600, and 11 selects 110.
                Select Case iVKKInit(5)
                    Case 11
                        SerialPort.BaudRate = 110
                    Case 30
                        SerialPort.BaudRate = 300
                    Case 60
                        SerialPort.BaudRate = 600
                    Case 120
                        SerialPort.BaudRate = 1200
                    Case 240
                        SerialPort.BaudRate = 2400
                    Case 960
                        SerialPort.BaudRate = 9600
                    Case 1440
                        SerialPort.BaudRate = 14400
                    Case 1920
                        SerialPort.BaudRate = 19200
                    Case 3840
                        SerialPort.BaudRate = 38400
                    Case 5760
                        SerialPort.BaudRate = 57600
                    Case 11520
                        SerialPort.BaudRate = 115200
                    Case Else
                        iVKKInit(0) = 0
                        iVKKInit(9) = 10012
                        Exit Sub

                End Select

                ' Bits of iVKKInit(6): 4 turns parity on and 8 then picks odd over even, 1 picks 7
                ' data bits over 8, and 2 picks two stop bits over one. For example, 7 gives even
                ' parity, 7 data bits and two stop bits; 0 gives 8N1.
                If iVKKInit(6) And 4 Then

                    If iVKKInit(6) And 8 Then

                        SerialPort.Parity = IO.Ports.Parity.Odd
                    Else
                        SerialPort.Parity = IO.Ports.Parity.Even
                    End If

                Else
                    SerialPort.Parity = IO.Ports.Parity.None
                End If

                If iVKKInit(6) And 1 Then
                    SerialPort.DataBits = 7
                Else
                    SerialPort.DataBits = 8
                End If

                If iVKKInit(6) And 2 Then
                    SerialPort.StopBits = IO.Ports.StopBits.Two
                Else
                    SerialPort.StopBits = IO.Ports.StopBits.One
                End If

                SerialPort.WriteBufferSize = 640
                SerialPort.ReadBufferSize = 640

                SerialPort.DiscardNull = False

                ' Cleared before Open, so only the IsOpen check or the catch can set an error from
                ' here on.
                iVKKInit(9) = 0
                SerialPort.Open()
                If SerialPort.IsOpen = False Then
                    iVKKInit(9) = 1007
                Else
                    SerialPort.RtsEnable = True
                    SerialPort.DtrEnable = True
                End If

            End If

            ' The static flag is kept per instance, so the polling thread is started only once.
            ' Later calls reconfigure the port but never start the thread again, not even after
            ' DRANETRA_Beenden.
            If EVENT_STARTED Then Exit Sub
            EVENT_STARTED = True


            EVENT_THREAD_beenden = False

            EVENT_THREAD = New System.Threading.Thread(AddressOf Event_Bearbeiten)
            EVENT_THREAD.Start()



        Catch ex As Exception
            Dim meldung As String = ""
            meldung = ex.ToString()
            meldung &= " "
            ' Only in serial mode, and only when the port is still closed, is an exception
            ' reported as 1007; other exceptions leave iVKKInit(9) as it was.
            If Not m_Modus AndAlso Not SerialPort.IsOpen Then iVKKInit(9) = 1007
        End Try
    End Sub


    ''' <summary>
    ''' Waits two seconds, then every 100 ms pulls pending bytes into bBuffer (serial mode only) and
    ''' runs Analysiere_Buffer while bAnzahl is above zero. Exceptions in one pass are caught so the
    ''' loop keeps going; it ends only when EVENT_THREAD_beenden is set.
    ''' </summary>
    Public Sub Event_Bearbeiten()
        Dim cRetval As String
        Try
            Threading.Thread.Sleep(2000)
            Do Until EVENT_THREAD_beenden
                Try
                    Threading.Thread.Sleep(100)
                    If m_Modus Then

                    Else
                        GetBuffer()

                    End If

                    If bAnzahl > 0 Then Analysiere_Buffer()

                Catch ex As Exception
                    cRetval = ex.ToString()
                    cRetval = cRetval


                End Try
            Loop

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The job in progress; GoForGold reads gAuftrag and returns m_AuftragNR with its answer.
    ''' </summary>
    Private m_AuftragNR As Short
    Private gAuftrag As Auftrag_Structure

    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Runs one job on the caller's thread. iVKKDat maps onto gAuftrag (1 type, 13 GR, 14 PV, 15
    ''' VarTyp, 22 station, 23 data area, 24 offset, 25 count, 30 value), and then GoForGold answers
    ''' through the host callback. Any exception reaches the host as error 10009.
    ''' </summary>
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short _
                    , ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag

        ' This static hides the class field Fertig. A call that arrives while another is still
        ' inside GoForGold returns without doing anything; both the normal path and the error path
        ' clear it.
        Static Fertig As Boolean
        Dim l As Short
        Try
            If Fertig Then
                Exit Sub
            Else
                Fertig = True
            End If

            m_AuftragNR = AuftragNR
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
            gAuftrag.SendeString = ""
            gAuftrag.Wert = iVKKDat(30)

            gAuftrag.Auftragstyp = iVKKDat(1)
            ' Type 2 copies the first 30 words, and type 3 also copies the text words from index
            ' 30 on that GoForGold reads. Other types leave MyArray as the previous job left it.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    For l = 0 To 29
                        MyArray(l) = iVKKDat(l)
                    Next
                Case 3
                    ' Type 3 copies the whole array. MyArray has 301 elements, so a longer iVKKDat
                    ' throws, and the job ends with error 10009.
                    For l = 0 To UBound(iVKKDat)
                        MyArray(l) = iVKKDat(l)
                    Next
            End Select

            If (iVKKDat(29) And &H1) Then
                DebugMode = True
            Else
                DebugMode = False
            End If


            GoForGold()
            Fertig = False
        Catch ex As Exception
            Fertig = False
            If m_DRANETRA_Status IsNot Nothing Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.Message, 10009, MyArray)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Setting the flag ends the polling loop within about 100 ms and makes a running status thread
    ''' skip its remaining wait and its report.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try

            EVENT_THREAD_beenden = True

            If SerialPort.IsOpen Then SerialPort.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores a job in lAuftrag under its GlobalName only when the name is not empty and
    ''' AuffrischModus is 0, 1, 2, 5 or 7. The first job for a name stays; later jobs with the same
    ''' name do not replace it.
    ''' </summary>
    Public Sub CheckGlobalName(ByVal gauftrag As Auftrag_Structure)

        Dim tosave As Boolean
        If gauftrag.GlobalName.Length = 0 Then
            Exit Sub

        End If

        Select Case gauftrag.AuffrischModus
            Case 0, 1, 2, 5, 7 : Exit Select
            Case Else
                Exit Sub
        End Select

        tosave = True

        If lAuftrag.Count > 0 Then

            If lAuftrag.ContainsKey(gauftrag.GlobalName) Then
                tosave = False
            End If

        End If
        If tosave Then lAuftrag.Add(gauftrag.GlobalName, gauftrag)


    End Sub


    ''' <summary>
    ''' Returns the stored job, or a default structure with zero numbers and Nothing strings when
    ''' the name is not stored.
    ''' </summary>
    Private Function GetAuftrag(ByVal GlobalName As String) As Auftrag_Structure
        Dim retval As Auftrag_Structure
        If lAuftrag.Count > 0 Then

            If lAuftrag.ContainsKey(GlobalName) Then
                retval = lAuftrag.Item(GlobalName)
            End If

        End If
        Return retval
    End Function


    ''' <summary>
    ''' Takes one of four paths: a type-3 text write with VarTyp 6, an empty or REFRESH name, a
    ''' STATUS name, or any other name. Each path fills MyArray(13), (14) and (25) and calls
    ''' DRANETRA_AuftragFertig with m_AuftragNR. An exception goes to the host as error 10009,
    ''' followed by a status report with state 0.
    ''' </summary>
    Public Sub GoForGold()

        Timer1.Enabled = False

        Dim Anz1 As Integer
        Dim Anz2 As Integer
        Dim Anz3 As Integer

        Dim rcnt As Integer = 0
        Dim Typ As String
        Dim i As Integer

        Dim iVArray As Byte()

        Try

            Typ = ""

            i = 6850
            Dim csendebuffer(10240) As Byte

            If m_Modus Then

            Else
                ' In serial mode the port is opened again if it is closed, even after
                ' DRANETRA_Beenden closed it.
                If SerialPort.IsOpen = False Then SerialPort.Open()

            End If



            If gAuftrag.VarTyp = 6 And gAuftrag.Auftragstyp = 3 Then

                Dim wertvar As String
                wertvar = ""


                ' Each Short carries two characters, high byte first. On a little-endian machine
                ' GetBytes puts the low byte at index 0, so 16706 (&H4142) gives "A" then "B".
                ' Bytes up to 29 are dropped, so a zero pad byte adds nothing.
                For ix = 0 To (gAuftrag.Anzahl - 1)

                    Dim ibettt As Int16

                    ibettt = MyArray(30 + ix)
                    iVArray = System.BitConverter.GetBytes(ibettt)
                    If iVArray(1) > 29 Then wertvar &= Chr(iVArray(1))

                    If iVArray(0) > 29 Then wertvar &= Chr(iVArray(0))


                Next

                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Manuell W-> " & wertvar, -2, MyArray)
                gAuftrag.SendeString = wertvar

                ' Framed as STX, trimmed text, ETX. In the no-port mode nothing is sent, but the
                ' job still completes.
                wertvar = Chr(2).ToString & wertvar.Trim & Chr(3).ToString


                If m_Modus Then

                Else
                    SerialPort.Write(wertvar)
                End If

                ' The answer marks type 3 and echoes the requested count and GR/PV.
                MyArray(1) = 3
                MyArray(25) = gAuftrag.Anzahl
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Exit Sub
            End If

            ' An empty or REFRESH name sends nothing. It completes at once with type 2 and count
            ' 0, then polls the port once on this thread after a 1 ms pause.
            If gAuftrag.GlobalName.Length = 0 Or gAuftrag.GlobalName.ToUpper = "REFRESH" Then

                MyArray(1) = 2
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                If m_Modus Then

                Else
                    GetBuffer()

                End If

                If bAnzahl > 0 Then Analysiere_Buffer()

                Exit Sub
            End If

            ' The name check ignores case. STATUS always stores GR/PV for later reports. Only when
            ' no status thread is active does it send a VERSION? query, reset pStatus and start
            ' Thread_ConnectionError; another STATUS during that wait only updates GR/PV.
            If gAuftrag.GlobalName.ToUpper = "STATUS" Then
                StatusGR = gAuftrag.GR
                Statuspv = gAuftrag.PV
                If Event_Status_Enabled = False Then
                    pStatus = False
                    Event_Status_Enabled = True
                    Dim wertvar As String
                    wertvar = Chr(2).ToString & "VERSION?" & Chr(3).ToString

                    If m_Modus Then

                    Else
                        SerialPort.Write(wertvar)
                    End If
                    wertvar = ""
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Status Timer aktiviert", -2, MyArray)
                    Event_Status = New System.Threading.Thread(AddressOf Thread_ConnectionError)
                    Event_Status.Priority = Threading.ThreadPriority.Normal
                    Event_Status.Start()

                End If

                MyArray(1) = 2
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Ergebnis = ""
                Sleep(1)
                If m_Modus Then

                Else
                    GetBuffer()

                End If

                If bAnzahl > 0 Then Analysiere_Buffer()

                Exit Sub
            End If


            ' Any other name sends nothing and completes with count 0. MyArray(1) keeps its
            ' current value, which for job types 2 and 3 is the type copied from iVKKDat(1).
            MyArray(25) = 0

            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV



            ' sperre ausserkraft auftrag ist fertig.

            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Ergebnis = ""

        Catch ex As Exception
            Ergebnis = ex.Message
            ' The code is 10000 + 9 = 10009, and the message is prefixed with z1. pStatus is
            ' cleared, so the following ConnectionError reports state 0 with the stored STATUS
            ' GR/PV.
            Dim DB As Short = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + CInt(DB), MyArray)
            pStatus = False
            ConnectionError()

        End Try

    End Sub

#End Region
    Private z1 As Integer

#Region "Private Function"


    Dim Ergebnis As String
    Dim Fehlertoleranz As Integer

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    Private lAuftrag As New Hashtable

    ''' <summary>
    ''' Byte1 becomes the high byte: on a little-endian machine, B2I(&amp;H12, &amp;H34) fills
    ''' {&amp;H34, &amp;H12, 0}, and ToInt16 reads the first two bytes as &amp;H1234 = 4660. A Byte1
    ''' of &amp;H80 or more gives a negative result.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim vararray(2) As Byte
        vararray(0) = Byte2
        vararray(1) = Byte1
        Return System.BitConverter.ToInt16(vararray, 0)

    End Function

    ''' <summary>
    ''' Returns the bytes in the opposite order to B2I's parameters: on a little-endian machine,
    ''' 4660 gives bWert1 = &amp;H34 (low) and bWert2 = &amp;H12 (high). The array from Dim is
    ''' replaced by the two bytes that GetBytes returns.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim vararray(2) As Byte

        vararray = System.BitConverter.GetBytes(iWert)
        bWert1 = vararray(0)
        bWert2 = vararray(1)
    End Sub

    ''' <summary>
    ''' One job's parameters as read from iVKKDat. GlobalName picks the path in GoForGold and is the
    ''' key in lAuftrag; AuffrischModus decides whether CheckGlobalName stores the job.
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
        Dim Wert As Integer
    End Structure

    Private RefNR As Short
    Private GlbAnzahl As Short
    ''' <summary>
    ''' Hex gives uppercase digits without padding, so 10 becomes "0A". Values above 255 keep all
    ''' their digits, and a negative Integer gives eight digits, such as FFFFFFFF for -1.
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String

        On Error Resume Next

        Dim bstring As String
        bstring = Hex(b)
        If Len(bstring) < 2 Then bstring = "0" & bstring
        Return bstring

    End Function

    Public Sub Sleep(ByVal ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Set from iVKKInit(19) and replaced by each job from iVKKDat(29); the serial error handler
    ''' reads it.
    ''' </summary>
    Private DebugMode As Boolean


    Private AnzahlErwarte As Short

    Public Sub Analysiere_Buffer()

    End Sub


    ''' <summary>
    ''' Zeroes indices 0 to 1023 and resets bAnzahl, so the next GetBuffer appends from the start
    ''' again.
    ''' </summary>
    Public Sub LeereBuffer()
        Try
            Array.Clear(bBuffer, 0, 1024)
            bAnzahl = 0

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Converts one byte per character with Asc and CByte; an empty string gives an empty array. If
    ''' a character's code does not fit in a byte, CByte throws and the function returns Nothing.
    ''' </summary>
    Public Function String2Bytes(ByVal Instring As String) As Byte()
        Try
            Dim insl As Integer = Instring.Length
            Dim outbytes((insl - 1)) As Byte
            Dim [sByte] As Integer
            Dim pRueck As Integer
            For pRueck = 1 To insl
                [sByte] = Asc(Mid(Instring, pRueck, 1))
                outbytes(pRueck - 1) = CByte([sByte])
            Next
            Return outbytes

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends every byte the driver holds to bBuffer, starting at bAnzahl. A lock on bBuffer keeps
    ''' the background loop and a REFRESH or STATUS poll on the caller's thread from appending at
    ''' once. Bytes past the end are dropped: with bAnzahl at 1020 and 10 new bytes, indices 1020 to
    ''' 1024 are filled and bAnzahl becomes 1025, not 1030.
    ''' </summary>
    Private Sub GetBuffer()
        If SerialPort.IsOpen = False Then
            Exit Sub
        End If

        Dim buffer_length As Integer
        buffer_length = SerialPort.BytesToRead

        If buffer_length = 0 Then Exit Sub

        Dim Empfang((buffer_length - 1)) As Byte
        If buffer_length = 0 Then Exit Sub

        Dim bytes_read As Integer

        SyncLock bBuffer

            bytes_read = SerialPort.Read(Empfang, 0, buffer_length)
            If bytes_read > 0 Then
                Dim ix As Integer
                Dim i2 As Byte
                For ix = 0 To bytes_read - 1

                    Try
                        If bAnzahl + ix < bBuffer.Length Then

                            i2 = Empfang(ix)
                            bBuffer(bAnzahl + ix) = i2

                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try


                Next
                bAnzahl = bAnzahl + bytes_read
                If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length
            End If
        End SyncLock

        Analysiere_Buffer()
    End Sub
#End Region

#Region "Serial Port Events"

    ''' <summary>
    ''' Runs on the port's event thread. In debug mode it passes the error type to the host with
    ''' code 0, then pauses for 50 ms.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived

        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
        End If
        Sleep(50)
    End Sub


    ''' <summary>
    ''' Waits 500 times 10 ms, about five seconds, then sends one status report unless the channel
    ''' was stopped; once the stop flag is set, the remaining passes skip the sleep. Clearing
    ''' Event_Status_Enabled lets the next STATUS job start a new round.
    ''' </summary>
    Public Sub Thread_ConnectionError()
        For i = 1 To 500
            If EVENT_THREAD_beenden Then
            Else

                Threading.Thread.Sleep(10)

            End If

        Next
        If EVENT_THREAD_beenden Then
        Else
            ConnectionError()
        End If

        Event_Status_Enabled = False
    End Sub

    ''' <summary>
    ''' Builds a status answer in MyArray: type 2, one value, GR/PV from the last STATUS job, and
    ''' MyArray(30) set to 1 if pStatus is True, else 0. It goes to the host first as a notice with
    ''' code 0, then as a completed job numbered 0.
    ''' </summary>
    Public Sub ConnectionError()


        MyArray(1) = 2
        MyArray(25) = 1
        MyArray(13) = StatusGR
        MyArray(14) = Statuspv

        If pStatus = False Then

            MyArray(30) = 0
        Else
            MyArray(30) = 1

        End If

        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Status =" & pStatus.ToString, 0, MyArray)

        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, 0, MyArray)
        Ergebnis = ""
    End Sub


#End Region

    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed with every callback.
    ''' </summary>
    Dim m_KanalNR As Short
    Private Const Version As String = "OMRON HOST LINK 1.0.1"

    Private EVENT_THREAD As System.Threading.Thread
    ''' <summary>
    ''' Stop flag shared by the polling loop and the status thread. DRANETRA_Beenden sets it; it is
    ''' cleared only when the polling thread is first started.
    ''' </summary>
    Private EVENT_THREAD_beenden As Boolean = False

    ''' <summary>
    ''' GoForGold builds its frames with Chr(2) and Chr(3), which have the same values as STX and
    ''' ETX.
    ''' </summary>
    Private Const STX As Byte = 2
    Private Const ETX As Byte = 3
    Private Const EOT As Byte = 4
    Private Const ENQ As Byte = 5
    Private Const ACK As Byte = 6
    Private Const NAK As Byte = 21

    ''' <summary>
    ''' GoForGold disables this timer at the start of every job.
    ''' </summary>
    Public WithEvents Timer1 As New System.Windows.Forms.Timer

End Class
