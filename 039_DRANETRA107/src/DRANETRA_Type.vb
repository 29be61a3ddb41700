' Drives one data channel for a host program: each DRANETRA_Auftrag call decodes a request array,
' makes sure a TCP connection to port 81 of the named server is open, sends one binary query to
' the device at the request's station address and copies the decoded reply back to the host.
' DRANETRA_INIT records the channel number and flags, DRANETRA_Auftrag does the work and
' DRANETRA_Beenden closes the connection so that the next request reconnects.
' SendRequestGetResponse builds the query frame from gAuftrag, writes it, waits for and reads the
' reply, and unpacks it into 16-bit values chosen by Datenbereich. The request record, the
' connection, the initDone flag and the MyArray buffer are instance fields that these methods
' share, and nothing here locks them, so overlapping calls on one instance would overwrite each
' other's data. Results and errors all go to the host through the HostCallBack object with a
' numeric code, and the informational messages in this file use code 0.
Imports System.Threading.Thread
Imports System.IO
Imports System.Net.Sockets
Imports Schnittstellen

''' <summary>
''' Driver for one channel: one TCP connection to port 81 of the configured server, and one request
''' per DRANETRA_Auftrag call. Results and errors are reported through HostCallBack. Request, connection
''' and buffers are fields, so calls on one instance share them.
''' </summary>
Public Class DRANETRA_Type
    Implements iDRANETRA_Type
    '*** Declare variables for interface
    Private m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Working copy of the host's request array, passed back in every callback. DRANETRA_Auftrag
    ''' copies iVKKDat into it from index 0 and writes decoded reply values from index 30 on, so
    ''' positions that the current request does not reach keep their earlier contents.
    ''' </summary>
    Private MyArray(300) As Short
    Private incoming(300) As Short
#Region " *** local Variables and other DECLARATIONS *** "
    ''' <summary>
    ''' Request number from the latest DRANETRA_Auftrag call; it is handed back unchanged in
    ''' DRANETRA_AuftragFertig.
    ''' </summary>
    Private m_AuftragNR As Short

    Const Version As String = "KOSTAL WR PIKO v1.0.1"

    Private m_KanalNR As Short
    ''' <summary>
    ''' True while the connection opened by DRANETRA_Auftrag counts as usable. A send or receive
    ''' failure and DRANETRA_Beenden set it False, and the next request then closes what is left and
    ''' connects again.
    ''' </summary>
    Public initDone As Boolean = False
    ''' <summary>
    ''' Set in DRANETRA_INIT to iVKKInit(4) plus one, e.g. 2 when the host passes 1.
    ''' </summary>
    Private Fehlertoleranz As Short
    Private Zeile As Short
    Private Counter As Integer = 0
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

