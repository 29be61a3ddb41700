' Acts as a serial Modbus master for one channel of a host program. DRANETRA_INIT configures and
' opens the COM port from an init array. DRANETRA_Auftrag takes one job from the host's data array
' and either answers it from the per-station error state or runs GoForGold. GoForGold builds the
' request through ModbusFunction, sends it, polls replies into bBuffer through DatenEmpfangen,
' checks station, function, exception flag and CRC, resends up to Fehlertoleranz times, and
' reports through the host callback. State shared between calls lives in fields, so HostCallBack
' and then DRANETRA_INIT must come before any job.
Option Strict Off
Option Explicit On
Imports System.IO.Ports
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    ''' <summary>
    ''' Callback object that receives every completion (DRANETRA_AuftragFertig) and every log or
    ''' error message (DRANETRA_Fehler) this class produces; it must be set before any method that
    ''' reports is called.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Job exchange array shared with the host: index 1 holds the job type, 13 and 14 the group and
    ''' parameter numbers echoed back, 25 the count of values, and 30 upward the values written or
    ''' read; it is handed back whole on completion.
    ''' </summary>
    Private MyArray(300) As Short
    ''' <summary>
    ''' Kept so that the completion report names the job it answers.
    ''' </summary>
    Dim m_AuftragNR As Short                'erhaltene Datenbereich-Nummer
    Private Const Version As String = "V1.2.5 MODBUS Seriell RTU"
    Dim m_KanalNR As Short                  'zugeordnete Kanalnummer
    ''' <summary>
    ''' One port per instance; DRANETRA_INIT configures it, and GoForGold may close and reopen it
    ''' between attempts or when the station changes.
    ''' </summary>
    Public WithEvents SerialPort As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Receive buffer filled by DatenEmpfangen starting at index bAnzahl; LeereBuffer resets it
    ''' before each request is sent.
    ''' </summary>
    Public bBuffer(2048) As Byte
    ''' <summary>
    ''' Number of bytes received since the last LeereBuffer; GoForGold compares it with
    ''' AnzahlErwarte to decide whether a reply is complete.
    ''' </summary>
    Public bAnzahl As Integer
    Dim SK_Status(255) As Short             'für Statiustabelle
    'Job Queue
    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer
    ''' <summary>
    ''' A job is accepted only while this is empty, and every exit of GoForGold clears it again.
    ''' </summary>
    Private Ergebnis As String
    ''' <summary>
    ''' Set by DRANETRA_INIT to iVKKInit(4) + 1; GoForGold uses it both as the maximum number of
    ''' resends and to size the wait for each reply.
    ''' </summary>
    Dim Fehlertoleranz As Integer           'sicherung im Initdokument
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    ''' <summary>
    ''' Current job, copied from the host array by DRANETRA_Auftrag and read by GoForGold and
    ''' ModbusFunction; ModbusFunction overwrites Datenbereich with the real function code for range
    ''' codes 8, 9, 50 and 51.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure
    'Station Specific Data
    Public FehlerStation(256) As FehlerStationType
    ''' <summary>
    ''' Fields of one job as taken from the host array: Station from index 22, GR 13, PV 14, VarTyp
    ''' 15, Datenbereich 23, Offset 24, Anzahl 25 and Auftragstyp 1, where type 2 reads and type 3
    ''' writes.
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
        Dim Auftragstyp As Short
    End Structure
    ''' <summary>
    ''' Per-station record held in FehlerStation, which is indexed directly by station number and so
    ''' covers stations 0 to 256. GoForGold sets Status to 1 after a good reply and ORs in 2 on each
    ''' failure, and DRANETRA_Auftrag skips bus jobs for a station while bit 8 is set and error
    ''' reporting is active.
    ''' </summary>
    Public Structure FehlerStationType          'Define Structure
        Dim Status As Integer
        Dim Anzahl As Integer
        ''' <summary>
        ''' Group, parameter and count of the first bus job seen for this station; fAnz = 0 means
        ''' none has been recorded yet.
        ''' </summary>
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
        Dim GR_Status As Integer                            'Bei Status_Active: Gruppen-Nr für die Statuspoll-Nachricht
        Dim PV_Status As Integer                            'Bei Status_Active: Parameter-Nr für die Statuspoll-Nachricht
        Dim Status_active As Boolean                        'incl Offline-Überwachung und Pausenzeiten wegen Neuanlauf
        Dim GR_Counter As Integer                           'Bei Counter_Aktiv: Gruppen-Nr für die Frisch-Nachricht
        Dim PV_counter As Integer                           'Bei Counter_Aktiv: Parameter-Nr für die Frisch-Nachricht
        Dim Counter_active As Boolean                       'incl Frisch-Timer-Überwachung
        ''' <summary>
        ''' Set on every good reply from this station.
        ''' </summary>
        Dim Timestamp_LetzterAuftrag As Date
    End Structure
    ''' <summary>
    ''' Turned on by the first dranetra_error_status or dranetra_error_count job and never turned
    ''' off in this class; the bit-8 station skip applies only after that.
    ''' </summary>
    Public FlagErrorStatusAktiv As Boolean
    Dim RefNR As Short          'Intern für Jobqueue verwendet
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    ''' <summary>
    ''' Taken from iVKKInit(7); ModbusFunction builds a frame only when this is 1.
    ''' </summary>
    Dim ASCII_RTU_Modus As Short

    ''' <summary>
    ''' Reply length in bytes, CRC included, that ModbusFunction predicts for the request it has
    ''' just built; GoForGold waits until at least this many bytes have arrived.
    ''' </summary>
    Dim AnzahlErwarte As Short
    ''' <summary>
    ''' Table-driven CRC over Buff(0) to Buff(DataLen - 1). Both CRC bytes start at &amp;HFF, and
    ''' each data byte XORed into the low byte picks an entry from aCRCHi and aCRCLo. The result is
    ''' written after the data, low byte first, so Buff needs two free slots past DataLen. Returns
    ''' DataLen + 2, the full frame length.
    ''' </summary>
    Private Function modbus_crc_16(ByRef Buff() As Byte, ByVal DataLen As Short) As Integer
        Dim high As Byte ' High byte of Crc being calculated
        Dim low As Byte ' Low byte of Crc being calculated
        Dim Index As Byte ' Will index into CRC lookup table
        Dim N As Object
        high = &HFF
        low = &HFF
        N = DataLen
        ' N counts down from DataLen, so Buff(DataLen - N) walks the data from index 0 upward;
        ' with DataLen = 0 the loop does not run and the two CRC bytes written are &HFF, &HFF.
        Do While N
            Index = low Xor Buff(DataLen - N)
            low = high Xor aCRCHi(Index)
            high = aCRCLo(Index)
            N = N - 1
        Loop
        Buff(DataLen) = low 'übergreuf.... x0021, xc1c0
        Buff(DataLen + 1) = high 'übergreuf..., xc1c0
        modbus_crc_16 = DataLen + 2
    End Function


    ''' <summary>
    ''' Every result and message of this class goes through the object set here, so the host sets it
    ''' first.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            'property liefert den Wert der lokalen Variablen zurück
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            'lokale Variable wird auf den Wert von Value gesetzt
            m_DRANETRA_Status = Value
        End Set
    End Property
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            'property liefert den Wert der lokalen Variablen zurück
            Return Version
        End Get
    End Property
    ''' <summary>
    ''' iVKKInit(9) reports the result: 0 after the port is opened, 1000 for a port number outside 1
    ''' to 99, 10012 for an unknown baud code, 1007 when an exception (e.g. a port that cannot be
    ''' opened) is reported through DRANETRA_Fehler.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Dim Mystr As String
        Try
            ' The channel is stored first so that the Catch below reports errors under the right
            ' channel.
            m_KanalNR = KanalNR

            '1. Set properties
            If (iVKKInit(19) And 1) Then DebugMode = True

            ASCII_RTU_Modus = iVKKInit(7)
            Fehlertoleranz = iVKKInit(4)

            ' Port numbers 1 to 99 map to the names COM1 to COM99, for example iVKKInit(1) = 3
            ' gives "COM3".
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            Else
                SerialPort.PortName = "COM" & iVKKInit(1).ToString
            End If

            ' An open port is closed, and the code waits 500 ms before new settings are applied,
            ' so a repeated INIT on the same channel reconfigures the port.
            If SerialPort.IsOpen Then SerialPort.Close()
            Threading.Thread.Sleep(500)
            '2. Init connection
            Select Case iVKKInit(5)
                ' The baud code is the rate divided by ten, cut to a whole number: 11 selects 110,
                ' 960 selects 9600 and 11520 selects 115200; any unlisted code returns before the
                ' port is opened.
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
                ' An unknown code also clears iVKKInit(0) before returning.
                Case Else
                    iVKKInit(0) = 0
                    iVKKInit(9) = 10012
                    Exit Sub
            End Select
            '        Prty   DatBits   Stopbits    = ByteSize("7 E 1")
            If (iVKKInit(6) And 4) Then
                ' iVKKInit(6) is a set of bits: 4 turns parity on and 8 then picks odd over even,
                ' 1 selects 7 data bits instead of 8, and 2 selects two stop bits; for example 5
                ' gives even parity, 7 data bits and one stop bit.
                If (iVKKInit(6) And 8) Then
                    SerialPort.Parity = System.IO.Ports.Parity.Odd
                Else
                    SerialPort.Parity = System.IO.Ports.Parity.Even
                End If
            Else
                SerialPort.Parity = System.IO.Ports.Parity.None
            End If
            If (iVKKInit(6) And 1) Then
                SerialPort.DataBits = 7
            Else
                SerialPort.DataBits = 8
            End If
            If (iVKKInit(6) And 2) Then
                SerialPort.StopBits = System.IO.Ports.StopBits.Two
            Else
                SerialPort.StopBits = System.IO.Ports.StopBits.One
            End If

            ' No handshaking, DTR and RTS held high and 640-byte driver buffers; a stalled write
            ' fails after 1000 ms, a limit GoForGold lowers to 200 ms outside WinCE.
            SerialPort.Handshake = System.IO.Ports.Handshake.None
            SerialPort.DtrEnable = True
            SerialPort.RtsEnable = True
            SerialPort.WriteBufferSize = 640
            SerialPort.ReadBufferSize = 640
            SerialPort.DiscardNull = False
            SerialPort.WriteTimeout = 1000
            SerialPort.Open()
            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007
            End If
            'log setting
            Fehlertoleranz = iVKKInit(4) + 1
            iVKKInit(9) = 0
            ' In debug mode the chosen settings are logged with code 0, for example
            ' "9600,7,Even,One,".
            If DebugMode Then
                Mystr = SerialPort.BaudRate.ToString + ","
                Mystr = Mystr + SerialPort.DataBits.ToString + ","
                Mystr = Mystr + SerialPort.Parity.ToString + ","
                Mystr = Mystr + SerialPort.StopBits.ToString + ","
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init with " & Mystr, 0, MyArray)
            End If
        Catch e As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " & e.ToString, 0, MyArray)
            iVKKInit(9) = 1007
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for one host job. It copies the fields of iVKKDat into gAuftrag and MyArray and
    ''' answers the two special global names from FehlerStation without bus traffic. It skips
    ''' stations marked bad, and otherwise runs the bus exchange on this thread through GoForGold,
    ''' which reports completion or failure itself. A call that arrives while Timer1 is enabled or
    ''' Ergebnis is not empty returns without any report to the host.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' The Static flag is kept per instance across calls, so a call that arrives while it is
        ' set returns at once; each Exit Sub below and the normal end clear it.
        Static InUse As Boolean
        If InUse Then Exit Sub
        InUse = True

        If Timer1.Enabled = False And Ergebnis = "" Then
            Dim i As Short
            m_AuftragNR = AuftragNR
            'copy auftrag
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

            ' For a read only indexes 0 to 29 are copied, so MyArray(30) onward keeps earlier
            ' values until GoForGold stores the reply. A write copies the whole host array, which
            ' must not reach past index 300.
            gAuftrag.Auftragstyp = iVKKDat(1)

            Select Case gAuftrag.Auftragstyp
                Case 2
                    For i = 0 To 29
                        MyArray(i) = iVKKDat(i)         '0-19 Standard, 20-29 Spezial
                    Next i
                Case 3
                    For i = 0 To UBound(iVKKDat)
                        MyArray(i) = iVKKDat(i)         '0-19 Standard, 20-29 Spezial
                    Next i
            End Select
            ' Station indexes FehlerStation directly, so it must lie in 0 to 256.
            Dim Station As Integer = gAuftrag.Station

            ' Two global names act as virtual parameters served from FehlerStation: a read returns
            ' the stored value in MyArray(30) and a write stores MyArray(30). Both remember the
            ' request's GR and PV for the station and complete at once with a count of 1.
            Select Case gAuftrag.GlobalName.ToLower
                Case "dranetra_error_status"
                    FlagErrorStatusAktiv = True 'bei SET immer setzen-->schadet nichts
                    FehlerStation(Station).GR_Status = gAuftrag.GR
                    FehlerStation(Station).PV_Status = gAuftrag.PV
                    FehlerStation(Station).Status_active = True
                    If gAuftrag.Auftragstyp = 2 Then
                        'Diese Code sorgt für die Übertragung des Status bei Polling,
                        'Bei Befehle darf der Original Status nicht überlchrieben werden
                        MyArray(30) = FehlerStation(Station).Status
                    End If
                    If gAuftrag.Auftragstyp = 3 Then
                        ' A write whose value has bit &H10 set closes the port, waits 100 ms and
                        ' opens it again instead of storing the value, so the station's Status
                        ' stays unchanged.
                        If iVKKDat(30) And &H10 Then 'Sleep 100, is impossible to put to sleep... si 3 sentencies bellow
                            Try
                                If SerialPort.IsOpen Then SerialPort.Close()
                                Sleep(100)
                                If SerialPort.IsOpen = False Then SerialPort.Open()
                            Catch exReopen As Exception
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error reopen " & exReopen.Message, 0, MyArray)
                            End Try
                        Else
                            'Erst danach überlchrieben wegen Thread Problem-->Datenschutz
                            FehlerStation(Station).Status = MyArray(30)
                        End If
                    End If
                    MyArray(25) = 1 'Anzahl letzter Auftrag
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    InUse = False
                    Exit Sub
                Case "dranetra_error_count"
                    FlagErrorStatusAktiv = True 'bei SET immer setzen-->schadet nichts
                    FehlerStation(Station).GR_Counter = gAuftrag.GR
                    FehlerStation(Station).PV_counter = gAuftrag.PV
                    FehlerStation(Station).Counter_active = True
                    If gAuftrag.Auftragstyp = 2 Then
                        MyArray(30) = FehlerStation(Station).Anzahl
                    End If
                    If gAuftrag.Auftragstyp = 3 Then
                        ' A write replaces the station's failure counter, so writing 0 resets it.
                        FehlerStation(Station).Anzahl = MyArray(30)
                    End If
                    MyArray(25) = 1 'Anzahl letzter Auftrag
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV

                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    InUse = False
                    Exit Sub
                Case Else
                    ' The first ordinary job seen for a station records its GR, PV and count and
                    ' clears the station's Status; while fAnz stays non-zero, later jobs leave
                    ' these alone.
                    If FehlerStation(Station).fAnz = 0 Then
                        FehlerStation(Station).fGR = gAuftrag.GR
                        FehlerStation(Station).fPV = gAuftrag.PV
                        FehlerStation(Station).fAnz = gAuftrag.Anzahl
                        FehlerStation(Station).Status = 0
                    End If

                    ' Above 30000 the failure counter restarts at 10, which keeps it inside the
                    ' Short range it is copied into when read through dranetra_error_count.
                    If FehlerStation(Station).Anzahl > 30000 Then FehlerStation(Station).Anzahl = 10

                    ' When error reporting is active and Status has bit 8 set, the station is not
                    ' polled. The host gets a log line and a completion with count 0, and the
                    ' values are left as copied.
                    If FlagErrorStatusAktiv And (FehlerStation(Station).Status And &H8) Then

                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        InUse = False
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Skip Station " & gAuftrag.Station.ToString & " PV(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ")", 0, MyArray)
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                    End If
            End Select
            ' Debug logging for bus jobs follows bit 0 of iVKKDat(29) in each job, replacing what
            ' DRANETRA_INIT chose.
            If (iVKKDat(29) And 1) Then
                DebugMode = True
            Else
                DebugMode = False 'DRANETRA_Anlauf Packet...
            End If
            ' GoForGold runs the whole exchange before returning here, including its completion or
            ' error report.
            GoForGold()
        End If
        InUse = False
    End Sub
    ''' <summary>
    ''' Closes the port and ignores any error while doing so; iVKKInit is not read.
    ''' </summary>
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            If SerialPort.IsOpen Then SerialPort.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Performs one request and reply exchange for gAuftrag. ModbusFunction builds the frame in
    ''' bArray and sets AnzahlErwarte. Each attempt clears the receive buffer, writes the frame and
    ''' polls DatenEmpfangen until a reply of the expected length from the right station and
    ''' function arrives or time runs out. An exception reply, a CRC mismatch or a timeout leads to
    ''' a resend counted in X until X reaches Fehlertoleranz. A good reply is unpacked into
    ''' MyArray(30) onward and handed to DRANETRA_AuftragFertig; a final failure goes to
    ''' DRANETRA_Fehler and marks the station in FehlerStation.
    ''' </summary>
    Sub GoForGold()
        Static AufrufZaehler As Integer
        AufrufZaehler = AufrufZaehler + 1
        Timer1.Enabled = False
        Static InUse As Boolean
        ' A per-instance Static flag makes a call that arrives during a running exchange return at
        ' once; every exit below, the Catch included, clears it together with Ergebnis.
        If InUse Then Exit Sub
        InUse = True
        '---------------------------Auftragstyp 1  Init-----------------------

        '---------------------------Auftragstyp 2  Polling --------------------
        '---------------------------Auftragstyp 3  Befehl --------------------

        '---------------------------Auftragstyp 4  Answer --------------------
        Dim bArray(1024) As Byte
        Dim iIndex As Short
        Dim iAnzahl As Integer
        Dim I As Integer
        Dim X As Integer
        Dim Count As Short

        Dim sCommand As String
        Dim sMeldung As String
        Dim ii As Integer
        Dim FehlerNr As Integer
        Dim Control As Boolean
        Dim i1 As Single, sec As Single
        Dim iSekunde As Integer
        Dim lTicks As Integer
        Dim iPos As Short



        Try
            If SerialPort.IsOpen = False Then SerialPort.Open()
            Select Case gAuftrag.Auftragstyp
                Case 2
                    'NixZuTun
                Case 3
                    ' For a write, each value MyArray(30 + k) is split by I2B into bArray, high
                    ' byte at 13 + 2k and low byte at 14 + 2k on a little-endian platform.
                    For Count = 1 To gAuftrag.Anzahl
                        I2B(MyArray(29 + Count), bArray(14 + (Count - 1) * 2), bArray(13 + (Count - 1) * 2))
                    Next
            End Select
            ' iAnzahl is the frame length including the CRC, for example 8 for a read of holding
            ' registers.
            iAnzahl = ModbusFunction(gAuftrag.Auftragstyp, gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, gAuftrag.VarTyp, MyArray, bArray)
            If DebugMode Then
                sCommand = "-> "
                For iIndex = 1 To iAnzahl
                    sCommand = sCommand & Hex(bArray(iIndex - 1)) & ";"
                Next iIndex
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sCommand, -2, MyArray)
            End If

            ' Trims bArray to the frame length, so the Write below sends exactly the bytes that
            ' were built.
            ReDim Preserve bArray(iAnzahl - 1)

            'Nachricht senden
