' Serves one host channel with values read from a measuring hub over TCP port 23. The host calls
' DRANETRA_INIT once, then DRANETRA_Auftrag for each job. Each job's words are copied into MyArray
' and gAuftrag, and GoforGold runs the job synchronously: it answers built-in %%SYSTEM...%%
' variables directly, serves cached records, forces refreshes or exports to CSV. A refresh goes
' through Connect and one of the get...String functions, which frame a request with STX/ETX, read
' the hub's reply and may acknowledge it with an ACK frame. Results go back to the host through
' HostCallBack as 16-bit words from MyArray(30) on. Helpers record failures in the shared
' errorFlag and errorCode, which GoforGold reads for retries and the ErrorFlag/ErrorCode jobs
' return.
Imports System.Threading
Imports Schnittstellen

Public Class DRANETRA_Type
    Implements iDRANETRA_Type

    Private m_DRANETRA_Status As iDRANETRA_Status

#Region "Properties"

    ''' <summary>
    ''' Every completion, error and debug message goes through this object, so it must be set before
    ''' DRANETRA_INIT and before any job.
    ''' </summary>
    Public Property HostCallBack() As iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

#End Region

#Region "Attributes"

    ''' <summary>
    ''' The job's word block. DRANETRA_Auftrag copies the host's words in, GoforGold writes results
    ''' from index 30 on, and the whole array goes back with every callback. It holds 301 words,
    ''' indices 0 to 300, so a job array may not be longer than that.
    ''' </summary>
    Private MyArray(300) As Short
    Private incoming(300) As Short
    Private m_AuftragNR As Short
    Private Const Version As String = "v1.0.1 LumaSense EZHub TN TCP"
    Private m_KanalNR As Short
    Public initDone As Boolean = False
    Private errorFlag As Boolean = False
    Private errorCode As Short = 0
    ''' <summary>
    ''' Attempt counter for the current job. DRANETRA_Auftrag resets it to 1, GoforGold raises it
    ''' before each rerun, and it is compared with Fehlertoleranz to decide when to give up.
    ''' </summary>
    Private retry As Short = 1 'number of retries on error
    ''' <summary>
    ''' Age in minutes after which a cached Guide, Guide Rates or Guide Ratios record is fetched
    ''' again. The %%SYSTEM.AutoUpdateIntervall%% job sets it, and a value of 0 falls back to 5.
    ''' </summary>
    Private updateIntervall As Integer = 5 'updateintervall in minutes
    ''' <summary>
    ''' Last accepted record for each data area. These persist across jobs and are replaced only
    ''' when a fresh fetch returns the job's station ID with no error flagged. Their timeStamp
    ''' starts at the DateTime default, so an area never filled before is fetched on its first GET.
    ''' </summary>
    Private GuideMeasurments As LastMeasurment
    Private GuideRates As LastGuideRates
    Private GuideRatios As LastGuideRatios
    Private TRFIndicator As LastTRFIndicator
    ''' <summary>
    ''' Connection opened anew by Connect for every fetch and shared by the request, reply and
    ''' acknowledgement code. GoforGold closes it after the job's main switch.
    ''' </summary>
    Private TCPClient As System.Net.Sockets.TcpClient
    Private Stream As System.Net.Sockets.NetworkStream
    ''' <summary>
    ''' Folder for CSV exports, put in front of the file name as it stands by writeToCSV. The
    ''' %%SYSTEM.ExportPathCSV%% job reads and sets it.
    ''' </summary>
    Private CSV_Path As String = "C:\\Temp\"
    ''' <summary>
    ''' Number of attempts per GET job, set in DRANETRA_INIT.
    ''' </summary>
    Private Fehlertoleranz As Short

    ''' <summary>
    ''' Only its Enabled state is checked, as part of the job guard in DRANETRA_Auftrag.
    ''' </summary>
    Private Timer1 As New System.Windows.Forms.Timer()
    Private z1 As Integer
    ''' <summary>
    ''' Compared with the empty string in the job guard and cleared in GoforGold's Finally.
    ''' </summary>
    Private Ergebnis As String
    Private Zeit0 As Long
    Private Zeile As Short
    Private Counter As Integer = 0
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    Private gAuftrag As Auftrag_Structure
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    Private BinNochDran As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Prepares the channel: stores the channel number used in every callback, clears the busy
    ''' flags and derives the attempt limit. HostCallBack must be set first, because the debug
    ''' message here may go through it.
    ''' </summary>
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Init
        m_KanalNR = KanalNR
        ' Bit 0 of word 19 turns on DebugMode, which reports progress as DRANETRA_Fehler calls with
        ' code 0.
        If (iVKKInit(19) And &H1) <> 0 Then
            DebugMode = True
        End If
        ' Word 9 of the init block is cleared in the caller's array. Arrays are reference types,
        ' so the host sees the 0.
        iVKKInit(9) = 0
        IsRunning = False
        BinNochDran = False
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        ' Word 4 is the number of extra attempts: 0 gives one attempt per GET, and 2 gives three.
        Fehlertoleranz = iVKKInit(4) + 1
    End Sub

    ''' <summary>
    ''' Accepts a job only while no other is pending (Timer1 off and Ergebnis empty); otherwise it
    ''' returns without any callback. Station, data area, offset and count come from words 22 to 25,
    ''' and the job type from word 1 (2 reads, 3 writes). The name strings select the built-in
    ''' system variables.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, sServerName As String,
                           sTopicName As String, sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        If Not Timer1.Enabled And Ergebnis = "" Then
            m_AuftragNR = AuftragNR
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.Auftragstyp = iVKKDat(1)

            ' The whole host array is copied, so the callback returns the job's own words
            ' unchanged except where GoforGold writes results. If UBound(iVKKDat) is above 300,
            ' this line throws IndexOutOfRangeException to the caller.
            For I As Short = 0 To UBound(iVKKDat)
                MyArray(I) = iVKKDat(I)
            Next
            ' Bit 0 of word 29 switches debug messages for each job, overriding what DRANETRA_INIT
            ' set.
            If (iVKKDat(29) And &H1) <> 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If
            Zeit0 = Environment.TickCount

            ' The retry count starts fresh with every job, and so does the error state, except
            ' for the jobs that read it.
            retry = 1
            If Not (gAuftrag.Auftragstyp = 2 And (gAuftrag.GlobalName = "%%SYSTEM.ErrorFlag%%" Or gAuftrag.GlobalName = "%%SYSTEM.ErrorCode%%")) Then
                errorFlag = False
                errorCode = 0
            End If
            ' GoforGold runs on the caller's thread, so any completion or error callback arrives
            ' before DRANETRA_Auftrag returns.
            GoforGold()
        End If
        BinNochDran = False

    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try

        Catch objException As ThreadAbortException
        Catch objException As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs one host job to the end and reports it through DRANETRA_AuftragFertig or DRANETRA_Fehler. Exit
    ''' Sub inside the Try still runs Finally, so IsRunning and Ergebnis are reset on every path,
    ''' which lets DRANETRA_Auftrag accept the next job.
    ''' </summary>
    Public Sub GoforGold()
        Try
            ' Station is narrowed to Byte for the protocol helpers. A value outside 0 to 255
            ' throws OverflowException, which the outer Catch reports as error 9001.
            Dim Station As Byte = gAuftrag.Station
            ' Built-in variables are answered without contacting the hub, and Exit Sub then leaves
            ' through Finally. Setting the update interval takes its minutes from word 30.
            If gAuftrag.GlobalName = "%%SYSTEM.AutoUpdateIntervall%%" And gAuftrag.Auftragstyp = 3 Then
                updateIntervall = MyArray(30)
                If updateIntervall = 0 Then updateIntervall = 5
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub
            ElseIf gAuftrag.GlobalName = "%%SYSTEM.ExportPathCSV%%" And gAuftrag.VarTyp = 6 Then
                If gAuftrag.Auftragstyp = 3 Then 'SET
                    'convert iDRANETRADat(30....(30+gAuftrag.Anzahl)) values to CSV_Path
                    Dim b(2 * gAuftrag.Anzahl) As Byte
                    ' The buffer has one byte more than needed, but GetString takes only the first
                    ' 2 * Anzahl bytes. For Anzahl = 1 and word 17210 (0x433A), I2B puts 0x43 in
                    ' b(0) and 0x3A in b(1) on a little-endian machine, which gives the text C:.
                    For n = 0 To gAuftrag.Anzahl - 1
                        I2B(MyArray(30 + n), b(1 + 2 * n), b(0 + 2 * n))
                    Next
                    ' Trim drops the padding blank a GET may have added, along with any other
                    ' leading or trailing white space.
                    CSV_Path = System.Text.Encoding.ASCII.GetString(b, 0, 2 * gAuftrag.Anzahl).Trim

                Else 'GET
                    'convert CSV_Path to iDRANETRADat(30....(30+gAuftrag.Anzahl))
                    Dim teilanzahl As Integer = System.Text.Encoding.ASCII.GetByteCount(CSV_Path)
                    ' The padding blank goes into a copy, so CSV_Path keeps its value. The words
                    ' are written from index 30 on for the whole path, regardless of Anzahl.
                    Dim pfad As String = CSV_Path
                    ' An odd byte count is rounded up: a 5-character path is padded to 6 bytes and
                    ' fills 3 words, MyArray(30) to MyArray(32).
                    If teilanzahl Mod 2 <> 0 Then
                        pfad = pfad & " "
                        'Blank anhängen
                        teilanzahl += 1
                    End If
                    Dim b() As Byte
                    b = System.Text.Encoding.ASCII.GetBytes(pfad)
                    ' B2I takes the odd byte as the low byte, so each word's high byte holds the
                    ' earlier character. This matches the SET direction above.
                    For n = 0 To (teilanzahl \ 2 - 1)
                        MyArray(30 + n) = B2I(b(1 + 2 * n), b(0 + 2 * n))
                    Next
                End If

                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub
            ElseIf gAuftrag.GlobalName = "%%SYSTEM.ErrorFlag%%" And gAuftrag.Auftragstyp = 2 Then
                If Not errorFlag Then
                    MyArray(30) = 0
                Else
                    MyArray(30) = 1
                End If
                errorFlag = False
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub
            ElseIf gAuftrag.GlobalName = "%%SYSTEM.ErrorCode%%" And gAuftrag.Auftragstyp = 2 Then
                If Not errorFlag Then
                    MyArray(30) = 0
                Else
                    MyArray(30) = errorCode
                End If
                errorFlag = False
                errorCode = 0
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub
            End If
            ' Word 1 selects the job: 2 reads and 3 writes. Any other value reaches the close and
            ' Finally without a callback.
            Select Case gAuftrag.Auftragstyp
                Case 2 'GET
                    ' A GET of %%SYSTEM.update%% fetches nothing and goes straight to the
                    ' completion step.
                    If gAuftrag.GlobalName <> "%%SYSTEM.update%%" Then

                        'Daten haben vorrang
                        Dim dauer As TimeSpan
                        ' Data areas 0, 3, 4 and 5 each have their own cache, refresh rule and
                        ' offset table. Areas 1 and 2 leave MyArray as it was copied from the
                        ' host.
                        Select Case gAuftrag.Datenbereich
                            Case 0 '  Guide  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                Try
                                    ' The cache is fetched again when it is older than
                                    ' updateIntervall minutes. A failed or rejected fetch keeps
                                    ' the old timeStamp, so the next attempt or job fetches again.
                                    dauer = DateTime.Now - GuideMeasurments.timeStamp
                                    If dauer.TotalMinutes > updateIntervall Then
                                        Dim data As LastMeasurment = getLastGuide(Station)
                                        ' A fetch is cached only if its station field equals the
                                        ' job's station and no helper set errorFlag. A station
                                        ' mismatch without an error keeps the older cache, and the
                                        ' job is not retried.
                                        If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                            GuideMeasurments = data
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' Any exception during the fetch sets code 200. Exit Try then
                                    ' continues below, so the offset is still served from the
                                    ' older cache before the retry logic sees the flag.
                                    errorFlag = True
                                    errorCode = 200
                                    Exit Try
                                End Try
                                Dim long1, long2 As Short
                                ' Offset selects the field. Single-byte fields fill word 30, text
                                ' fields fill words from 30 on, and the UInt32 values sit at the
                                ' even offsets 8 to 48 because each takes two words. An offset not
                                ' in the table leaves MyArray unchanged.
                                Select Case gAuftrag.Offset
                                    Case 0
                                        MyArray(30) = GuideMeasurments.EZHubID
                                    Case 1
                                        MyArray(30) = GuideMeasurments.Val2
                                    Case 2
                                        ' Text is padded to an even length in the cached record
                                        ' itself, so the blank stays for later jobs; 'ABC' becomes
                                        ' 'ABC ' and fills two words. If no record was ever
                                        ' cached, the string is Nothing, .Length throws and the
                                        ' outer Catch reports 9001.
                                        If GuideMeasurments.Instrument.Length Mod 2 <> 0 Then
                                            GuideMeasurments.Instrument += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideMeasurments.Instrument)
                                        ' At most 271 words fit, MyArray(30) to MyArray(300). B2I
                                        ' puts the earlier character in the high byte.
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 3
                                        MyArray(30) = GuideMeasurments.InstrumentID
                                    Case 4
                                        MyArray(30) = GuideMeasurments.Status1
                                    Case 5
                                        MyArray(30) = GuideMeasurments.Status2
                                    Case 6
                                        If GuideMeasurments.DateVal.Length Mod 2 <> 0 Then
                                            GuideMeasurments.DateVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideMeasurments.DateVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 7
                                        If GuideMeasurments.TimeVal.Length Mod 2 <> 0 Then
                                            GuideMeasurments.TimeVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideMeasurments.TimeVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 8
                                        ' UDINT2INT splits the UInt32 into low word then high
                                        ' word: 70000 (0x00011170) gives 4464 in word 30 and 1 in
                                        ' word 31. A low word of 0x8000 or more shows up as a
                                        ' negative Short.
                                        UDINT2INT(GuideMeasurments.C2H4, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 10
                                        UDINT2INT(GuideMeasurments.C2H2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 12
                                        UDINT2INT(GuideMeasurments.CH4, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 14
                                        UDINT2INT(GuideMeasurments.C2H6, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 16
                                        UDINT2INT(GuideMeasurments.CO2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 18
                                        UDINT2INT(GuideMeasurments.CO, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 20
                                        UDINT2INT(GuideMeasurments.O2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 22
                                        UDINT2INT(GuideMeasurments.H2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 24
                                        UDINT2INT(GuideMeasurments.Moisture, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 26
                                        UDINT2INT(GuideMeasurments.N2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 28
                                        UDINT2INT(GuideMeasurments.OilInletStartPress, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 30
                                        UDINT2INT(GuideMeasurments.OilInletStartTemp, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 32
                                        UDINT2INT(GuideMeasurments.GasStartPress, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 34
                                        UDINT2INT(GuideMeasurments.GasStartTemp, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 36
                                        UDINT2INT(GuideMeasurments.GasStartHumidity, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 38
                                        UDINT2INT(GuideMeasurments.GasEndHumidity, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 40
                                        UDINT2INT(GuideMeasurments.CycleMinDifPress, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 42
                                        UDINT2INT(GuideMeasurments.CycleMaxDifPress, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 44
                                        UDINT2INT(GuideMeasurments.OilLoopTemp, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 46
                                        UDINT2INT(GuideMeasurments.GasEndPress, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 48
                                        UDINT2INT(GuideMeasurments.GasEndTemp, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                End Select

                            ' Areas 1 and 2 do nothing here, so the GET completes and returns the
                            ' host's own words.
                            Case 1 'Error - not implemented
                            Case 2 'Alarm - not implemented
                            Case 3  '  Guide Rates  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                Try

                                    ' Guide Rates follow the same cache rule as area 0, with error
                                    ' 210 for an exception during the fetch.
                                    dauer = DateTime.Now - GuideRates.timeStamp
                                    If dauer.TotalMinutes > updateIntervall Then
                                        Dim data As LastGuideRates = getLastGuideRates(Station)
                                        If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                            GuideRates = data
                                            ' initDone is cleared after each accepted Guide Rates,
                                            ' Guide Ratios or TRF record. Connect sets it back to
                                            ' true on the next successful connection.
                                            initDone = False
                                        End If
                                    End If

                                Catch ex As Exception
                                    errorFlag = True
                                    errorCode = 210
                                    Exit Try
                                End Try
                                Dim long1, long2 As Short
                                ' For Guide Rates, offsets 0 to 5 are the header fields, and Val1
                                ' to Val9 sit at the even offsets 6 to 22, two words each.
                                Select Case gAuftrag.Offset
                                    Case 0
                                        MyArray(30) = GuideRates.EZHubID
                                    Case 1
                                        MyArray(30) = GuideRates.val0
                                    Case 2
                                        If GuideRates.Command.Length Mod 2 <> 0 Then
                                            GuideRates.Command += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRates.Command)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 3
                                        MyArray(30) = GuideRates.InstrumentID
                                    Case 4
                                        If GuideRates.DateVal.Length Mod 2 <> 0 Then
                                            GuideRates.DateVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRates.DateVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 5
                                        If GuideRates.TimeVal.Length Mod 2 <> 0 Then
                                            GuideRates.TimeVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRates.TimeVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 6
                                        UDINT2INT(GuideRates.Val1, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 8
                                        UDINT2INT(GuideRates.Val2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 10
                                        UDINT2INT(GuideRates.Val3, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 12
                                        UDINT2INT(GuideRates.Val4, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 14
                                        UDINT2INT(GuideRates.Val5, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 16
                                        UDINT2INT(GuideRates.Val6, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 18
                                        UDINT2INT(GuideRates.Val7, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 20
                                        UDINT2INT(GuideRates.Val8, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 22
                                        UDINT2INT(GuideRates.Val9, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                End Select

                            Case 4 '  Guide Ratios  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                Try
                                    ' Guide Ratios use the same cache rule, with error 220 on an
                                    ' exception. Val1 to Val5 sit at the even offsets 6 to 14.
                                    dauer = DateTime.Now - GuideRatios.timeStamp
                                    If dauer.TotalMinutes > updateIntervall Then
                                        Dim data As LastGuideRatios = getLastGuideRatios(Station)
                                        If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                            GuideRatios = data
                                            initDone = False
                                        End If
                                    End If

                                Catch ex As Exception
                                    errorFlag = True
                                    errorCode = 220
                                    Exit Try
                                End Try
                                Dim long1, long2 As Short
                                Select Case gAuftrag.Offset
                                    Case 0
                                        MyArray(30) = GuideRatios.EZHubID
                                    Case 1
                                        MyArray(30) = GuideRatios.val0
                                    Case 2
                                        If GuideRatios.Command.Length Mod 2 <> 0 Then
                                            GuideRatios.Command += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRatios.Command)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 3
                                        MyArray(30) = GuideRatios.InstrumentID
                                    Case 4
                                        If GuideRatios.DateVal.Length Mod 2 <> 0 Then
                                            GuideRatios.DateVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRatios.DateVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 5
                                        If GuideRatios.TimeVal.Length Mod 2 <> 0 Then
                                            GuideRatios.TimeVal += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(GuideRatios.TimeVal)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 6
                                        UDINT2INT(GuideRatios.Val1, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 8
                                        UDINT2INT(GuideRatios.Val2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 10
                                        UDINT2INT(GuideRatios.Val3, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 12
                                        UDINT2INT(GuideRatios.Val4, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 14
                                        UDINT2INT(GuideRatios.Val5, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                End Select

                            Case 5  '  TRF Indicator  '''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                Try
                                    dauer = DateTime.Now - TRFIndicator.TimeStamp
                                    ' The TRF Indicator is fetched again when older than 5
                                    ' seconds, regardless of updateIntervall. An exception here
                                    ' also sets code 220.
                                    If dauer.TotalSeconds > 5 Then
                                        Dim data As LastTRFIndicator = getTRFIndicator(Station)
                                        If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                            TRFIndicator = data
                                            initDone = False
                                        End If
                                    End If

                                Catch ex As Exception
                                    errorFlag = True
                                    errorCode = 220
                                    Exit Try
                                End Try
                                Dim long1, long2 As Short
                                ' Offsets 0 to 3 are header and status text, Val1 to Val6 sit at
                                ' the even offsets 4 to 14, and offset 16 gives the status as a
                                ' number.
                                Select Case gAuftrag.Offset
                                    Case 0
                                        MyArray(30) = TRFIndicator.EZHubID
                                    Case 1
                                        MyArray(30) = TRFIndicator.val0
                                    Case 2
                                        If TRFIndicator.Command.Length Mod 2 <> 0 Then
                                            TRFIndicator.Command += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(TRFIndicator.Command)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 3
                                        If TRFIndicator.Status.Length Mod 2 <> 0 Then
                                            TRFIndicator.Status += " "
                                        End If
                                        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(TRFIndicator.Status)
                                        For I = 0 To Math.Min(bytes.Length \ 2, MyArray.Length - 30) - 1
                                            MyArray(30 + I) = B2I(bytes(2 * I + 1), bytes(2 * I))
                                        Next
                                    Case 4
                                        UDINT2INT(TRFIndicator.Val1, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 6
                                        UDINT2INT(TRFIndicator.Val2, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 8
                                        UDINT2INT(TRFIndicator.Val3, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 10
                                        UDINT2INT(TRFIndicator.Val4, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 12
                                        UDINT2INT(TRFIndicator.Val5, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 14
                                        UDINT2INT(TRFIndicator.Val6, long1, long2)
                                        MyArray(30) = long1
                                        MyArray(31) = long2
                                    Case 16
                                        ' The status text is compared after trimming and
                                        ' upper-casing, so ' caution' gives 2. Any other text,
                                        ' including an empty one, gives 0.
                                        Select Case TRFIndicator.Status.Trim.ToUpper
                                            Case "NORMAL"
                                                MyArray(30) = 1
                                            Case "CAUTION"
                                                MyArray(30) = 2
                                            Case "WARNING"
                                                MyArray(30) = 3
                                            Case "ALARM"
                                                MyArray(30) = 4
                                            Case Else
                                                MyArray(30) = 0
                                        End Select
                                End Select

                        End Select



                    End If

                    ' Without an error, the read result goes to the host. With an error, code 400
                    ' clears initDone, and the job is then either run again or reported as failed
                    ' with the last errorCode.
                    If errorFlag = False Then
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Else
                        If errorCode = 400 Then
                            initDone = False
                        End If
                        ' retry starts at 1, and Fehlertoleranz is word 4 of the init block plus
                        ' 1. With word 4 = 2, attempts 1 and 2 fail and run again; attempt 3
                        ' fails, and since 3 >= 3, DRANETRA_Fehler reports errorCode. The flag is
                        ' then cleared, so a following ErrorFlag job reads 0.
                        If retry >= Fehlertoleranz Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error", errorCode, MyArray)
                            errorFlag = False
                            Exit Sub
                        Else
                            retry += 1
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "retry: " & (retry - 1), 0, MyArray)

                            End If
                            errorFlag = False
                            ' The rerun is a recursive call with the same gAuftrag and MyArray.
                            ' Because the failed fetch did not update the cache timestamp, it
                            ' fetches again. The inner call's Finally runs first, then this call
                            ' continues to the close and its own Finally.
                            GoforGold()
                        End If
                    End If

                ' Write jobs trigger reads rather than sending values. Word 30 = 1 under
                ' %%SYSTEM.update%% forces an immediate fetch of the area's record, whatever its
                ' age.
                Case 3 ' Beschreiben
                    Select Case gAuftrag.Datenbereich
                        Case 0 ' Guide
                            If gAuftrag.GlobalName = "%%SYSTEM.update%%" And MyArray(30) = 1 Then
                                Dim data As LastMeasurment = getLastGuide(Station)
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "updating LastMeasurment", 0, MyArray)
                                End If
                                ' Uses the same acceptance rule as for GET. A rejected or failed
                                ' fetch keeps the old cache and leaves errorFlag set, and
                                ' completion is still reported below.
                                If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "update successful", 0, MyArray)
                                    End If
                                    GuideMeasurments = data
                                End If
                            End If
                        Case 1 ' Export all measurements to CSV
                            ' Word 30 = 1 starts the export. On success it is written back as 0,
                            ' so the host sees the trigger reset in the completion callback.
                            If MyArray(30) = 1 Then
                                ReadAllMeasurments(Station)
                                If Not errorFlag Then
                                    MyArray(30) = 0
                                Else
                                    ' On failure the connection is closed here and error 500 is
                                    ' reported, whatever code ReadAllMeasurments or writeToCSV
                                    ' recorded. Exit Sub skips the completion callback.
                                    Stream.Close()
                                    TCPClient.Close()
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error exporting Data to csv", 500, MyArray)
                                    Exit Sub
                                End If
                            End If
                        Case 2 'Alarm
                        Case 3 ' Guide Rates
                            If gAuftrag.GlobalName = "%%SYSTEM.update%%" And MyArray(30) = 1 Then
                                Dim data As LastGuideRates = getLastGuideRates(Station)
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "updating GuideRates", 0, MyArray)
                                End If
                                If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "update successful", 0, MyArray)
                                    End If
                                    GuideRates = data
                                End If
                            End If
                        Case 4 ' Guide Ratios
                            If gAuftrag.GlobalName = "%%SYSTEM.update%%" And MyArray(30) = 1 Then
                                Dim data As LastGuideRatios = getLastGuideRatios(Station)
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "updating GuideRatios", 0, MyArray)
                                End If
                                If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "update successful", 0, MyArray)
                                    End If
                                    GuideRatios = data
                                End If
                            End If
                        Case 5 ' TRF Indicator
                            If gAuftrag.GlobalName = "%%SYSTEM.update%%" And MyArray(30) = 1 Then
                                Dim data As LastTRFIndicator = getTRFIndicator(Station)
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "updating TRFIndicator", 0, MyArray)
                                End If
                                If data.EZHubID = gAuftrag.Station And Not errorFlag Then
                                    If DebugMode Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "update successful", 0, MyArray)
                                    End If
                                    TRFIndicator = data
                                End If
                            End If

                    End Select
                    ' Completion is reported for every write job that reaches this point, even
                    ' when a fetch set errorFlag. That flag then stays set for a following
                    ' ErrorFlag or ErrorCode job.
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

            End Select
            ' Stream and TCPClient are Nothing until the first Connect, hence the checks.
            If Stream IsNot Nothing Then Stream.Close()
            If TCPClient IsNot Nothing Then TCPClient.Close()


        Catch ex As Exception
            ' Any exception not handled inside ends the job with code 9001, for example a station
            ' outside the Byte range or the text of a record that was never cached.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error", 9001, MyArray)
        Finally
            ' Clearing Ergebnis here reopens DRANETRA_Auftrag's guard for the next job.
            IsRunning = False
            Ergebnis = ""
        End Try

    End Sub

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' Replaces any previous connection with a new one to ServerName on TCP port 23, waits for the
    ''' hub's greeting, then reads and discards it. On failure it reports error 100 straight to the
    ''' host and does not set errorFlag.
    ''' </summary>
    Private Sub Connect()
        Try
            ' Closing first drops the previous job's connection. On the first call both objects
            ' are Nothing, and the exception is swallowed.
            Stream.Close()
            TCPClient.Close()

        Catch ex As Exception

        End Try
        Try
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connecing to " & gAuftrag.ServerName, 0, MyArray)
            End If
            TCPClient = New System.Net.Sockets.TcpClient
            ' The port is fixed at 23. ServerName comes from the job and was trimmed in
            ' DRANETRA_Auftrag.
            TCPClient.Connect(gAuftrag.ServerName, 23)
            Stream = TCPClient.GetStream()
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & gAuftrag.ServerName, 0, MyArray)
            End If
            ' The greeting wait polls DataAvailable and sleeps at most ten times for 100 ms, about
            ' one second. It stops early as soon as data arrives.
            Dim timer As Integer = 0
            'wait max. 1 sec for response
            While Not Stream.DataAvailable
                timer += 1
                If timer > 10 Then
                    Exit While
                Else
                    System.Threading.Thread.Sleep(100)
                End If
            End While
            'read login answer - ignore it 
            Dim bytesRead As Integer
            Dim readdata(1024) As Byte
            ' Up to 1024 bytes of greeting are consumed here, so the first read in a get...String
            ' function starts with the hub's answer to the request. If nothing arrived during the
            ' wait, Read blocks until data comes or the connection closes.
            bytesRead = Stream.Read(readdata, 0, 1 * 1024)
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead), 0, MyArray)
            End If
            ' initDone is set only after both the connection and the greeting read succeeded.
            initDone = True
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "can't connect to " & gAuftrag.ServerName, 100, MyArray)

        End Try

    End Sub

    ''' <summary>
    ''' Builds a Short from two bytes, with Byte1 as the low byte on a little-endian machine, which
    ''' BitConverter follows. Callers pass the odd byte first: for 'AB' (65, 66), B2I(66, 65) gives
    ''' 0x4142 = 16706.
    ''' </summary>
    Public Function B2I(Byte1 As Byte, Byte2 As Byte) As Short
        Dim b(2) As Byte
        b(0) = Byte1
        b(1) = Byte2
        B2I = System.BitConverter.ToInt16(b, 0)

    End Function

    ''' <summary>
    ''' Splits a UInt32 into its low and high 16-bit halves as signed Shorts, in that order on a
    ''' little-endian machine. 70000 gives 4464 and 1, and 40000 gives -25536 and 0.
    ''' </summary>
    Private Sub UDINT2INT(SWert As UInt32, ByRef Wert1 As Short, ByRef Wert2 As Short)
        Dim b(4) As Byte
        b = System.BitConverter.GetBytes(SWert)
        Wert1 = System.BitConverter.ToInt16(b, 0)
        Wert2 = System.BitConverter.ToInt16(b, 2)
    End Sub

    ''' <summary>
    ''' Keeps only bytes 0 and 1 of the four that GetBytes returns for an Integer, low byte first on
    ''' a little-endian machine. 70000 (0x00011170) gives 112 and 17, and the upper 16 bits are
    ''' dropped. Exceptions are swallowed, which leaves the outputs unchanged.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Integer, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim b(2) As Byte

            b = System.BitConverter.GetBytes(iWert)

            bWert1 = b(0)
            bWert2 = b(1)

        Catch objException As ThreadAbortException
        Catch objException As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reverses B2I: the low byte goes to bWert1 and the high byte to bWert2 on a little-endian
    ''' machine, so 17210 (0x433A) gives 0x3A and 0x43. Exceptions are swallowed.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim b(2) As Byte

            b = System.BitConverter.GetBytes(iWert)

            bWert1 = b(0)
            bWert2 = b(1)

        Catch objException As ThreadAbortException
        Catch objException As Exception
        End Try

    End Sub

    Public Sub Sleep(ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Splits a hub reply on every comma without trimming, so fields keep their leading blanks. The
    ''' text before the first comma is field 0, and a reply without commas gives one field.
    ''' </summary>
    Private Function getElements(resultString As String) As String()
        Dim output As String()
        Dim outputValue As String = resultString
        Dim delimiter As Char() = {","c}
        output = outputValue.Split(delimiter)
        Return output
    End Function

    ''' <summary>
    ''' Returns the zero-based field, so index 4 is the fifth field. An index past the end throws
    ''' IndexOutOfRangeException, which the callers' Catch blocks turn into error codes.
    ''' </summary>
    Private Function getElement(resultString As String, index As Integer) As String
        Dim output As String()
        output = getElements(resultString)
        getElement = output(index)
    End Function

    ''' <summary>
    ''' Job description filled from the host words by DRANETRA_Auftrag and read by GoforGold and
    ''' Connect. Auftragstyp 2 reads and 3 writes.
    ''' </summary>
    Public Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short

    End Structure


#End Region

#Region "MachineTalk"


#Region "Get Values"

    ''' <summary>
    ''' This function reads the most recent guide and returns it
    ''' as LastMeasurment.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuide(EZHubID As Byte) As LastMeasurment
        ' Opens a fresh connection, fetches the reply text and parses it into a record. Parse
        ' failures set errorFlag and errorCode rather than throwing, and GoforGold's acceptance
        ' check then refuses the record.
        Connect()
        Dim stringResult As String = ""
        stringResult = getLastGuideString(EZHubID)

        ' An empty reply, which getLastGuideString returns after any failure, ends with code 201.
        ' That replaces the code set inside getLastGuideString.
        If stringResult.Length > 0 Then
            Dim output = getElements(stringResult)

            ' At least 30 fields are needed, with index 0 being the text before the first comma,
            ' and fields 1 to 29 map in order. Each assignment converts text to Byte or UInt32, so
            ' a non-numeric or out-of-range field throws and is caught below.
            If output.Length > 29 Then
                'get  result
                Dim last As LastMeasurment = New LastMeasurment()

                Try

                    ' timeStamp is set before any field is converted. If a conversion stops part
                    ' way, the Try keeps the fields filled so far, leaves the rest at their defaults
                    ' and flags an error, so the record is not cached.
                    last.timeStamp = DateTime.Now
                    last.EZHubID = output(1)
                    last.Val2 = output(2)
                    last.Instrument = output(3)
                    last.InstrumentID = output(4)
                    last.Status1 = output(5)
                    last.Status2 = output(6)
                    last.DateVal = output(7)
                    last.TimeVal = output(8)
                    last.C2H4 = output(9)
                    last.C2H2 = output(10)
                    last.CH4 = output(11)
                    last.C2H6 = output(12)
                    last.CO2 = output(13)
                    last.CO = output(14)
                    last.O2 = output(15)
                    last.H2 = output(16)
                    last.Moisture = output(17)
                    last.N2 = output(18)
                    last.OilInletStartPress = output(19)
                    last.OilInletStartTemp = output(20)
                    last.GasStartPress = output(21)
                    last.GasStartTemp = output(22)
                    last.GasStartHumidity = output(23)
                    last.GasEndHumidity = output(24)
                    last.CycleMinDifPress = output(25)
                    last.CycleMaxDifPress = output(26)
                    last.OilLoopTemp = output(27)
                    last.GasEndPress = output(28)
                    last.GasEndTemp = output(29)
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "read - " &
                                                last.EZHubID & "; " & last.InstrumentID &
                                                "; " & last.DateVal & "; " & last.TimeVal, 0, MyArray)
                    End If
                Catch ex As Exception
                    errorFlag = True
                    errorCode = 202
                End Try

                ' The record is returned even when a conversion failed. With errorFlag set,
                ' GoforGold does not cache it.
                getLastGuide = last
            Else
                errorFlag = True
                errorCode = 202
                Return New LastMeasurment()
            End If
        Else
            'error message
            errorFlag = True
            errorCode = 201
            Return New LastMeasurment()
        End If



    End Function

    ''' <summary>
    ''' This function requests the most recent guide from EZHubID.
    ''' The return value is the raw string result.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuideString(EZHubID As Byte) As String
        '/setResult 23, 1, 9B, 1399,  0, 1399, 13, ValueType, , ValueType, 0, 0, ScalarValueListType, 0, 2, Instrument, AlphaNumericValueType, 0, 0, ValueType, 0, 1, ValueType, 5, 5, ValueType, 0, 3, StringValueType, 18, Data, StringValueType, 8, Data
        Try
            'Send the request.
            Dim command As String = ", " & EZHubID & ", 23,GetLastGuide,9B"
            ' The frame is STX (0x02), then the ASCII command, then ETX (0x03), in a 32-byte
            ' buffer, so the command may hold at most 30 characters. For station 5 the command ',
            ' 5, 23,GetLastGuide,9B' has 23 characters, so bytesLaenge is 25 and ETX lands at
            ' index 24. A longer command makes CopyTo throw into the Catch below.
            Dim bytesToSend(31) As Byte
            bytesToSend(0) = CByte("&H02")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Try
                ' A failed write records 400 and the method continues with the reads. Any later
                ' exception in this method replaces the code with 500.
                Stream.Write(bytesToSend, 0, bytesLaenge)
                Stream.Flush()

            Catch ex As Exception
                errorFlag = True
                errorCode = 400
            End Try

            ' Each wait polls DataAvailable every 10 ms, up to 100 times or about one second, and
            ' stops as soon as data arrives.
            Dim timer As Integer = 0

            'wait max. 1 sec for response
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While

            Dim bytesRead As Integer
            Dim readdata(4096) As Byte
            Dim stringResult As String = ""

            'read first line (answer returned instantly, don't evaluate)    
            If Stream.DataAvailable() Then
                ' The first reply is taken from one Read of up to 4096 bytes and is only logged.
                ' If no second reply arrives, this text is what gets parsed and returned.
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If
            End If


            'wait max. 1 sec for response
            timer = 0
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While
            'read second line - evaluate
            readdata = New Byte(4096) {}
            ' The second reply, read after a further 10 ms pause, is the result that is returned
            ' and parsed.
            If Stream.DataAvailable Then
                System.Threading.Thread.Sleep(10)
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If
            End If
            ' The fifth field is the request number, which is echoed in the acknowledgement. A
            ' missing or non-numeric field throws and ends in the Catch with code 500.
            Dim reqNum As Integer = getElement(stringResult, 4)

            'confirm that data has been read
            command = ", " & EZHubID & ", 20,Guide, " & reqNum & ",97"
            ' The acknowledgement reuses the buffer with ACK (0x06) in place of STX. Bytes from
            ' the longer request may remain past ETX, but only bytesLaenge bytes are sent.
            bytesToSend(0) = CByte("&H06")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            bytesLaenge = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")


            Stream.Write(bytesToSend, 0, bytesLaenge)
            Stream.Flush()

            'return last response
            Return stringResult

        Catch objException As Exception
            errorFlag = True
            errorCode = 500
        End Try
        ' Reached only after a failure, so callers treat an empty string as failure.
        Return ""
    End Function

    ''' <summary>
    ''' This function reads the most recent guide rates and returns them
    ''' as LastGuideRates.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuideRates(EZHubID As Byte) As LastGuideRates
        ' Follows the same steps as getLastGuide, with code 211 for an empty reply and 212 for too
        ' few or unconvertible fields. At least 16 fields are needed.
        Connect()
        Dim stringResult As String = ""
        stringResult = getLastGuideRatesString(EZHubID)

        If stringResult.Length > 0 Then
            Dim output = getElements(stringResult)

            If output.Length > 15 Then
                'get  result
                Dim last As LastGuideRates = New LastGuideRates()

                Try


                    last.timeStamp = DateTime.Now
                    last.EZHubID = output(1)
                    last.val0 = output(2)
                    last.Command = output(3)
                    last.InstrumentID = output(4)
                    last.DateVal = output(5)
                    last.TimeVal = output(6)
                    last.Val1 = output(7)
                    last.Val2 = output(8)
                    last.Val3 = output(9)
                    last.Val4 = output(10)
                    last.Val5 = output(11)
                    last.Val6 = output(12)
                    last.Val7 = output(13)
                    last.Val8 = output(14)
                    last.Val9 = output(15)

                Catch ex As Exception
                    errorFlag = True
                    errorCode = 212
                End Try

                getLastGuideRates = last
            Else
                errorFlag = True
                errorCode = 212
                Return New LastGuideRates()
            End If
        Else
            'error message
            errorFlag = True
            errorCode = 211
            Return New LastGuideRates()
        End If

    End Function

    ''' <summary>
    ''' This function requests the most recent guide rates from EZHubID.
    ''' The return value is the raw string result.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuideRatesString(EZHubID As Byte) As String
        ', 1, 28,GetLastGuideRates,97, 1, 97, GuideRates,  1, ValueType, , ValueType,  0, 00, 00, ValueType,  5, 5, ValueType,  811.4, 4.9, 0.0, 0.0, 0.0, 0.8, 0.7, 0.9, 0.5, ValueType, 1, ValueType,  34.7, ValueType, 2, ValueType,  97030910.238

        Try
            'Send the request.
            Dim command As String = ", " & EZHubID & ", 28,GetLastGuideRates,97"
            ' For station 255 the request command is exactly 30 characters, the most the 32-byte
            ' frame holds. For that station the acknowledgement also fits only while the request
            ' number has at most 4 digits.
            Dim bytesToSend(31) As Byte
            bytesToSend(0) = CByte("&H02")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Try
                Stream.Write(bytesToSend, 0, bytesLaenge)
                Stream.Flush()


            Catch ex As Exception
                errorFlag = True
                errorCode = 400
            End Try

            Dim timer As Integer = 0

            'wait max. 1 sec for response
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While

            Dim bytesRead As Integer
            Dim readdata(4096) As Byte
            Dim stringResult As String = ""

            'read first line (answer returned instantly, don't evaluate)    
            If Stream.DataAvailable() Then
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If

            End If

            'wait max. 1 sec for response
            timer = 0
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While
            'read second line - evaluate
            readdata = New Byte(4096) {}
            If Stream.DataAvailable Then
                System.Threading.Thread.Sleep(10)
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If

            End If

            Dim reqNum As Integer = getElement(stringResult, 4)

            'confirm that data has been read
            command = ", " & EZHubID & ", 26,Guide Rates, " & reqNum & ",72"
            bytesToSend(0) = CByte("&H06")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            bytesLaenge = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Stream.Write(bytesToSend, 0, bytesLaenge)
            Stream.Flush()

            'return last response
            Return stringResult

        Catch objException As Exception
            ' Code 501 marks any exception in this method, including a failed parse of the request
            ' number.
            errorFlag = True
            errorCode = 501
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' This function reads the most recent guide ratios and returns them
    ''' as LastGuideRatios.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuideRatios(EZHubID As Byte) As LastGuideRatios
        ' Follows the same pattern, with codes 221 and 222. At least 12 fields are needed, and
        ' fields 1 to 11 map in order.
        Connect()
        Dim stringResult As String = ""
        stringResult = getLastGuideRatiosString(EZHubID)

        If stringResult.Length > 0 Then
            Dim output = getElements(stringResult)

            If output.Length > 11 Then
                'get  result
                Dim last As LastGuideRatios = New LastGuideRatios()

                Try

                    last.timeStamp = DateTime.Now
                    last.EZHubID = output(1)
                    last.val0 = output(2)
                    last.Command = output(3)
                    last.InstrumentID = output(4)
                    last.DateVal = output(5)
                    last.TimeVal = output(6)
                    last.Val1 = output(7)
                    last.Val2 = output(8)
                    last.Val3 = output(9)
                    last.Val4 = output(10)
                    last.Val5 = output(11)

                Catch ex As Exception
                    errorFlag = True
                    errorCode = 222
                End Try

                getLastGuideRatios = last
            Else
                errorFlag = True
                errorCode = 222
                Return New LastGuideRatios()
            End If
        Else
            'error message
            errorFlag = True
            errorCode = 221
            Return New LastGuideRatios()
        End If

    End Function

    ''' <summary>
    ''' This function requests the most recent guide ratios from EZHubID.
    ''' The return value is the raw string result.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getLastGuideRatiosString(EZHubID As Byte) As String
        'GetLastGuideRatios #1(9999 char max)
        '/setResult(29)
        'GetLastGuideRatios(6 char max)
        '1(6 char max)
        'OK(6 char max)
        '23(2 char max)
        'SingleResultValueType
        '1(9999 char max)
        '255(9999 char max)
        '255(9999 char max)
        '255(9999 char max)
        '255(9999 char max)
        'ValueType
        'AlphaNumericValueType
        '0(9999 char max)
        '1(9999 char max)
        '8(9999 char max)
        'Guide Ratios(9999 char max)
        '5(2 char max)
        'Char
        'StringValueType
        '19(9999 char max)
        'StringValueType
        '0(9999 char max)
        'ScalarValueListType
        '0(9999 char max)
        '5(9999 char max)
        'ValueType
        '08000E.0(9999 char max)
        '801CF5.7(9999 char max)
        '80046D.5(9999 char max)
        '8002DA.8(9999 char max)
        '8019FA.2

        Try
            'Send the request.
            Dim command As String = ", " & EZHubID & ", 29,GetLastGuideRatios,23"
            ' The request and acknowledgement use the same framing as getLastGuideString, and any
            ' exception here sets code 502.
            Dim bytesToSend(31) As Byte
            bytesToSend(0) = CByte("&H02")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Try
                Stream.Write(bytesToSend, 0, bytesLaenge)
                Stream.Flush()

            Catch ex As Exception
                errorFlag = True
                errorCode = 400
            End Try

            Dim timer As Integer = 0

            'wait max. 1 sec for response
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While

            Dim bytesRead As Integer
            Dim readdata(4096) As Byte
            Dim stringResult As String = ""

            'read first line (answer returned instantly, don't evaluate)    
            If Stream.DataAvailable() Then
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If
            End If

            'wait max. 1 sec for response
            timer = 0
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While
            'read second line - evaluate
            readdata = New Byte(4096) {}
            If Stream.DataAvailable Then
                System.Threading.Thread.Sleep(10)
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If
            End If

            Dim reqNum As Integer = getElement(stringResult, 4)

            'confirm that data has been read
            command = ", " & EZHubID & ", 27,Guide Ratios, " & reqNum & ",FE"
            bytesToSend(0) = CByte("&H06")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            bytesLaenge = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Stream.Write(bytesToSend, 0, bytesLaenge)
            Stream.Flush()

            'return last response
            Return stringResult

        Catch objException As Exception
            errorFlag = True
            errorCode = 502
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' This function reads the current TRF indicator and returns it
    ''' as LastTRFIndicator.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getTRFIndicator(EZHubID As Byte) As LastTRFIndicator
        ' Follows the same pattern, with codes 231 and 232. At least 11 fields are needed.
        Connect()
        Dim stringResult As String = ""
        stringResult = getTRFIndicatorString(EZHubID)

        If stringResult.Length > 0 Then
            Dim output = getElements(stringResult)

            If output.Length > 10 Then
                'get  result
                Dim last As LastTRFIndicator = New LastTRFIndicator()

                Try

                    last.TimeStamp = DateTime.Now
                    last.EZHubID = output(1)
                    last.val0 = output(2)
                    last.Command = output(3)
                    last.Status = output(4)
                    last.Val1 = output(5)
                    last.Val2 = output(6)
                    last.Val3 = output(7)
                    last.Val4 = output(8)
                    last.Val5 = output(9)
                    last.Val6 = output(10)

                Catch ex As Exception
                    errorFlag = True
                    errorCode = 232
                End Try

                getTRFIndicator = last
            Else
                errorFlag = True
                errorCode = 232
                Return New LastTRFIndicator()
            End If
        Else
            'error message
            errorFlag = True
            errorCode = 231
            Return New LastTRFIndicator()
        End If

    End Function

    ''' <summary>
    ''' This function requests the TRF indicator from EZHubID.
    ''' The return value is the raw string result.
    ''' </summary>
    ''' <param name="EZHubID"></param>
    Private Function getTRFIndicatorString(EZHubID As Byte) As String
        'setResult 26, 1, 91, ,, GetTRFIndicator, 28910, 0.2, 50, NORMAL

        Try
            'Send the request.
            Dim command As String = ", " & EZHubID & ", 26,GetTRFIndicator,91"
            Dim bytesToSend(31) As Byte
            bytesToSend(0) = CByte("&H02")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Try
                Stream.Write(bytesToSend, 0, bytesLaenge)
                Stream.Flush()


            Catch ex As Exception
                errorFlag = True
                errorCode = 400
            End Try

            Dim timer As Integer = 0

            'wait max. 1 sec for response
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While

            Dim bytesRead As Integer
            Dim readdata(4096) As Byte
            Dim stringResult As String = ""

            'read first line (answer returned instantly, don't evaluate)    
            If Stream.DataAvailable() Then
                ' Unlike the other requests, only one reply is read and no acknowledgement is
                ' sent, so this first reply is the result. Exceptions set code 503.
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, stringResult, 0, MyArray)
                End If
            End If

            'return last response
            Return stringResult

        Catch objException As Exception
            errorFlag = True
            errorCode = 503
        End Try
        Return ""

    End Function

#End Region


#Region "SetValues"

    ''' <summary>
    ''' Exports the stored measurement records to CSV. It sends GetData, reads the record count from
    ''' the first reply, then reads each record with one Read and acknowledges it, and writes them
    ''' all once the loop ends. Failures set errorFlag with code 500.
    ''' </summary>
    Private Sub ReadAllMeasurments(EZHubID As Byte)
        ', 373, 18,GetData,9F
        ', 2, message, GetData, 9F
        ', 3, password, ChangePosition, Immediately, EndOfRun
        ', 4, message, key, password
        ', 5, message, key, password
        ', 6, message, key, password, 9D, 2019
        ', 7, result_id, Result, 9F, 9F, 1, Password, ChangePosition, Immediately, EndOfRun, HubScan, True, 26,GetValue,1,255,9F

        'GetData, 9F    fordert 9F = Measurement Results
        'setResult 48, 1, 18, 00001, , , , 5, StatusParameter, StatusParameter, ValueType, MeasurementDateTime, MeasurementDateTime, ValueType, Instrument, AlphaNumericValueType, 0, 0, 8, Measurement Results, ValueType, C2H4, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 100.23, ValueType, C2H2, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 101.23, ValueType, CH4, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 102.23, ValueType, C2H6, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 103.23, ValueType, CO2, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 104.23, ValueType, CO, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 105.23, ValueType, O2, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 106.23, ValueType, H2, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 107.23, ValueType, Moisture, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 108.23, ValueType, N2, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 109.23, ValueType, OilInletStartPress, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 110.23, ValueType, OilInletStartTemp, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 111.23, ValueType, GasStartPress, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 112.23, ValueType, GasStartTemp, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 113.23, ValueType, GasStartHumidity, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 114.23, ValueType, GasEndHumidity, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 115.23, ValueType, CycleMinDifPress, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 116.23, ValueType, CycleMaxDifPress, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 117.23, ValueType, OilLoopTemp, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 118.23, ValueType, GasEndPress, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 119.23, ValueType, GasEndTemp, AlphaNumericValueType, 0, 0, ValueType, 5, 5, ValueType, 120.23
        Try
            Connect()
            'Send the request.
            Dim command As String = ", 48, 18,GetData,9F"
            ' The GetData command has no station part. The station appears only in the
            ' acknowledgements and the file name.
            Dim bytesToSend(31) As Byte
            Dim stringResult As String

            Dim result As New List(Of String)
            'Fill buffer with command, framed by STX and ETX
            bytesToSend(0) = CByte("&H02")
            System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
            Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
            bytesToSend(bytesLaenge - 1) = CByte("&H03")

            Stream.Write(bytesToSend, 0, bytesLaenge)

            Dim timer As Integer = 0

            'wait max. 1 sec for response
            While Not (Stream.DataAvailable) And timer < 100
                timer += 1
                System.Threading.Thread.Sleep(10)
            End While

            'lese ersten response und intepretiere
            If Stream.DataAvailable() Then
                Dim bytesRead As Integer
                Dim readdata(4096) As Byte
                bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)

                If stringResult.IndexOf("GetData") > -1 Then
                    Dim start As Integer
                    Dim ende As Integer
                    Dim suchstring As String
                    suchstring = "GetData,"
                    ' For a reply containing 'GetData, 3,', start points just after 'GetData,' and
                    ' the next comma is searched from start + 1. CInt(' 3') then gives 3.
                    start = stringResult.IndexOf(suchstring) + suchstring.Length
                    ende = stringResult.IndexOf(",", start + 1)
                    Dim anzahlDaten As Integer = 0
                    Try
                        ' The record count is the text between "GetData," and the next comma. If
                        ' it does not parse, anzahlDaten stays 0, nothing is read or written
                        ' and an error is flagged.
                        anzahlDaten = CInt(stringResult.Substring(start, ende - start))

                    Catch ex As Exception
                        errorFlag = True
                        errorCode = 500
                    End Try
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Number of data records found: " & anzahlDaten, 0, MyArray)
                    End If
                    System.Threading.Thread.Sleep(10)
                    'read data one by one
                    If anzahlDaten > 0 Then
                        For n = 0 To (anzahlDaten - 1)
                            ' Each record is expected in exactly one Read. Read waits until data
                            ' arrives, so the loop does not end before anzahlDaten reads are done.
                            bytesRead = Stream.Read(readdata, 0, 4 * 1024)
                            stringResult = System.Text.Encoding.ASCII.GetString(readdata, 0, bytesRead)
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "read data record: " & n, 0, MyArray)
                            End If
                            result.Add(stringResult)
                            ' The request number is converted to Byte, so a value above 255 throws
                            ' and the outer Catch sets 500 before any file is written.
                            Dim reqNum As Byte = getElement(stringResult, 4)
                            'confirm that data has been read
                            SendDataReceived(EZHubID, reqNum)
                        Next

                        ' Reached only after all records have been read and acknowledged.
                        writeToCSV(result, EZHubID)

                    End If

                End If
            End If

        Catch ex As Exception
            errorFlag = True
            errorCode = 500
        End Try
    End Sub

    ''' <summary>
    ''' Writes a header line, then one line per record. Each line is the record minus the text up to
    ''' its first comma and minus its last 4 characters. Failures set code 550.
    ''' </summary>
    Private Sub writeToCSV(DATA As List(Of String), EZHubID As Byte)
        Dim objWriter As System.IO.StreamWriter = Nothing
        Try
            ' The path is concatenated directly, so CSV_Path has to end with a path separator. The
            ' date part follows the current culture's short date format, with slashes replaced by
            ' dashes. False overwrites, so a
            ' second export on the same day replaces the first file for that hub.
            objWriter = New System.IO.StreamWriter(CSV_Path & "export_EZHub_" & EZHubID & "_" &
                                                        DateTime.Now.Date.ToShortDateString.Replace("/", "-") & ".csv", False, System.Text.Encoding.ASCII)

            Dim header As String = "EZHubID, Value, Instrument, InstrumentID, GeneralStatus, GeneralError, Date, Time" &
                                   ", C2H4, C2H2, CH4, C2H6, CO2, CO, O2, H2, Moisture, N2" &
                                   ", OilInletStartPress, OilInletStartTemp, GasStartPress, GasStartTemp, GasStartHumidity, GasEndHumidity, CycleMinDifPress" &
                                   ", CycleMaxDifPress, OilLoopTemp, GasEndPress, GasEndTemp"
            objWriter.WriteLine(header)

            For I = 0 To DATA.Count() - 1
                ' For the record 'ab,cdefgh' (9 characters), id is 3 and the line is Substring(3,
                ' 2) = 'cd'. A record shorter than its prefix plus 4 characters makes Substring
                ' throw and ends in code 550.
                Dim id As Integer = DATA(I).IndexOf(",") + 1
                objWriter.WriteLine(DATA(I).Substring(id, DATA(I).Length() - id - 4))    ' the response string always has 4 characters at the end
            Next
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            errorFlag = True
            errorCode = 550
        Finally
            ' The writer is closed again here, so a failure after the file was opened still
            ' releases it. Closing a writer that is already closed does no harm.
            If objWriter IsNot Nothing Then objWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the ACK-framed confirmation for one record, in the same format as in
    ''' getLastGuideString. ReadAllMeasurments passes the request number as the InstrumentID
    ''' argument.
    ''' </summary>
    Private Sub SendDataReceived(EZHubID As Byte, InstrumentID As Byte)
        ', 20, 1,Guide, 1, 97
        Dim command As String = ", " & EZHubID & ", 20,Guide, " & InstrumentID & ",97"
        Dim bytesToSend(31) As Byte

        bytesToSend(0) = CByte("&H06")
        System.Text.ASCIIEncoding.ASCII.GetBytes(command).CopyTo(bytesToSend, 1)
        Dim bytesLaenge As Integer = System.Text.ASCIIEncoding.ASCII.GetByteCount(command) + 2
        bytesToSend(bytesLaenge - 1) = CByte("&H03")

        Stream.Write(bytesToSend, 0, bytesLaenge)
    End Sub

#End Region
#End Region
#End Region

#Region "Structures"
    ''' <summary>
    ''' Parsed Guide Rates reply. timeStamp records when it was parsed and drives the cache age.
    ''' Byte fields take 0 to 255, and each UInt32 field reaches the host as two words.
    ''' </summary>
    Private Structure LastGuideRates
        Public timeStamp As DateTime
        Public EZHubID As Byte
        Public val0 As Byte
        Public Command As String
        Public InstrumentID As Byte
        Public DateVal As String
        Public TimeVal As String
        Public Val1 As UInt32
        Public Val2 As UInt32
        Public Val3 As UInt32
        Public Val4 As UInt32
        Public Val5 As UInt32
        Public Val6 As UInt32
        Public Val7 As UInt32
        Public Val8 As UInt32
        Public Val9 As UInt32


    End Structure

    ''' <summary>
    ''' Parsed Guide Ratios reply, with the same layout as LastGuideRates but five values.
    ''' </summary>
    Private Structure LastGuideRatios
        Public timeStamp As DateTime
        Public EZHubID As Byte
        Public val0 As Byte
        Public Command As String
        Public InstrumentID As Byte
        Public DateVal As String
        Public TimeVal As String
        Public Val1 As UInt32
        Public Val2 As UInt32
        Public Val3 As UInt32
        Public Val4 As UInt32
        Public Val5 As UInt32


    End Structure

    ''' <summary>
    ''' Parsed last-guide reply, mapped field by field from the reply's fields 1 to 29. Each UInt32
    ''' reaches the host as a low word and a high word at the even offsets 8 to 48.
    ''' </summary>
    Private Structure LastMeasurment
        Public timeStamp As DateTime
        Public EZHubID As Byte
        Public Val2 As Byte
        Public Instrument As String
        Public InstrumentID As Byte
        Public Status1 As Byte
        Public Status2 As Byte
        Public DateVal As String
        Public TimeVal As String
        Public C2H4 As UInt32
        Public C2H2 As UInt32
        Public CH4 As UInt32
        Public C2H6 As UInt32
        Public CO2 As UInt32
        Public CO As UInt32
        Public O2 As UInt32
        Public H2 As UInt32
        Public Moisture As UInt32
        Public N2 As UInt32
        Public OilInletStartPress As UInt32
        Public OilInletStartTemp As UInt32
        Public GasStartPress As UInt32
        Public GasStartTemp As UInt32
        Public GasStartHumidity As UInt32
        Public GasEndHumidity As UInt32
        Public CycleMinDifPress As UInt32
        Public CycleMaxDifPress As UInt32
        Public OilLoopTemp As UInt32
        Public GasEndPress As UInt32
        Public GasEndTemp As UInt32

    End Structure

    ''' <summary>
    ''' Parsed TRF indicator reply. TimeStamp drives the 5-second refresh, and Status is also mapped
    ''' to 1 to 4 at offset 16.
    ''' </summary>
    Private Structure LastTRFIndicator
        Public TimeStamp As DateTime
        Public EZHubID As Byte
        Public val0 As Byte
        Public Command As String
        Public Status As String
        Public Val1 As UInt32
        Public Val2 As UInt32
        Public Val3 As UInt32
        Public Val4 As UInt32
        Public Val5 As UInt32
        Public Val6 As UInt32


    End Structure
#End Region

End Class