#Region "*** Structure S7-VarZugriff ***"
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
        Dim Auftragstyp As Short
    End Structure
    ''' <summary>
    ''' Fields of the request being handled. DRANETRA_Auftrag overwrites it on every call before
    ''' SendRequestGetResponse reads Datenbereich, GR and PV from it, so the fill has to come first.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Public Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure
    Public FehlerStation(256) As FehlerStationType
#End Region

#Region "*** private Structure VerbindungType ***"
    Public Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Integer          ' lokale Verbindungsnummer der SS
        ' wird durch den Treiber
        ' vergeben und verwaltet !
        Dim Status As Integer
    End Structure
    Public Verbindung(255) As VerbindungType
#End Region

#End Region

#Region " *** default fields one need *** "

    ''' <summary>
    ''' Host object that receives every status, error and result report of this class; each report
    ''' carries m_KanalNR and MyArray along with the message or result.
    ''' </summary>
    Property HostCallBack() As iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        ' Definieren einer Eigenschaft
        ' Hiermit kann sich der DRANETRA vom aufrufenden Programm die Adresse des
        ' CallBacks uebergeben laasen.
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ' Anfrage nach der Version
    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        ' Dem Treiber wird die Moeglichkeit gegeben, Version anzuzeigen
        Get
            Return Version
        End Get
    End Property

    ' Initialisieren des Treibers
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        ' The channel number is kept and passed as the first argument of every later callback.
        m_KanalNR = KanalNR
        ' Bit 0 of iVKKInit(19) switches debug output on; a cleared bit leaves DebugMode as it
        ' was. DRANETRA_Auftrag later sets DebugMode again from its own request data.
        If (iVKKInit(19) And 1) Then
            DebugMode = True
        End If
        '*** Loeschen des Returncodes
        iVKKInit(9) = 0
        IsRunning = False
        BinNochDran = False
        ' HostCallBack must be set before this call when debug is on, and before any DRANETRA_Auftrag
        ' call in every case.
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        '*** Eigene Anweisungen

        ' Initialisierungsdatensatz auswerten

        Fehlertoleranz = iVKKInit(4) + 1 ' Anzahl der Stationen nebeneinander mit Fehler

        ' Test auf Komma oder Punkt
        ' Muss aber jede SPS anderes machen, gell!
        Dim x As Double = 3.14
        ' Comparing the text with the Double converts the text under the current culture, so Punkt
        ' ends up True only where "3.14" reads back as 3.14, that is where the period is the
        ' decimal separator.
        If "3.14" = x Then
            Punkt = True
        Else
            Punkt = False
        End If
    End Sub
    Private starting As Boolean = True
    ' Auftrag ausfuehren
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        m_AuftragNR = AuftragNR
        ' Struktur fuellen
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)  'wo beginnen die Daten in der Klemmleiste
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        'Unit-ID = Station
        RS485Adr = gAuftrag.Station 'Treibernummer = Stationsnummer
        Dim i As Short
        ' The port is fixed; only the server name comes from the caller.
        Dim serverport As Int32 = 81

        '*** Auftragsnummer lernen
        gAuftrag.Auftragstyp = iVKKDat(1)
        ' Kopieren der Variablen in die Bereichsmerker des Host's
        For i = 0 To UBound(iVKKDat) 'alles kopieren
            MyArray(i) = iVKKDat(i)
        Next i
        'Debugging anschalten, wenn es uebergeben wurde
        If (iVKKDat(29) And 1) Then
            DebugMode = True
        Else
            DebugMode = False
        End If
        ' A connection is opened only when none is marked usable. Old stream and client objects
        ' are closed first and errors from that are swallowed, since after a failure they may
        ' already be broken or closed.
        If initDone = False Then
            ' do necessary things
            Try
                If Not Stream Is Nothing Then
                    Stream.Close()
                    Stream = Nothing
                End If
            Catch
            End Try
            Try
                If Not TCPClient Is Nothing Then
                    TCPClient.Close()
                    TCPClient = Nothing
                End If
            Catch
            End Try
            Try
                ' Connect blocks until the server accepts or the attempt fails. The 500 ms
                ' timeouts make later Write and Read calls throw instead of waiting without end,
                ' which SendRequestGetResponse turns into codes 400 and 401.
                TCPClient = New Net.Sockets.TcpClient
                TCPClient.Connect(gAuftrag.ServerName, serverport)
                Stream = TCPClient.GetStream()
                initDone = True
                Stream.ReadTimeout = 500
                Stream.WriteTimeout = 500
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & gAuftrag.ServerName & ":" & serverport, 0, MyArray)
            Catch
                ' On failure initDone stays False, so every later request tries to connect again;
                ' this request is dropped with code 402, and on this path BinNochDran is not
                ' reset.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connecting to " & gAuftrag.ServerName & ":" & serverport & " failed", 402, MyArray)
                Exit Sub
            End Try
        End If
        ' Only Auftragstyp 2 talks to the device; type 3 is acknowledged at once and any other
        ' type gets no callback at all.
        If initDone = True Then
            ' do the stuff needed for work
            Select Case gAuftrag.Auftragstyp
                Case 2 'Bitauftrag "0" 
                    Select Case gAuftrag.Datenbereich
                        ' This range matches the Datenbereich cases in SendRequestGetResponse. The
                        ' request description below is reported with code 0 on every request, not
                        ' only in debug mode.
                        Case 0 To 10
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Auftrag: Server: " & gAuftrag.ServerName & ", DB:" & gAuftrag.Datenbereich & ", Anz:" & gAuftrag.Anzahl & ", Offset: " & gAuftrag.Offset & ", Station: " & gAuftrag.Station, 0, MyArray)

                            '*** Read PIKO WR
                            Dim arrResult() As Short ' read data from WR
                            Dim idx As Integer
                            ' Nothing means SendRequestGetResponse has already reported its own
                            ' error code; the 505 report below follows it, so a failed read
                            ' reaches the host twice.
                            arrResult = SendRequestGetResponse()
                            If Not arrResult Is Nothing Then
                                ' fill automation device array with values from WR 
                                For idx = 0 To arrResult.Length - 1
                                    MyArray(30 + idx) = arrResult(idx)
                                Next

                                ' write results to host
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") WR returned nothing", 505, MyArray)
                            End If
                        Case Else
                            ' Datenbereich values outside 0 to 10 are rejected with code 100
                            ' before any network traffic.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Datenbereich not supported (" & gAuftrag.Datenbereich & ")", 100, MyArray)
                    End Select

                Case 3  'Bitauftrag "1" (eriz) 
                    ' Type 3 needs no device access; the host gets MyArray back holding the copied
                    ' request data and whatever results lie beyond it from earlier requests.
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

            End Select
        End If
        ' Reached on every path except the early exit after a failed connect.
        BinNochDran = False
    End Sub

    '*** Ende eines Auftrages
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        '*** Eigener Bereich
        Try
            ' Errors on closing are ignored, including when no connection was ever opened.
            ' initDone is cleared so that the next request connects again.
            If Not Stream Is Nothing Then Stream.Close()
            ' Stream and TCPClient keep their closed objects; DRANETRA_Auftrag closes them again,
            ' ignoring errors, before it reconnects.
            If Not TCPClient Is Nothing Then TCPClient.Close()
        Catch tE As System.Threading.ThreadAbortException
        Catch e As Exception
        End Try
        initDone = False
    End Sub

#End Region

#Region "*** WR END IO ***"
    ''' <summary>
    ''' Minimum reply lengths in bytes. SendRequestGetResponse compares the first read count with
    ''' the member chosen for the Datenbereich and waits for one more read when it is short: 0 uses
    ''' 73, 1 uses 11, 2 uses 15, 3 uses 22, 4 uses 20, 5 uses 11, 6 uses 35, 7 uses 15 and 8 to 10
    ''' use 10.
    ''' </summary>
    Private Enum AntwortpaketSize As Integer
        Betriebswerte = 73
        'von WR: 98 01 00 14 00 40 00 2D 04 03 F1 03 6D 01 F1 03 83 02 6F 03 77 03 5D 03 5E 84 D5 C0 46 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 02 00 00 00 02 00 00 00 00 00 00 00
        '(HEADER) (AC1)      (AC2)                                (AC3)                                (DC1)      (DC2)      (DC3)      (total power)        (day power)
        'get DC E total
        Gesamtenergie = 11

        'von WR: 98 01 00 09 00 18 00 44 61 38 FF FF 00 00 00 00 13 37 
        'get DC E day
        Wechselrichterstatus = 15

        'von WR: 98 01 00 10 07 79 38 33 33 44 57 50 00 00 00 00 00 00 00 00 00 44 61 38 FF FF 13 37
        '(HEADER)        (name)                                                          (status)          (Ende)
        Wechselrichtername = 22

        'von WR: 98 01 00 0e 12 34 56 78 00 00 40 2d 04 f1 03 5e 85 dc 44 57 50 00 00 00 00 00 00 00 00 00
        '(HEADER)        (serial number)                             ...
        Wechselrichterseriennummer = 20

        'von WR: 98 01 00 09 00 18 00 00 00 bb 00 22 00 00 00 00 04 d8
        'TagesEnergie Energie-Counter:
        Tagesenergie = 11

        'von WR: 98 01 00 17 00 e8 00 00 03 67 00 00 00 00 00 00 00 00 c8 00 c8 00 c8 00 1e c8 00 18 60 0a 60 b4 00 09 0b 14 00 64 00 00 
        Wechselrichtereigenschaften = 35

        analoge_Eingaenge = 15

        Einzelabfrage = 10

    End Enum


#Region " Verbindung zum WR (sma-IO) "

#Region "connetion parameters"
    ''' <summary>
    ''' Connection shared by all requests of this instance; created in DRANETRA_Auftrag and closed
    ''' there before a reconnect and in DRANETRA_Beenden.
    ''' </summary>
    Private TCPClient As Net.Sockets.TcpClient
    Private Stream As NetworkStream
#End Region


#Region " abstractions for network connection "

#End Region

    ''' <summary>
    ''' Milliseconds SendRequestGetResponse polls DataAvailable before reading, in 10 ms steps; this
    ''' is separate from the stream's own 500 ms ReadTimeout.
    ''' </summary>
    Private TimeoutRead As Integer = 1000
    Private IP As String
    Private Port As Integer
    ' RS485 Stations- oder Gruppenadresse
    Private RS485Adr As Integer = 255
    ''' <summary>
    ''' Set by DRANETRA_INIT: True when the current culture uses a period as the decimal separator.
    ''' </summary>
    Private Punkt As Boolean
    Private ErrorStatus As Boolean = False
    Private ErrorNumber As Short

    Private FehlerMeldung As String