AusgangLeereBuffer:
            ' Each pass is one send attempt. The label above and Continue Do both start a new
            ' attempt, and Exit Do leads to the final failure report after the loop.
            Do While True

                ' Reopens the port when an earlier attempt closed it before a resend.
                If SerialPort.IsOpen = False Then SerialPort.Open()
                ' OldStation keeps its value per instance across calls. A change of station since
                ' the last exchange closes and reopens the port, and errors there are ignored so
                ' that the send still goes ahead.
                Static OldStation As Integer = 0
                Try
                    If OldStation <> gAuftrag.Station Then
                        OldStation = gAuftrag.Station
                        If SerialPort.IsOpen Then SerialPort.Close() 'py call ...
                        SerialPort.Open()
                    End If
                Catch exStation As Exception
                End Try

                ' Drains and discards whatever is already waiting, so leftover bytes are not taken
                ' as part of this reply.
                LeereBuffer()
                If Environment.OSVersion.Platform = PlatformID.WinCE Then
                Else
                    SerialPort.WriteTimeout = 200
                End If
                ' Outside WinCE the write is limited to 200 ms; a timeout raises an exception that
                ' ends the whole job through the Catch, without a resend.
                SerialPort.Write(bArray, 0, bArray.Length) 'init
                iSekunde = Now.Second
                I = 0
                ii = 0
                i1 = Microsoft.VisualBasic.DateAndTime.Timer
                ' gibt aktuelle Zeit in sec zurück
                lTicks = System.Environment.TickCount
                ' gibt die aktuelle Verarbeitungszeit in ms zurück
                If gAuftrag.Auftragstyp = 3 Then
                    sec = 0.2
                Else
                    sec = 0.3 + AnzahlErwarte * 0.1
                End If
                ii = CInt(sec + 3.0F)
                ' ii is the number of changes of the clock's second to wait. With Fehlertoleranz =
                ' 3 it is 4, and because the first change may come right after the send, one
                ' attempt waits between 3 and 4 seconds.
                ii = Fehlertoleranz * 1 + 1
                Dim lIncre As Integer = 0

                ' Polls until a matching reply is complete (Control) or the time is up; every path
                ' that starts a new attempt leaves Control False.
                Do While (I < ii) And (Not Control) 'ask 3 times or last recieved message and condition form while!
                    If iSekunde <> Now.Second Then
                        I = I + 1
                        iSekunde = Now.Second
                    End If
                    DatenEmpfangen()
                    If lIncre <> bAnzahl Then
                        lIncre = bAnzahl
                    End If

                    If bAnzahl >= 2 Then
                        ' A set top bit in the function byte marks a Modbus exception reply, with
                        ' the exception code in bBuffer(2).
                        If bBuffer(1) And &H80 Then
                            If DebugMode Then
                                sCommand = "<- ERR "
                                For iIndex = 1 To bAnzahl
                                    sCommand = sCommand & Hex(CInt(bBuffer(iIndex - 1))) & ";"

                                Next iIndex
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sCommand, -2, MyArray)
                            End If
                            ' After a 100 ms pause the request is sent again until X reaches
                            ' Fehlertoleranz; after that the job ends with code 10150 and the
                            ' exception code in the message.
                            Sleep(100)

                            If X < Fehlertoleranz Then
                                X = X + 1
                                GoTo AusgangLeereBuffer
                            Else
                                InUse = False
                                Ergebnis = ""
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "MBUS-Code=" & Hex(bBuffer(2)), 10150, MyArray)
                                ' Failure bookkeeping, repeated on every error exit: bit 2 is
                                ' added to the station's Status and its failure count rises,
                                ' restarting at 10 above 32000.
                                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
                                FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                                If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 10
                                Exit Sub 'keine weiter Versuche!
                            End If
                        End If
                    Else                'zu wenige Zeichen
                        Sleep(1)
                    End If
                    'Error from MODBUS.device.....
                    If bAnzahl > 4 Then
                        ' A reply for function 1 to 4 whose byte count is 0 is reported as code
                        ' 10899 together with the bytes that follow it, and it is not retried.
                        If bBuffer(0) = gAuftrag.Station And bBuffer(1) = gAuftrag.Datenbereich Then
                            Select Case gAuftrag.Datenbereich
                                Case 1, 2, 3, 4
                                    If bBuffer(2) = 0 Then
                                        sCommand = ""
                                        For FehlerNr = 3 To bAnzahl - 2                         'Last two is crc
                                            sCommand = sCommand & Hex(bBuffer(FehlerNr)) & ";"

                                        Next 'FehlerNr
                                        InUse = False
                                        Ergebnis = ""
                                        FehlerNr = 899
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "MODBUS ERROR:" & sCommand, 10000 + FehlerNr, MyArray)
                                        FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2 'Kommtfehler
                                        FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                                        If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 10
                                        Exit Sub 'keine weiter Versuche!
                                    End If
                            End Select
                        End If
                    End If
                    ' Enough bytes have arrived. The reply is accepted only when it comes from the
                    ' requested station and carries the requested function code.
                    If bAnzahl >= AnzahlErwarte Then
                        If DebugMode Then
                            sCommand = "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") OK <- " & bAnzahl.ToString & " :"
                            For iIndex = 1 To bAnzahl
                                sCommand = sCommand & Hex(CInt(bBuffer(iIndex - 1))) & ";"

                            Next iIndex
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sCommand, -2, MyArray)
                        End If
                        If bBuffer(0) = gAuftrag.Station Then
                            ' Datenbereich stays 0 when ModbusFunction chose the function itself
                            ' for range code 0, so in that case only the station byte is compared.
                            If gAuftrag.Datenbereich = 0 Then
                                Control = True
                            ElseIf bBuffer(1) = gAuftrag.Datenbereich Then
                                Control = True
                            End If
                        End If
                        ' With station 0 the reply's address byte is not compared, only its
                        ' function code.
                        If gAuftrag.Station = 0 Then
                            If bBuffer(1) = gAuftrag.Datenbereich Then
                                Control = True
                            End If
                        End If
                    Else
                        System.Threading.Thread.Sleep(1)
                    End If
                Loop
                If Control Then
                    Dim bcrcHi As Byte
                    Dim bcrcLo As Byte
                    Dim lcrc As Integer
                    ' The received CRC bytes are saved, then modbus_crc_16 writes the CRC computed
                    ' over the rest into the same two positions, so comparing the saved bytes with
                    ' them checks the frame. A mismatch closes the port and resends while X <
                    ' Fehlertoleranz, and otherwise ends in the failure report.
                    If bAnzahl > 2 Then
                        bcrcHi = bBuffer(bAnzahl - 2)
                        bcrcLo = bBuffer(bAnzahl - 1)
                        lcrc = modbus_crc_16(bBuffer, (bAnzahl - 2))
                        If (bcrcHi <> bBuffer(bAnzahl - 2)) Or (bcrcLo <> bBuffer(bAnzahl - 1)) Then

                            If X < Fehlertoleranz Then
                                X = X + 1
                                SerialPort.Close()
                                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "nochmal senden", -2, MyArray)
                                Control = False
                                Continue Do
                            Else
                                Exit Do
                            End If
                        End If
                    End If

                    ' Count, group and parameter are echoed into MyArray for the host's completion
                    ' handling.
                    MyArray(25) = gAuftrag.Anzahl
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV

                    InUse = False
                    Ergebnis = ""
                    iPos = 0
                    ' Replies to writes (functions 5, 6, 15 and 16) are not unpacked, so
                    ' MyArray(30) onward keeps the values that were sent.
                    If bBuffer(1) <> 5 And bBuffer(1) <> 6 And bBuffer(1) <> 15 And bBuffer(1) <> 16 Then
                    ' bBuffer(2) is the byte count of a read reply. A count of 0 stores 0, 1
                    ' stores the single data byte, and anything larger is read as Anzahl 16-bit
                    ' words starting at bBuffer(3).
                    Select Case bBuffer(2) '2 Byte
                        Case 0 'Nix gefunden oder error
                            MyArray(30) = 0
                        Case 1 'in Bit gefunden
                            MyArray(30) = CShort(bBuffer(3))
                        Case Else '16 Bit gefunden
                            For iIndex = 0 To gAuftrag.Anzahl - 1
                                Dim byte1 As Byte = 0
                                Dim byte2 As Byte = 0
                                ' iPos counts data bytes taken; once it reaches bAnzahl, missing
                                ' bytes read as 0.
                                If iPos < bAnzahl Then
                                    byte1 = bBuffer(3 + iPos)
                                    iPos = iPos + 1
                                End If
                                If iPos < bAnzahl Then
                                    byte2 = bBuffer(3 + iPos)
                                    iPos = iPos + 1
                                End If
                                ' Function 2 replies are combined low byte first and all others
                                ' high byte first, so the bytes &H01, &H2C give 300 normally and
                                ' &H2C01 for function 2.
                                Select Case bBuffer(1)
                                    Case 2 'Intel
                                        MyArray(30 + iIndex) = Me.B2I(byte2, byte1)
                                    Case Else 'All others Motorola
                                        MyArray(30 + iIndex) = Me.B2I(byte1, byte2)
                                End Select
                            Next
                    End Select
                    End If

                    'Transfer Status + Results into local Memory
                    FehlerStation(gAuftrag.Station).Status = 1
                    ' Status has just been set to exactly 1, which drops any earlier error bits,
                    ' and the time of this good reply is recorded.
                    FehlerStation(gAuftrag.Station).Timestamp_LetzterAuftrag = Date.Now

                    '---------------------------Auftragstyp 4 Fertig --------------------
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Exit Sub
                Else
                    ' No matching reply arrived in time, so the port is closed and the request
                    ' resent while X < Fehlertoleranz; after the last attempt Exit Do falls
                    ' through to the failure report.
                    If X < Fehlertoleranz Then
                        X = X + 1
                        SerialPort.Close() 'py...
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "nochmal senden", -2, MyArray)
                        Continue Do  'Nochmal
                    End If
                End If
                Exit Do
            Loop

            ' Final failure after all attempts: reported with code 10005 and counted against the
            ' station.
            InUse = False
            Ergebnis = ""
            FehlerNr = 5
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sMeldung, 10000 + FehlerNr, MyArray)
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 10
        Catch ex As Exception
            ' Any exception, such as a port that will not open or a write timeout, ends the job
            ' with code 10009 and counts as a station failure.
            Ergebnis = ex.Message
            InUse = False
            Ergebnis = ""
            FehlerNr = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString + " ERR " + ex.Message, 10000 + FehlerNr, MyArray)
            FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
            FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
            If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 10
        End Try
    End Sub
    ''' <summary>
    ''' Builds a Short from a high and a low byte: Byte2 goes to index 0 and Byte1 to index 1 of the
    ''' buffer read by BitConverter.ToInt16, so on a little-endian platform B2I(&amp;H01, &amp;H2C)
    ''' is 300 and B2I(&amp;HFF, &amp;HFF) is -1.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        'Wandelt ein Byte-Array um in ein Integer unter rück Tausch der
        'Bytes um das richtige Output Resultat zuerreichen
        Dim Bytes(2) As Byte
        Dim Integer_ As Short

        Bytes(0) = Byte2
        Bytes(1) = Byte1

        Integer_ = System.BitConverter.ToInt16(Bytes, 0)
        B2I = Integer_
    End Function
    ''' <summary>
    ''' Splits a Short with BitConverter.GetBytes: on a little-endian platform bWert1 receives the
    ''' low byte and bWert2 the high byte, so 300 gives &amp;H2C and &amp;H01.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        'iWert wird in zwei einzelne Bytes direkt geswappt (symetrisch)
        Dim Bytes(2) As Byte
        Bytes = System.BitConverter.GetBytes(iWert)
        bWert1 = Bytes(0)
        bWert2 = Bytes(1)
    End Sub
    ''' <summary>
    ''' Builds the request for one job in bArray and returns its length including the CRC. ReadWrite
    ''' is the job type (2 reads, 3 writes) and Funktion is the host's range code. Codes 0, 8, 9, 50
    ''' and 51 are first turned into real Modbus function codes. The frame then holds station,
    ''' function, a 16-bit start address and a function-specific tail, and AnzahlErwarte is set to
    ''' the reply length to wait for. A frame is built only when ASCII_RTU_Modus is 1; otherwise
    ''' nothing is written and 0 is returned.
    ''' </summary>
    Function ModbusFunction(ByVal ReadWrite As Integer, ByVal Station As Integer, ByVal Funktion As Integer, ByVal Offset As Long, _
    ByVal length As Integer, ByVal Typ As Integer, ByVal werte() As Short, ByRef bArray() As Byte) As Integer
        '{ -----------------------------------------------------------------}
        'Achtung: Aufbau eines MODBUS Slaves so:                            }
        'Station = Controller ID Nummer                                     }
        'Offset = beginn der Speicherstelle                                 }
        'Funktion = gewünschter Speicherbereich der angefragt/geschrieben   }
        '           werden soll                                             }
        '  1=Coils (Ausgänge) 00001                                         }
        '  2=Digital Input Status (Eingänge) 10001                          }
        '  3=Input Register (Eingangsregister) 30001 (read only)            }
        '  4=Holding Register (Ausgangsregister) 40001 max length= 127     }
        'Werte = Values                                                     }
        'Typ = Datentyp:                                                    }
        ' kein INTEL Format! (L-H Word = H-L byte) max. 255 Bytes in einem  }
        ' Datenpacket, H/L-Word wird automatisch vertauscht!!!!!            }
        ' bei Read NUR Anfragetelegramm zusammenstellen! Immer !            }
        ' -------------------------------------------------------------------}
        Dim AdrH, HAnzL, H As String
        Dim I As Integer
        Dim crc As Integer
        Dim X As Integer
        Dim Mode As Integer
        '---- übersetzung vom Siemens v24 Funktionen -----------------
        If Funktion = 0 Then
            ' Range 0 picks function 4 for reads and 16 for writes without changing
            ' gAuftrag.Datenbereich, which GoForGold's reply check then treats as a match on
            ' station alone.
            Select Case ReadWrite
                Case 2
                    Funktion = 4
                Case 3
                    Funktion = 16
            End Select
        End If
        ' Range 8 reads holding registers with the address raised by 30000, so offset 5 becomes
        ' 30005 (&H7535); gAuftrag.Datenbereich receives the chosen function so that the reply
        ' check compares against it.
        If Funktion = 8 Then
            Select Case ReadWrite
                Case 2
                    Funktion = 3 'Holding Register
                Case 3
                    Funktion = 16
            End Select
            Offset = Offset + 30000
            gAuftrag.Datenbereich = Funktion
        End If
        ' Range 9 works the same way with 40000 added, so offset 5 gives 40005 (&H9C45).
        If Funktion = 9 Then
            Select Case ReadWrite
                Case 2
                    Funktion = 3 'Holding Register
                Case 3
                    Funktion = 16
            End Select
            Offset = Offset + 40000
            gAuftrag.Datenbereich = Funktion
        End If
        ' Range 50 maps to coil reads (1) and single-coil writes (5).
        If Funktion = 50 Then
            Select Case ReadWrite
                Case 2
                    Funktion = 1 'Coil status
                Case 3
                    Funktion = 5 'Forc single
            End Select
            gAuftrag.Datenbereich = Funktion
            gAuftrag.Datenbereich = Funktion
        End If

        ' Range 51 reads holding registers and writes a single register, or several registers with
        ' function 16 when length is above 1.
        If Funktion = 51 Then
            Select Case ReadWrite
                Case 2
                    Funktion = 3 'Holding Register
                Case 3
                    Funktion = 6 'preset single
                    If length > 1 Then Funktion = 16 'preset multiple
            End Select
            gAuftrag.Datenbereich = Funktion
            gAuftrag.Datenbereich = Funktion
        End If
        '-------------------------------------------------------------
        If ASCII_RTU_Modus = 1 Then
            'für den SIEMENS, auf Merker positiv ausgelegt.... sicher ausserhalb der VKA und oder Datenblöcke
            bArray(0) = CByte(Station) 'StationsOffset
            bArray(1) = CByte(Funktion)
            ' The address is formatted as at least four hex digits and the last four are split
            ' into a high and a low byte, so only its low 16 bits are sent; 300 gives &H01, &H2C.
            AdrH = Hex(Offset)
            AdrH = Right("0000" & AdrH, 4)
            bArray(2) = CByte(Val("&H" & Left(AdrH, 2))) 'high
            bArray(3) = CByte(Val("&H" & Right(AdrH, 2))) 'low
            Select Case Funktion
                ' Bit reads ask for 1 bit with VarTyp 1, 8 bits with VarTyp 2, and otherwise 16
                ' bits per requested value. The expected reply is 5 bytes plus one per started
                ' group of eight bits, so 32 bits expect 9 bytes.
                Case 1
                    Select Case gAuftrag.VarTyp
                        Case 1
                            I = 1
                        Case 2
                            I = 8
                        Case Else
                            I = length * 16
                    End Select

                    H = Hex(I)
                    H = Right("0000" & H, 4)
                    bArray(4) = CByte(Val("&H" & Left(H, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(H, 2))) 'low
                    AnzahlErwarte = 5 + (I + 7) \ 8
                    ModbusFunction = 6
                Case 2
                    Select Case gAuftrag.VarTyp
                        Case 1
                            I = 1
                        Case 2
                            I = 8
                        Case Else
                            I = length * 16
                    End Select
                    H = Hex(I)
                    H = Right("0000" & H, 4)
                    bArray(4) = CByte(Val("&H" & Left(H, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(H, 2))) 'low
                    AnzahlErwarte = 5 + (I + 7) \ 8
                    ModbusFunction = 6
                ' Register reads send the register count, and the reply carries two bytes per
                ' register plus 5 more, so 10 registers expect 25 bytes.
                Case 3, 4
                    I = length
                    H = Hex(I)
                    H = Right("0000" & H, 4)
                    bArray(4) = CByte(Val("&H" & Left(H, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(H, 2))) 'low
                    AnzahlErwarte = 5 + length * 2
                    If Mode = 1 Then AnzahlErwarte = 5 + length * 2 * 2
                    ModbusFunction = 6
                ' Single-coil write: any non-zero value sends &HFF as the high byte (VarTyp 3
                ' sends the value itself, capped at 255), and zero sends &H00. The low byte is
                ' always 0, and the device's echo is expected to be 8 bytes long.
                Case 5
                    If werte(30) Then
                        Select Case gAuftrag.VarTyp
                            Case 3
                                If werte(30) > 255 Then werte(30) = 255
                                bArray(4) = CByte(werte(30))
                            Case Else
                                bArray(4) = 255
                        End Select
                    Else
                        bArray(4) = 0
                    End If
                    bArray(5) = 0
                    AnzahlErwarte = 8
                    ModbusFunction = 6
                Case 6
                    ' Single-register write sends MyArray(30) high byte first; a negative value
                    ' goes out as its 16-bit two's complement, so -1 is sent as &HFF, &HFF.
                    H = Hex(CShort(werte(30)))
                    H = Right("0000" & H, 4)
                    bArray(4) = CByte(Val("&H" & Left(H, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(H, 2))) 'low
                    AnzahlErwarte = 8
                    ModbusFunction = 6
                ' Function 15 fills the same register-style tail as function 16: quantity, byte
                ' count length * 2 and two bytes per value taken from werte(30) on.
                Case 15
                    AdrH = Hex(length)
                    AdrH = Right("0000" & AdrH, 4)
                    bArray(4) = CByte(Val("&H" & Left(AdrH, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(AdrH, 2))) 'low
                    HAnzL = HAnzL & Chr(CInt(length * 2))
                    bArray(6) = CByte(length * 2) 'Byte Count
                    X = 7
                    For I = 1 To length
                        H = Hex(CShort(werte(30 + I - 1)))
                        H = Right("0000" & H, 4)
                        bArray(X) = CByte(Val("&H" & Left(H, 2))) 'high
                        X = X + 1
                        bArray(X) = CByte(Val("&H" & Right(H, 2))) 'low
                        X = X + 1
                    Next
                    AnzahlErwarte = 8
                    ModbusFunction = X
                ' Multiple-register write: quantity, byte count and then each value high byte
                ' first from werte(30) on. X ends at 7 + 2 * length, which is 11 for two values,
                ' and the device's echo is expected to be 8 bytes.
                Case 16
                    AdrH = Hex(length)
                    AdrH = Right("0000" & AdrH, 4)
                    bArray(4) = CByte(Val("&H" & Left(AdrH, 2))) 'high
                    bArray(5) = CByte(Val("&H" & Right(AdrH, 2))) 'low
                    bArray(6) = CByte(length * 2) 'Byte Count
                    X = 7
                    For I = 1 To length
                        H = Hex(CShort(werte(30 + I - 1)))
                        H = Right("0000" & H, 4)
                        bArray(X) = CByte(Val("&H" & Left(H, 2))) 'high
                        X = X + 1
                        bArray(X) = CByte(Val("&H" & Right(H, 2))) 'low
                        X = X + 1
                    Next I
                    AnzahlErwarte = 8
                    ModbusFunction = X
                Case 7
                    AnzahlErwarte = 5
                    ModbusFunction = 2
                Case 11, 12, 17
                    AnzahlErwarte = 5
                    ModbusFunction = 2
            End Select

            ' Appends the CRC after the built bytes; the returned length includes it, for example
            ' 6 + 2 = 8 for a read request.
            crc = modbus_crc_16(bArray, CShort(ModbusFunction))
            ModbusFunction = crc
        End If
    End Function
    Public Function HexToByte(ByVal Instring As String) As Integer
    End Function
    ''' <summary>
    ''' Formats a value as hex with at least two digits: 5 gives "05", 255 gives "FF", and 300 keeps
    ''' all three digits as "12C".
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String
        On Error Resume Next
        ByteToHex = Hex(b)
        If Len(ByteToHex) < 2 Then
            ByteToHex = "0" & ByteToHex
        End If
    End Function
    ''' <summary>
    ''' Treats sstring as pairs of hex digits, adds them modulo 256 and returns the two's complement
    ''' as two hex digits. For example, "0103000006" sums to &amp;H0A and yields "F6". A sum of 0
    ''' yields "00", and a trailing unpaired digit is not summed.
    ''' </summary>
    Public Function LRC(ByVal sstring As String) As String
        On Error Resume Next
        Dim lrc_ As Byte ' LRC to be returned (in Serialtx compliance)
        Dim TEMP As Byte ' Temp value (for Hex data computation)
        Dim lrc_i As Integer
        Dim CHECKSUM As Long

        CHECKSUM = 0
        TEMP = 0
        lrc_ = 0
        '   STRING=":01030000067E"
        '   LEN = CHECKSUM=06A7="A7"   LRC=59
        For lrc_i = 1 To Len(sstring) - 1 Step 2 ' Sum all bytes up
            TEMP = Val("&H" & Mid(sstring, lrc_i, 2))
            ' Only the last two hex digits are kept after each addition, so the running sum stays
            ' modulo 256.
            CHECKSUM = CHECKSUM + TEMP
            LRC = Hex(CHECKSUM)
            If Len(LRC) > 2 Then
                LRC = Right(LRC, 2) 'CHECKSUM (LSB only)
            End If
            CHECKSUM = CLng(Val("&H" & LRC))
        Next lrc_i
        LRC = Right(Hex(CHECKSUM), 2)
        CHECKSUM = CLng(Val("&H" & LRC))
        lrc_ = CByte(255 - CHECKSUM)
        lrc_ = CByte((CInt(lrc_) + 1) And &HFF)

        LRC = ByteToHex(lrc_)
        Return LRC 'Liefert als Return Value die CHECKSUM
    End Function
    ''' <summary>
    ''' Non-blocking poll that reads whatever the driver holds right now and appends it to bBuffer
    ''' at bAnzahl. It returns at once when the port is closed or nothing is waiting. GoForGold
    ''' calls it in a loop with short sleeps, and errors here are only logged, in debug mode.
    ''' </summary>
    Public Sub DatenEmpfangen()
        Dim iAnzahl As Integer
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
        Else
            SerialPort.ReadTimeout = 100
        End If
        Try
            If SerialPort.IsOpen = False Then Exit Sub
            iAnzahl = SerialPort.BytesToRead

            If iAnzahl < 1 Then Exit Sub
            Dim bBufferTemp(iAnzahl - 1) As Byte
            Dim Status(1) As Short
            Status(0) = -1
            Status(1) = CShort(iAnzahl)
            iAnzahl = SerialPort.Read(bBufferTemp, 0, iAnzahl)
            If bBufferTemp.Length > 0 Then
                If bBufferTemp.Length > 1 Then bAnzahl = bAnzahl
                Try
                    Dim JJ As Integer
                    Dim bByte As Byte
                    ' Bytes that do not fit in bBuffer are not stored, yet bAnzahl below still
                    ' grows by the full read length.
                    For JJ = 0 To bBufferTemp.Length - 1
                        bByte = bBufferTemp(JJ)
                        If bAnzahl + JJ - 1 < bBuffer.Length Then bBuffer(bAnzahl + JJ) = bByte
                    Next JJ
                Catch ex As Exception
                End Try
                bAnzahl = bAnzahl + bBufferTemp.Length
            End If

        Catch ex As Exception
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error Datenempfangen..." & ex.ToString, -2, MyArray)
        End Try
    End Sub 'Datenempfangen

    ''' <summary>
    ''' Received bytes are collected by polling in DatenEmpfangen, so this event handler takes no
    ''' action.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived


    End Sub


    ''' <summary>
    ''' Line errors are only logged, in debug mode, followed by a 50 ms pause; any exception here is
    ''' swallowed.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived


            Try
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
                System.Threading.Thread.Sleep(50)
            Catch ex As Exception

            End Try

    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Takes any bytes the driver still holds, then discards them by resetting bAnzahl to 0 and
    ''' zeroing the first 1024 bytes of bBuffer; GoForGold calls it before each send.
    ''' </summary>
    Public Sub LeereBuffer()
        DatenEmpfangen()
        bAnzahl = 0
        System.Array.Clear(bBuffer, 0, 1024)
    End Sub

    ''' <summary>
    ''' Lookup tables for modbus_crc_16, with 256 entries each, indexed by the low CRC byte XORed
    ''' with a data byte.
    ''' </summary>
    Private aCRCHi() As Byte = New Byte() { _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64, _
0, 193, 129, 64, 1, 192, 128, 65, _
0, 193, 129, 64, 1, 192, 128, 65, _
1, 192, 128, 65, 0, 193, 129, 64 _
}

    Private aCRCLo() As Byte = New Byte() { _
0, 192, 193, 1, 195, 3, 2, 194, _
198, 6, 7, 199, 5, 197, 196, 4, _
204, 12, 13, 205, 15, 207, 206, 14, _
10, 202, 203, 11, 201, 9, 8, 200, _
216, 24, 25, 217, 27, 219, 218, 26, _
30, 222, 223, 31, 221, 29, 28, 220, _
20, 212, 213, 21, 215, 23, 22, 214, _
210, 18, 19, 211, 17, 209, 208, 16, _
240, 48, 49, 241, 51, 243, 242, 50, _
54, 246, 247, 55, 245, 53, 52, 244, _
60, 252, 253, 61, 255, 63, 62, 254, _
250, 58, 59, 251, 57, 249, 248, 56, _
40, 232, 233, 41, 235, 43, 42, 234, _
238, 46, 47, 239, 45, 237, 236, 44, _
228, 36, 37, 229, 39, 231, 230, 38, _
34, 226, 227, 35, 225, 33, 32, 224, _
160, 96, 97, 161, 99, 163, 162, 98, _
102, 166, 167, 103, 165, 101, 100, 164, _
108, 172, 173, 109, 175, 111, 110, 174, _
170, 106, 107, 171, 105, 169, 168, 104, _
120, 184, 185, 121, 187, 123, 122, 186, _
190, 126, 127, 191, 125, 189, 188, 124, _
180, 116, 117, 181, 119, 183, 182, 118, _
114, 178, 179, 115, 177, 113, 112, 176, _
80, 144, 145, 81, 147, 83, 82, 146, _
150, 86, 87, 151, 85, 149, 148, 84, _
156, 92, 93, 157, 95, 159, 158, 94, _
90, 154, 155, 91, 153, 89, 88, 152, _
136, 72, 73, 137, 75, 139, 138, 74, _
78, 142, 143, 79, 141, 77, 76, 140, _
68, 132, 133, 69, 135, 71, 70, 134, _
130, 66, 67, 131, 65, 129, 128, 64 _
}


End Class