#End Region
#End Region

#Region "Statics"
    Private RefNR As Short
    Private GlbAnzahl As Short
    ''' <summary>
    ''' When True, sent and received frames are reported as hex text with code 0.
    ''' </summary>
    Private DebugMode As Boolean
    'für Polling
    ' Ein Auftrag laeuft, der nicht beendet werden kann.
    ' Dieser bezieht sich aber auf einDatenbereich, der Auftragnummern vergeben wird.
    Private IsRunning As Boolean
    ' Hier bleibt der Datenbereich, denn der eigentliche WR Auftrag ist beendet,
    ' durch Ausfuehren eines Dateelesebefehles.
    ' Deshalb muss durch den Host noch ein Calcup() ausgefuehrt werden.
    ' Dieser steht deshalb noch irgendwo im Fahrheft.
    Private BinNochDran As Boolean

#End Region

#Region "Functions"
    ''' <summary>
    ''' Sends one query for gAuftrag.Datenbereich to the device at RS485Adr over the open Stream and
    ''' returns the decoded 16-bit values, or Nothing after it has reported an error through the
    ''' callback. It relies on DRANETRA_Auftrag having filled gAuftrag and opened Stream. Callers
    ''' keep Datenbereich within 0 to 10; for other values no case applies, the eight-byte frame
    ''' stays all zeros and two zeros come back.
    ''' </summary>
    Private Function SendRequestGetResponse() As Short()
        ' Default result of two zeros, replaced by whichever Datenbereich case decodes the reply.
        Dim arrResult(1) As Short
        Try
            Dim sendArr() As Byte
            Dim s As String
            Dim received() As Byte
            Dim count As Integer
            Dim startTime As DateTime
            ' Most queries are eight bytes long; Datenbereich 8 to 10 resize the frame to twelve.
            ReDim sendArr(7)

            Try
                Select Case gAuftrag.Datenbereich
                    Case 0 'Net AC
                        Dim chksum As Byte = 0
                        ' The constant 168 is the sum of the fixed bytes 98 (&H62), 3, 0 and 67
                        ' (&H43), and 2 * RS485Adr adds the two address bytes, so chksum brings
                        ' the byte sum of the frame to a multiple of 256. For RS485Adr = 1: 168 +
                        ' 2 = 170, chksum = 256 - 170 = 86, and 170 + 86 = 256. When the sum is
                        ' already a multiple of 256, chksum stays 0.
                        If (168 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((168 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        ' Under default overflow checking, storing the Integer in a Byte fails for
                        ' a station outside 0 to 255; the catch below then ends the request with
                        ' code 512.
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H43
                        sendArr(6) = chksum
                        sendArr(7) = 0
                    Case 1 'Net DC Total
                        Dim chksum As Byte = 0
                        ' Same scheme as above: 170 = 98 + 3 + 69 (&H45).
                        If (170 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((170 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H45
                        sendArr(6) = chksum
                        sendArr(7) = 0
                    Case 2 'Net DC Day
                        Dim chksum As Byte = 0
                        ' Same scheme: 188 = 98 + 3 + 87 (&H57).
                        If (188 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((188 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H57
                        sendArr(6) = chksum
                        sendArr(7) = 0

                    Case 3 'Operating Status
                        Dim chksum As Byte = 0
                        ' Same scheme: 169 = 98 + 3 + 68 (&H44).
                        If (169 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((169 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H44
                        sendArr(6) = chksum
                        sendArr(7) = 0

                    Case 4 'Inverter Name
                        Dim chksum As Byte = 0
                        ' Same scheme: 181 = 98 + 3 + 80 (&H50).
                        If (181 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((181 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H50
                        sendArr(6) = chksum
                        sendArr(7) = 0


                    Case 5 'Serial number
                        Dim chksum As Byte = 0
                        ' Same scheme: 98 + 3 + 157 (&H9D) = 258, which is 2 modulo 256, hence the
                        ' constant 2.
                        If (2 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((2 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H9D
                        sendArr(6) = chksum
                        sendArr(7) = 0

                    Case 6 'Inverter data
                        Dim chksum As Byte = 0
                        ' Same scheme: 245 = 98 + 3 + 144 (&H90).
                        If (245 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((245 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H90
                        sendArr(6) = chksum
                        sendArr(7) = 0


                    Case 7 'Day Counter
                        Dim chksum As Byte = 0
                        ' Same scheme: 207 = 98 + 3 + 106 (&H6A).
                        If (207 + 2 * RS485Adr) Mod 256 <> 0 Then
                            chksum = 256 - ((207 + 2 * RS485Adr) Mod 256)
                        End If
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &H6A
                        sendArr(6) = chksum
                        sendArr(7) = 0

                    Case 8 ' set time
                        ' Datenbereich 8 to 10 send twelve bytes; the three cases differ only in
                        ' bytes 6, 8 and 10, and byte 11 is sent as 0.
                        ReDim sendArr(11)
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &HF0
                        sendArr(6) = 2
                        sendArr(7) = 0
                        sendArr(8) = 1
                        sendArr(9) = 0 ' jahr 0x80 0x07 0x00 0x00 2000
                        Dim chksum As Byte = 0
                        chksum = 256 - ((150 + 2 * RS485Adr) Mod 256)
                        sendArr(10) = 2            'monat   0x01 0x00 0x00 0x00  1
                        sendArr(11) = 0            'chksum  0xAa 0x00 
                    Case 9 ' set time
                        ReDim sendArr(11)
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &HF0
                        sendArr(6) = 2
                        sendArr(7) = 0
                        sendArr(8) = 2
                        sendArr(9) = 0 ' jahr 0x80 0x07 0x00 0x00 2000
                        Dim chksum As Byte = 0
                        chksum = 256 - ((151 + 2 * RS485Adr) Mod 256)
                        sendArr(10) = 3            'monat   0x01 0x00 0x00 0x00  1
                        sendArr(11) = 0            'chksum  0xAa 0x00 
                    Case 10 ' set time
                        ReDim sendArr(11)
                        sendArr(0) = &H62
                        sendArr(1) = RS485Adr
                        sendArr(2) = 3
                        sendArr(3) = RS485Adr
                        sendArr(4) = 0
                        sendArr(5) = &HF0
                        sendArr(6) = 4
                        sendArr(7) = 0
                        sendArr(8) = 1
                        sendArr(9) = 0 ' jahr 0x80 0x07 0x00 0x00 2000
                        Dim chksum As Byte = 0
                        chksum = 256 - ((152 + 2 * RS485Adr) Mod 256)
                        sendArr(10) = 4            'monat   0x01 0x00 0x00 0x00  1
                        sendArr(11) = 0            'chksum  0xAa 0x00 

                End Select
            Catch
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error building request", 512, MyArray)
                Return Nothing
            End Try

            ' Hex gives no leading zero, so a byte of 5 shows as 5 and &H62 as 62.
            s = "--> READ (" & gAuftrag.GR & "/" & gAuftrag.PV & "):"
            For i As Integer = 0 To sendArr.Length - 1
                s = s & " " & Hex(sendArr(i))
            Next
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, s, 0, MyArray)

            Try
                ' Write throws once the 500 ms WriteTimeout passes or the connection is gone; both
                ' end here with code 400.
                Stream.Write(sendArr, 0, sendArr.Length)
            Catch
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connection broken --> try to reconnect", 400, MyArray)
                ' Clearing initDone makes the next DRANETRA_Auftrag close this connection and open a
                ' new one.
                initDone = False
                Return Nothing
            End Try

            ' Wait up to TimeoutRead (1000 ms) for the first reply bytes, checking every 10 ms.
            ' The loop ends quietly on timeout and the Read below still runs; if nothing arrives,
            ' that Read throws after the stream's 500 ms ReadTimeout, which leads to code 401.
            startTime = DateTime.Now
            Do While Not Stream.DataAvailable
                Sleep(10)
                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then Exit Do
            Loop

            ' A 101-byte buffer that starts zeroed; at most 100 bytes are read at first. Read
            ' returns whatever has arrived, which may be less than a full reply.
            ReDim received(100)
            count = 0
            Try
                ' A count of 0 (the peer closed the connection) is not treated as an error here;
                ' the length check below then waits and reports 510.
                count = Stream.Read(received, 0, 100)
                s = "<-- READ (" & gAuftrag.GR & "/" & gAuftrag.PV & "):"
                For i As Integer = 0 To count - 1
                    s = s & " " & Hex(received(i))
                Next
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, s, 0, MyArray)
            Catch ex As Exception
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: connection broken --> try to reconnect: " & ex.ToString(), 401, MyArray)
                ' As on a failed write, the next DRANETRA_Auftrag rebuilds the connection.
                initDone = False
                Return Nothing
            End Try

            Try
                Select Case gAuftrag.Datenbereich
                    Case 0 'Net AC
                        ' A short reply gets one more chance: wait up to TimeoutRead for more
                        ' data, then a single further Read appends it after the bytes already
                        ' held. Only one extra Read is done, so bytes still missing stay 0 in the
                        ' buffer and are decoded as zeros.
                        If count < AntwortpaketSize.Betriebswerte Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ReDim arrResult(17)
                        ' BitConverter reads two bytes in the machine's byte order; on
                        ' little-endian hardware byte 5 is the low byte and byte 6 the high byte.
                        ' The offsets come in runs of consecutive words, 5 to 9, 15 to 19, 25 to
                        ' 29, 35 to 39, 43 to 47 and 51 to 55, eighteen values in all, the last
                        ' ending at byte 56.
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                        arrResult(2) = BitConverter.ToInt16(received, 9)
                        arrResult(3) = BitConverter.ToInt16(received, 15)
                        arrResult(4) = BitConverter.ToInt16(received, 17)
                        arrResult(5) = BitConverter.ToInt16(received, 19)
                        arrResult(6) = BitConverter.ToInt16(received, 25)
                        arrResult(7) = BitConverter.ToInt16(received, 27)
                        arrResult(8) = BitConverter.ToInt16(received, 29)
                        arrResult(9) = BitConverter.ToInt16(received, 35)
                        arrResult(10) = BitConverter.ToInt16(received, 37)
                        arrResult(11) = BitConverter.ToInt16(received, 39)
                        arrResult(12) = BitConverter.ToInt16(received, 43)
                        arrResult(13) = BitConverter.ToInt16(received, 45)
                        arrResult(14) = BitConverter.ToInt16(received, 47)
                        arrResult(15) = BitConverter.ToInt16(received, 51)
                        arrResult(16) = BitConverter.ToInt16(received, 53)
                        arrResult(17) = BitConverter.ToInt16(received, 55)
                    Case 1 'Net DC Total
                        If count < AntwortpaketSize.Gesamtenergie Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' Two words from bytes 5 to 8 make the result.
                        ReDim arrResult(1)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                    Case 2 'Net DC Day
                        If count < AntwortpaketSize.Wechselrichterstatus Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ReDim arrResult(1)
                        ' The status is byte 5 alone, and any nonzero byte 6 replaces it with 7:
                        ' bytes 3, 0 give 3, while 3, 1 give 7.
                        Dim status As Short = received(5)
                        If received(6) <> 0 Then
                            status = 7
                        End If
                        arrResult(0) = status
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                    Case 3 'Operating Status
                        If count < AntwortpaketSize.Wechselrichtername Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' Fifteen text bytes (5 to 19) are packed two per word, earlier byte high
                        ' and later byte low; the eighth word gets byte 19 high and a space low.
                        ' Any byte below 32 becomes a space. On little-endian hardware "A" (65)
                        ' followed by "B" (66) gives 65 * 256 + 66 = 16706.
                        ReDim arrResult(7)
                        For idx As Integer = 0 To 7
                            Dim pair(1) As Byte
                            If idx <> 7 Then
                                pair(0) = received(5 + idx * 2 + 1)
                            Else
                                pair(0) = 32
                            End If
                            pair(1) = received(5 + idx * 2)
                            If pair(0) < 32 Then
                                pair(0) = 32
                            End If
                            If pair(1) < 32 Then
                                pair(1) = 32
                            End If
                            arrResult(idx) = BitConverter.ToInt16(pair, 0)
                        Next
                    Case 4 'Inverter Name
                        If count < AntwortpaketSize.Wechselrichterseriennummer Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' Same packing with seven words: bytes 5 to 17 as text, the seventh word
                        ' ending in a space.
                        ReDim arrResult(6)
                        For idx As Integer = 0 To 6
                            Dim pair(1) As Byte
                            If idx <> 6 Then
                                pair(0) = received(5 + idx * 2 + 1)
                            Else
                                pair(0) = 32
                            End If
                            pair(1) = received(5 + idx * 2)
                            If pair(0) < 32 Then
                                pair(0) = 32
                            End If
                            If pair(1) < 32 Then
                                pair(1) = 32
                            End If
                            arrResult(idx) = BitConverter.ToInt16(pair, 0)
                        Next
                    Case 5 'Serial number
                        If count < AntwortpaketSize.Tagesenergie Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ReDim arrResult(1)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                    Case 6 'Inverter data
                        If count < AntwortpaketSize.Wechselrichtereigenschaften Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' Sixteen text bytes (5 to 20) fill words 0 to 7 with the same packing but
                        ' no forced space; each word has its own Try, so a word that fails stays 0
                        ' and the rest are still filled.
                        ReDim arrResult(11)
                        Try
                            For idx As Integer = 0 To 7
                                Try
                                    Dim pair(1) As Byte
                                    pair(0) = received(5 + idx * 2 + 1)
                                    pair(1) = received(5 + idx * 2)
                                    If pair(0) < 32 Then
                                        pair(0) = 32
                                    End If
                                    If pair(1) < 32 Then
                                        pair(1) = 32
                                    End If
                                    arrResult(idx) = BitConverter.ToInt16(pair, 0)
                                Catch
                                End Try
                            Next
                        Catch
                        End Try
                        ' Bytes 21 and 28 are returned as single byte values, followed by the
                        ' words from bytes 29 to 30 and 31 to 32.
                        arrResult(8) = received(21)
                        arrResult(9) = received(28)
                        arrResult(10) = BitConverter.ToInt16(received, 29)
                        arrResult(11) = BitConverter.ToInt16(received, 31)
                    Case 7 'Day Counter
                        If count < AntwortpaketSize.analoge_Eingaenge Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' Four words from bytes 5 to 12.
                        ReDim arrResult(3)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                        arrResult(2) = BitConverter.ToInt16(received, 9)
                        arrResult(3) = BitConverter.ToInt16(received, 11)
                    Case 8 ' set time
                        If count < AntwortpaketSize.Einzelabfrage Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ' The replies for Datenbereich 8 to 10 share the 10-byte minimum and all
                        ' give two words from bytes 5 to 8.
                        ReDim arrResult(1)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                    Case 9 ' set time
                        If count < AntwortpaketSize.Einzelabfrage Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ReDim arrResult(1)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                    Case 10 ' set time
                        If count < AntwortpaketSize.Einzelabfrage Then
                            startTime = DateTime.Now
                            Do While Not Stream.DataAvailable
                                Sleep(10)
                                If (DateTime.Now - startTime).TotalMilliseconds > TimeoutRead Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "communication error: insufficient number of bytes returned: " & count, 510, MyArray)
                                    Return Nothing
                                End If
                            Loop
                            count = count + Stream.Read(received, count, received.Length - count)
                        End If
                        ReDim arrResult(1)
                        arrResult(0) = BitConverter.ToInt16(received, 5)
                        arrResult(1) = BitConverter.ToInt16(received, 7)
                End Select
            Catch ex As Exception
                ' Any exception while decoding ends the request with code 500, and the caller gets
                ' Nothing.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error handling received data: " & ex.ToString(), 500, MyArray)
                Return Nothing
            End Try
            Return arrResult
        Catch ex As Exception
            ' The outer catch uses the same code 500 for anything raised outside the inner Try
            ' blocks.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error handling received data: " & ex.ToString(), 500, MyArray)
            Return Nothing
        End Try
    End Function
#End Region

End Class
