' Talks to a controller over a serial port using ASCII text frames. Each request is ENQ followed
' by a hex-text header and an address/count field. Replies arrive as NAK, ACK or STX…ETX frames.
' The host configures the port through DRANETRA_INIT, then submits read or write jobs through
' DRANETRA_Auftrag, which runs GoForGold on the calling thread. GoForGold splits a job into
' blocks, sends the first request and polls the port until DatEmpfHandhaben marks the job done or
' about five seconds pass. DatEmpfHandhaben consumes frames from the shared Buffer, stores read
' words, resends on NAK and builds each next request through MasAuftKopfZusStell and
' MasAuftDatenZusStell, with progress kept in iDranetraInDat and results reported back through
' HostCallBack.
Imports System.IO
Imports System.Threading

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type



    ''' <summary>weitergabe der Meldungen an den Host</summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' HostCallBack must be set before DRANETRA_INIT and before any job, because every status
    ''' message, error and completion report in this class goes through m_DRANETRA_Status without a
    ''' check for Nothing.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Job buffer shared with the host. It receives a copy of iVKKDat, read words are stored from
    ''' slot 30 on, and it is passed back with every status and completion report. Slot 1 holds the
    ''' job type, 8 an error code, 10 the resend count and 22 the station number.
    ''' </summary>
    Private iCalrozoAuftrPuffer(300) As Short
    ''' <summary>
    ''' Header and data text of the last request sent. A NAK resends them unchanged, and in the long
    ''' frame format their first two characters (the sequence number) are compared with characters
    ''' 2-3 of each reply.
    ''' </summary>
    Public sMaAuftrKopf As String
    Public sMaAuftrDaten As String

    Private m_AuftragNR As Short


    ''' <summary>
    ''' Parameters of the current job, filled from iVKKDat by DRANETRA_Auftrag: Station from slot
    ''' 22, GR 13, PV 14, VarTyp 15, Datenbereich 23, Offset 24, Anzahl 25 and Auftragstyp 1, where
    ''' 2 reads and 3 writes.
    ''' </summary>
    Structure Auftrag_Structure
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

    Private Const Version As String = "Mitsubishi AJ71 1.24"
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property


    Private m_KanalNR As Short

    ''' <summary>
    ''' Frame control characters; STX and ETX delimit data replies in DatEmpfHandhaben.
    ''' </summary>
    Private DLE As String = Chr(16)
    Private STX As String = Chr(2)
    Private ETX As String = Chr(3)
    Private NAK As String = Chr(21)


    Private SollAnzahl As Integer
    Private STACKBUFFER As String


    Private Const SocketTyp As Integer = 0
    Private Verbindungshandle As Integer
    ''' <summary>
    ''' Received text not yet consumed. DatenSammeln and Event_Bearbeiten append to it,
    ''' DatEmpfHandhaben cuts complete frames out of it, and it is cleared before every send.
    ''' </summary>
    Private Buffer As String = String.Empty

    ''' <summary>
    ''' Created on COM1 here; DRANETRA_INIT renames and reconfigures it before opening.
    ''' </summary>
    Public WithEvents SerialPort As New OpenNETCF.IO.Serial.Port("COM1")

    Private SK_Status(255) As Short

    Private Auftragfertig As Boolean = False


    Private z1 As Integer
    Private Ergebnis As String

    ''' <summary>
    ''' Job state shared by all methods: 0 is set to 1 after the first send, 1 is the done flag, 2
    ''' the retry limit, 3 the sequence number, 4 mode bits (1 checksum, 2 short frames), 5 block
    ''' size, 6 number of full blocks, 7 leftover words, 8 blocks finished, 9 current start address,
    ''' 10 words in the current block, 11 address text length, 12 retries used and 13 an error code.
    ''' </summary>
    Public iDranetraInDat(19) As Short


    Private Daten As String
    Private P As Short
    Private S As Short

    Private IsRunning As Boolean

    Private BinNochDran As Boolean

    Private m_Status As Short

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    Private ModusEvent As Boolean



    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short


    Private DebugMode As Boolean
    Private SPB As Short
    Private Fehlertoleranz As Short
    Private Baudrate As String
    Private vWert As Double
    Private NOP As String
    Private NOP1 As String
    Private NOP2 As String
    Private Int1 As Short
    Private Int2 As Short

    Private RetSingle As Single
    Private RetLong As Int32
    Private RetString As String


    Private TT0 As Long
    Private TT1 As Long
    Private TT2 As Long
    Private TT3 As Long


    Private tw As TextWriter = Nothing


    Private EVENT_THREAD As System.Threading.Thread

    Private EVENT_THREAD_beenden As Boolean = False

    Private lastOutput As Integer = 0
    Private m_bFehler As Boolean = False


    ''' <summary>
    ''' Reads the port settings from iVKKInit and reports the result in iVKKInit(9): 0 when the port
    ''' is open, 1000 for a port number outside 1 to 99, 1007 when it did not open. Any exception
    ''' ends up in the empty Catch, leaving the remaining steps undone.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 1 of slot 19 switches debug messages on; only a later job's iVKKDat(29) switches
            ' them off again.
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If

            iVKKInit(9) = 0

            IsRunning = False
            Auftragfertig = False
            BinNochDran = False


            'Port konfig aus den Standart Modulinitialisierungspuffer einlesen und SeiellInitialisieren


            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, iCalrozoAuftrPuffer)


            ' Checked before the port is touched, so with code 1000 the sub exits with the port
            ' unchanged.
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If

            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"

            If SerialPort.IsOpen Then SerialPort.Close() ' Port schließen

            ' The code is the baud rate divided by ten, e.g. 960 selects 9600 and 11520 selects
            ' 115200; any unlisted code falls back to 9600.
            Select Case iVKKInit(5)
                Case 11
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_110
                Case 30
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_300
                Case 60
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_600
                Case 120
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_1200
                Case 240
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_2400
                Case 960
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_9600
                Case 1440
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_14400
                Case 1920
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_19200
                Case 3840
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_38400
                Case 5760
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_57600
                Case 11520
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_115200
                Case Else
                    SerialPort.Settings.BaudRate = OpenNETCF.IO.Serial.BaudRates.CBR_9600
            End Select

            ' Bit 4 turns parity on and bit 8 then picks odd over even; bit 8 without bit 4 has no
            ' effect. Example: 4 + 1 = 5 gives 7 data bits with even parity.
            If iVKKInit(6) And 4 Then
                If iVKKInit(6) And 8 Then
                    SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.Odd
                Else : SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.Even
                End If
            Else
                SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.None
            End If

            If iVKKInit(6) And 1 Then '7E -> 7 Bit
                SerialPort.Settings.ByteSize = 7
            Else '8N -> 8 Bit
                SerialPort.Settings.ByteSize = 8
            End If

            If iVKKInit(6) And 2 Then
                SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.Two
            Else
                SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.One
            End If
            'Other Configuration Parameters
            SerialPort.InputLen = 0
            ' A threshold of 1 lets the port signal as soon as a single byte has been received.
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0
            SerialPort.DetailedSettings.ErrorChar = "?"
            SerialPort.DetailedSettings.EOFChar = Chr(26)
            SerialPort.DetailedSettings.DTRControl = OpenNETCF.IO.Serial.DTRControlFlows.Enable

            SerialPort.DetailedSettings.XonChar = Chr(17)
            SerialPort.DetailedSettings.XoffChar = Chr(19)
            SerialPort.DetailedSettings.ReplaceErrorChar = False
            'Now, let's open the serial port
            SerialPort.Open()

            'Let's check that it is open
            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PORT NOT OPEN " & _
                SerialPort.PortName & " , " & _
                SerialPort.Settings.BaudRate.ToString & "," & _
                SerialPort.Settings.Parity.ToString & "," & _
                SerialPort.Settings.ByteSize.ToString & "," & _
                SerialPort.Settings.StopBits.ToString, 0, iCalrozoAuftrPuffer)
            Else : m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init OK " & _
                SerialPort.PortName & " , " & _
                SerialPort.Settings.BaudRate.ToString & "," & _
                SerialPort.Settings.Parity.ToString & "," & _
                SerialPort.Settings.ByteSize.ToString & "," & _
                SerialPort.Settings.StopBits.ToString, 0, iCalrozoAuftrPuffer)
            End If

            Fehlertoleranz = iVKKInit(4) + 1


            If SerialPort.IsOpen Then iVKKInit(9) = 0 'Fehler



            ' Block size is fixed at 60 words and written back to iVKKInit(8) so the host sees it;
            ' as iDranetraInDat(5) it drives the block splitting in GoForGold.
            iVKKInit(8) = 60

            iDranetraInDat(5) = iVKKInit(8) 'Limit
            ' Mode bits from iVKKInit(7) select checksum (bit 1) and short frame format (bit 2)
            ' for all later requests and replies.
            iDranetraInDat(4) = iVKKInit(7)
            ' Maximum number of resends after a NAK.
            iDranetraInDat(2) = iVKKInit(4)
            ' The sequence number starts at 1; MasAuftKopfZusStell increments it before use, so
            ' the first request carries 2.
            iDranetraInDat(3) = 1
            iDranetraInDat(0) = 0

            iCalrozoAuftrPuffer(0) = 0
            iCalrozoAuftrPuffer(1) = 0
            iCalrozoAuftrPuffer(2) = 0
            iCalrozoAuftrPuffer(3) = 0

        Catch
        Finally
            Try
            Catch ex As Exception
                'nix tun
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Background polling loop: after a 100 ms start delay it reports with code -2, then moves any
    ''' received bytes into Buffer and parses them about once per millisecond.
    ''' </summary>
    Public Sub Event_Bearbeiten()

        Try
            System.Threading.Thread.Sleep(100)

        Catch ex As Exception

        End Try

        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Mitsubishi AJ71 1.24 -> Threading active", -2, iCalrozoAuftrPuffer)
        ' Runs until DRANETRA_Beenden sets EVENT_THREAD_beenden. Exceptions inside a pass are
        ' swallowed, so the loop keeps polling.
        Do Until EVENT_THREAD_beenden

            Try

                System.Threading.Thread.Sleep(1)

                If SerialPort.IsOpen = True Then
                    'Check if there is any data to be read
                    If SerialPort.InBufferCount > 0 Then

                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Thread Data income: " & SerialPort.InBufferCount.ToString, 0, iCalrozoAuftrPuffer)
                        Dim Puffer() As Byte
                        ' The ReDim is replaced by the array returned by Input, so Puffer's length
                        ' comes from what Input actually delivered.
                        ReDim Puffer(SerialPort.InBufferCount - 1)
                        Puffer = SerialPort.Input
                        If Puffer.Length > 0 Then
                            ' Bytes are decoded as ASCII and appended, so a frame split over
                            ' several reads is completed on a later pass.
                            Buffer = Buffer & System.Text.Encoding.ASCII.GetString(Puffer, 0, Puffer.Length)
                            DatEmpfHandhaben()
                        End If
                    End If
                End If


            Catch ex As Exception

            End Try

        Loop

    End Sub

    ''' <summary>
    ''' Runs one job to its end on the calling thread: it stores the job parameters, then GoForGold
    ''' blocks until the reply chain finishes or times out. While BinNochDran is set, a further call
    ''' returns at once without any message.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        If BinNochDran = True Then Exit Sub

        BinNochDran = True


        ' Debug output follows bit 1 of iVKKDat(29) for each job, overriding the setting from
        ' DRANETRA_INIT.
        If (iVKKDat(29) And 1) Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        Dim Puffer As String
        Dim z1 As Short


        m_AuftragNR = AuftragNR

        'Request für weitergabe von Daten merken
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

        'Offene Auftrags Parameter puffer
        For z1 = 0 To UBound(iVKKDat)
            iCalrozoAuftrPuffer(z1) = iVKKDat(z1)
        Next z1

        'Kopfdaten
        For z1 = 0 To 19
            iCalrozoAuftrPuffer(z1) = iVKKDat(z1)
        Next z1


        ' Clears the done flag so the completion check in DatEmpfHandhaben starts fresh.
        iDranetraInDat(1) = 0

        GoForGold()

        TT0 = Environment.TickCount
        'auftrag beendet

        BinNochDran = False

    End Sub

    ''' <summary>
    ''' Sets the stop flag for Event_Bearbeiten and waits 100 ms before closing the port. That is
    ''' long enough for a loop pass that sleeps 1 ms to see the flag.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try

            EVENT_THREAD_beenden = True

            System.Threading.Thread.Sleep(100)

            SerialPort.Close()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Parses Buffer in three stages, NAK, then ACK, then an STX data frame. Each stage removes its
    ''' frame from Buffer only once it is complete, and incomplete frames stay for the next call. A
    ''' stage that finishes a block builds and sends the request for the next one.
    ''' </summary>
    Public Sub DatEmpfHandhaben()

        Dim bWert1 As Byte
        Dim bWert2 As Byte
        Dim sWert As String
        Dim i2Wert As Integer
        Dim sString As String
        Dim ErrorCode As String

        Dim AuftragFertig As Boolean = False

        Dim Puffer As String

        Dim iPoint As Integer
        Dim i As Integer
        Dim sWert1 As String

        Dim iLength As Integer
        Dim iLenData As Integer
        Dim iETXPoint As Integer
        Dim iACKPoint As Integer
        Dim iSTXPoint As Integer

        Dim iNAKPoint As Integer

        If Buffer = "" Then Exit Sub

        iLength = Len(Buffer)

        ' InStr positions are 1-based, and 0 means the character is absent.
        iSTXPoint = InStr(1, Buffer, STX)
        iACKPoint = InStr(1, Buffer, Chr(6))
        iNAKPoint = InStr(1, Buffer, Chr(21))

        If iNAKPoint > 0 Then
            If iDranetraInDat(4) And 2 Then
                iLenData = 6 '2Kopf/4Dat

            Else
                iLenData = 8 'Kopf/Data/ETX

            End If

            ' A NAK frame is 6 characters after the marker in short format and 8 in long format.
            ' Example: a 9-character Buffer with NAK at 1 and iLenData 8 gives 9 - 1 = 8, so the
            ' frame is complete; Mid takes all 9 characters, Right keeps 0, and Buffer ends up
            ' empty.
            If iLength - iNAKPoint >= iLenData Then 'Wir  Kopfdaten ?

                Puffer = Mid(Buffer, iNAKPoint, iLenData + 1)
                
                Buffer = Left(Buffer, iNAKPoint - 1) & Right(Buffer, iLength - (iNAKPoint + iLenData))
               


                'Puffer Prüfen
                If iDranetraInDat(4) And 2 Then

                Else
                    ' In long format, a NAK carrying a different sequence number skips the resend.
                    If (Left(sMaAuftrKopf, 2) <> Mid(Puffer, 2, 2)) Then
                        GoTo naechster_Lauf
                    End If
                End If
                ' Resends the unchanged request until iDranetraInDat(2) retries are used up, then
                ' ends with error 1008. An ACK or data reply resets the counter to 0.
                If iDranetraInDat(12) < iDranetraInDat(2) Then
                    'send Command Again Here
                    Seriell_Output(Chr(5) & sMaAuftrKopf & sMaAuftrDaten)
                    iDranetraInDat(12) = iDranetraInDat(12) + 1
                    iCalrozoAuftrPuffer(10) = iCalrozoAuftrPuffer(10) + 1
                    If iCalrozoAuftrPuffer(10) > 32000 Then iCalrozoAuftrPuffer(10) = 0
                Else
                    ' After the last retry only error code 1008 is set. The job is not marked done
                    ' here, so GoForGold keeps waiting until its timeout.
                    iDranetraInDat(0) = 0 'Thread beenden
                    iDranetraInDat(13) = 1008
                    'fehler
                End If
            End If
naechster_Lauf:
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR(NAK) :" & Buffer, 0, iCalrozoAuftrPuffer)
        End If

        'ACK ******************************************************
        If iACKPoint > 0 Then
            If iDranetraInDat(4) And 2 Then
                iLenData = 4 'ACK/ETX
            Else
                iLenData = 6 'Kopf/ACK/ETX

            End If

            ' The ACK frame is 4 characters after the marker in short format and 6 in long format;
            ' the completeness check and cut work as in the NAK stage.
            If iLength - iACKPoint >= iLenData Then 'Wir  Kopfdaten ?

                Puffer = Mid(Buffer, iACKPoint, iLenData + 1)
                Buffer = Left(Buffer, iACKPoint - 1) & Right(Buffer, iLength - (iACKPoint + iLenData))

                'Puffer Prüfen
                If iDranetraInDat(4) And 2 Then

                Else
                    If (Left(sMaAuftrKopf, 2) <> Mid(Puffer, 2, 2)) Then
                        GoTo naechster_Lauf1
                    End If
                End If

                ' An ACK answers a write block: the retry count starts over, and the same block
                ' accounting as for data replies decides between the next block and completion.
                iDranetraInDat(12) = 0
                iDranetraInDat(8) = iDranetraInDat(8) + 1
                'Events auslösen

                If iDranetraInDat(8) >= iDranetraInDat(6) Then
                    If iDranetraInDat(7) > 0 Then
                        iDranetraInDat(9) = iDranetraInDat(9) + iDranetraInDat(5)
                        iDranetraInDat(10) = iDranetraInDat(7)
                        iDranetraInDat(7) = 0
                    Else
                        iDranetraInDat(1) = 1
                        AuftragFertig = True
                    End If
                Else
                    iDranetraInDat(9) = iDranetraInDat(9) + iDranetraInDat(5)
                    iDranetraInDat(10) = iDranetraInDat(5)
                End If

                ' When a block remains, the next request is built. A build error is copied to slot
                ' 8 and nothing is sent, so the job is not marked done and GoForGold runs into its
                ' timeout.
                If iDranetraInDat(1) = 1 Then
                Else
                    MasAuftKopfZusStell()
                    MasAuftDatenZusStell()
                    If iDranetraInDat(13) > 0 Then
                        iCalrozoAuftrPuffer(8) = iDranetraInDat(13)
                        GoTo Wieder_Raus
                    End If

                    'send Command
                    Seriell_Output(Chr(5) & sMaAuftrKopf & sMaAuftrDaten)
                End If

            End If
        End If

        'Orginal Verarbeiten
naechster_Lauf1:
        If iSTXPoint > 0 Then
            Puffer = ""

            iETXPoint = InStr(1, Buffer, ETX)
            'Prüfsumme undat
            If iDranetraInDat(4) And 1 Then
                ' In checksum mode the two checksum characters after ETX must also have arrived.
                ' They are removed from Buffer together with the frame but are not part of Puffer.
                If iETXPoint > iSTXPoint And iLength >= iETXPoint + 2 Then
                    Puffer = Mid(Buffer, iSTXPoint, iETXPoint + 1 - iSTXPoint)
                    Buffer = Left(Buffer, iSTXPoint - 1) & Right(Buffer, iLength - (iETXPoint + 2))
                End If
            Else
                ' Without checksum mode the frame ends at ETX.
                If iETXPoint > iSTXPoint Then
                    Puffer = Mid(Buffer, iSTXPoint, iETXPoint + 1 - iSTXPoint)
                    Buffer = Left(Buffer, iSTXPoint - 1) & Right(Buffer, iLength - (iETXPoint))
                End If
            End If

            ' Puffer stays empty until a full frame has arrived, so iLength 0 skips the data
            ' stage.
            iLength = Len(Puffer)


            ' The minimum frame holds one word. In long format that is 12 characters: STX, 6
            ' header characters, 4 hex digits, ETX. The short format has 4 header characters,
            ' giving 10.
            If iDranetraInDat(4) And 2 Then 'Kurzdaten
                iLenData = 10
            Else
                iLenData = 12
            End If
            'Data Saving
            If iLength >= iLenData Then


                ' Data words start at character 8 in long frames and at 6 in short ones. A long
                ' reply with a different sequence number is left unprocessed.
                If (iDranetraInDat(4) And 2) = 0 Then
                    If (Left(sMaAuftrKopf, 2) <> Mid(Puffer, 2, 2)) Then
                        GoTo Wieder_Raus
                    Else
                        iLenData = 8
                    End If
                Else
                    iLenData = 6
                End If

                iDranetraInDat(12) = 0

                ' Number of words is (iLength - iLenData) / 4. Example: a long frame of 248
                ' characters gives (248 - 8) / 4 = 60 words at characters 8-11, 12-15 and so on,
                ' with the ETX at 248 left out.
                For i = 1 To ((iLength - iLenData) / 4)

                    'Word auslesen
                    Dim dfg As String
                    dfg = Mid(Puffer, iLenData + ((i - 1) * 4), 4)
                    i2Wert = Val("&H" & dfg)
                    'Daten verarbeiten

                    Dim iIndex As Integer = 29 + i + (CInt(iDranetraInDat(8)) * CInt(iDranetraInDat(5)))
                    ' Stops at the end of iCalrozoAuftrPuffer instead of raising, so extra words
                    ' in a reply are dropped.
                    If iIndex < 0 Or iIndex > UBound(iCalrozoAuftrPuffer) Then Exit For
                    iCalrozoAuftrPuffer(iIndex) = i2Wert

                Next i
                iDranetraInDat(8) = iDranetraInDat(8) + 1

                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "OK :" & Puffer, 0, iCalrozoAuftrPuffer)

                'Events auslösen

                If iDranetraInDat(8) >= iDranetraInDat(6) Then
                    If iDranetraInDat(7) > 0 Then
                        iDranetraInDat(9) = iDranetraInDat(9) + iDranetraInDat(5)
                        iDranetraInDat(10) = iDranetraInDat(7)
                        iDranetraInDat(7) = 0
                    Else
                        iDranetraInDat(1) = 1
                        AuftragFertig = True
                    End If
                Else
                    iDranetraInDat(9) = iDranetraInDat(9) + iDranetraInDat(5)
                    iDranetraInDat(10) = iDranetraInDat(5)
                End If

                If iDranetraInDat(1) = 1 Then
                    iDranetraInDat(1) = iDranetraInDat(1)
                Else


                    ' Vorlauf Kopf
                    MasAuftKopfZusStell()

                    'Vorlauf Daten
                    MasAuftDatenZusStell()
                    If iDranetraInDat(13) > 0 Then
                        iCalrozoAuftrPuffer(8) = iDranetraInDat(13)
                        GoTo Wieder_Raus
                    End If
                    'send Comman
                    Seriell_Output(Chr(5) & sMaAuftrKopf & sMaAuftrDaten)

                End If

            End If

        End If

        '    'Buffer verarbeitet , Rest ist wieder für den Buffer

Wieder_Raus:
        ' The local AuftragFertig differs from the field only in case, which VB ignores. Me. is
        ' therefore needed to reach the field that ends the wait loop in GoForGold.
        If AuftragFertig Then
            iCalrozoAuftrPuffer(1) = iCalrozoAuftrPuffer(1)
            ' Slots 25, 13 and 14 are restored from the job so the host gets back the requested
            ' count and GR/PV.
            iCalrozoAuftrPuffer(25) = gAuftrag.Anzahl
            iCalrozoAuftrPuffer(13) = gAuftrag.GR
            iCalrozoAuftrPuffer(14) = gAuftrag.PV
            IsRunning = False
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iCalrozoAuftrPuffer)
            Me.Auftragfertig = True
        End If


        ' After completion the parsed values, count and GR/PV go back to the host in
        ' iCalrozoAuftrPuffer.
        If Buffer <> "" Then

            iSTXPoint = InStr(1, Buffer, STX)
            iACKPoint = InStr(1, Buffer, Chr(6))
            iNAKPoint = InStr(1, Buffer, Chr(21))

            ' Leftover text containing no NAK, ACK or STX can never start a frame and is dropped.
            ' More than 512 characters is dropped as well, which bounds Buffer.
            If iNAKPoint = 0 And iACKPoint = 0 And iSTXPoint = 0 Then
                Buffer = ""
            End If

            If Len(Buffer) > 512 Then
                Buffer = ""
            End If


        End If

    End Sub

    ''' <summary>
    ''' Builds sMaAuftrKopf from, in order: the sequence number as two hex digits (long format
    ''' only), the station as two hex digits plus "FF", the command and the area letter. Example: a
    ''' long-format read of area D at station 5 with sequence 10 gives "0A05FFWR0D". On error
    ''' sMaAuftrKopf is left empty and code 1003 goes into iDranetraInDat(13).
    ''' </summary>
    Private Sub MasAuftKopfZusStell()

        sMaAuftrKopf = ""

        ' The sequence number is incremented on every build, even one that fails. It wraps from
        ' 255 back to 1, so 0 is never sent.
        iDranetraInDat(3) = iDranetraInDat(3) + 1

        If iDranetraInDat(3) > 255 Then
            iDranetraInDat(3) = 1
        End If

        If (iDranetraInDat(4) And 2) = 0 Then
            If iDranetraInDat(3) < 16 Then
                sMaAuftrKopf = sMaAuftrKopf & "0" & Hex(iDranetraInDat(3))
            Else
                sMaAuftrKopf = sMaAuftrKopf & Hex(iDranetraInDat(3))
            End If
        End If

        ' The station comes from slot 22, copied there from iVKKDat(22); only 0 to 31 are
        ' accepted.
        If iCalrozoAuftrPuffer(22) >= 0 And iCalrozoAuftrPuffer(22) < 32 Then
            If iCalrozoAuftrPuffer(22) < 16 Then
                sMaAuftrKopf = sMaAuftrKopf & "0" & Hex(iCalrozoAuftrPuffer(22)) & "FF"
            Else
                sMaAuftrKopf = sMaAuftrKopf & Hex(iCalrozoAuftrPuffer(22)) & "FF"
            End If
        Else
            sMaAuftrKopf = ""
            ' Invalid Station
            iDranetraInDat(13) = 1003
            Exit Sub
        End If

        ' Types other than 2 and 3 get no command, and GoForGold builds headers only for these
        ' two.
        If gAuftrag.Auftragstyp = 2 Then
            sMaAuftrKopf = sMaAuftrKopf & "WR0"
        ElseIf gAuftrag.Auftragstyp = 3 Then
            sMaAuftrKopf = sMaAuftrKopf & "WW0"
            ' Nur write wenn ab d
            If gAuftrag.Datenbereich > 2 Then
                sMaAuftrKopf = ""
                iDranetraInDat(13) = 1003
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iCalrozoAuftrPuffer)
                Exit Sub
            End If
        End If

        ' Area codes outside the list, including 0, select D.
        Select Case gAuftrag.Datenbereich
            Case 1
                sMaAuftrKopf = sMaAuftrKopf & "R"
            Case 2
                sMaAuftrKopf = sMaAuftrKopf & "W"
            Case 3
                sMaAuftrKopf = sMaAuftrKopf & "X"
            Case 4
                sMaAuftrKopf = sMaAuftrKopf & "Y"
            Case 7
                sMaAuftrKopf = sMaAuftrKopf & "M"
            Case 8
                sMaAuftrKopf = sMaAuftrKopf & "B"
            Case Else
                sMaAuftrKopf = sMaAuftrKopf & "D"
        End Select
    End Sub

    ''' <summary>
    ''' Builds sMaAuftrDaten from a 4-character start address, the word count as two hex digits, for
    ''' writes the words themselves, and in checksum mode two checksum digits. On Error Resume Next
    ''' carries on past any failing step.
    ''' </summary>
    Private Sub MasAuftDatenZusStell()
        On Error Resume Next
        Dim iWert As Int32
        Dim sString As String
        Dim i As Integer
        Dim iLength As Integer
        Dim iLenData As Integer
        Dim Checksum As Long

        ' Both checks apply to the current block: a start address above 9255 gives 1005, start
        ' plus count above 9255 gives 1006. Either way sMaAuftrDaten is left unchanged.
        If iDranetraInDat(9) > 9255 Then
            iDranetraInDat(13) = 1005 'Offset Error
            Exit Sub
        End If
        If iDranetraInDat(9) + iDranetraInDat(10) > 9255 Then
            iDranetraInDat(13) = 1006 'Anzahl
            Exit Sub
        End If


        sString = LTrim(Str(iDranetraInDat(9)))

        ' Areas 0, 1 and 7 send the address in decimal, and 2, 3, 4 and 8 in hex; any other area
        ' keeps the decimal text from above. Example for address 100: "0100" in decimal, and
        ' "0064" in hex after padding.
        Select Case gAuftrag.Datenbereich
            Case 0, 1, 7
                sString = LTrim(Str(iDranetraInDat(9)))
            Case 2, 3, 4, 8
                sString = LTrim(Hex(iDranetraInDat(9)))
        End Select

        iDranetraInDat(11) = Len(sString)
        If iDranetraInDat(11) < 4 Then
            sString = sString.PadLeft(4, "0"c)
        End If

        sMaAuftrDaten = sString
        ' Count as two hex digits: 60 gives "3C" and 5 gives "05".
        If iDranetraInDat(10) < 16 Then
            sMaAuftrDaten = sMaAuftrDaten & "0" & Hex(iDranetraInDat(10))
        Else
            sMaAuftrDaten = sMaAuftrDaten & Hex(iDranetraInDat(10))
        End If

        ' Write job: appends the current block's words from iCalrozoAuftrPuffer as 4 hex digits
        ' each. They are taken from the same index range that reads fill.
        If iCalrozoAuftrPuffer(1) = 3 Then
            Dim sb As New System.Text.StringBuilder(sMaAuftrDaten)


            ' Range of 1-based word numbers for the current block. Example: the second 60-word
            ' block gives l = 61 and h = 120, read from slots 90 to 149.
            Dim l As Integer = (iDranetraInDat(5) * iDranetraInDat(8)) + 1
            Dim h As Integer = (iDranetraInDat(5) * iDranetraInDat(8)) + iDranetraInDat(10)
            For i = l To h
                iWert = Int(iCalrozoAuftrPuffer(29 + i))
                ' Hex of a Short yields at most four digits, and a negative value comes out as its
                ' 16-bit pattern, e.g. -1 as "FFFF".
                sString = Hex(CShort(iWert))
                iLength = Len(sString)
                If iLength < 4 Then
                    sString = StrDup(4 - iLength, "0"c) & sString
                End If
                sb = sb.Append(sString)
            Next i
            sMaAuftrDaten = sb.ToString

        End If

        ' The checksum is the sum of the ASCII codes of header and data, and its last two hex
        ' digits are appended. Example: a sum of 935 is 3A7 in hex and appends "A7".
        If iDranetraInDat(4) And 1 Then
            sString = sMaAuftrKopf & sMaAuftrDaten
            Checksum = 0
            For i = 1 To Len(sString)
                Checksum = Checksum + Asc(Mid(sString, i, 1))
            Next i
            sMaAuftrDaten = sMaAuftrDaten & Right(Hex(Checksum), 2)
        End If
    End Sub

    ''' <summary>
    ''' Only job types 2 and 3 do anything. It builds the header, splits the count into blocks,
    ''' builds the first data field, clears Buffer and sends. It then polls the port itself until
    ''' DatEmpfHandhaben sets Auftragfertig or the timeout hits. An error code in iDranetraInDat(13)
    ''' is raised as an exception and reported with 10002.
    ''' </summary>
    Private Sub GoForGold()
        Static Durchlauf As Integer

        Durchlauf = Durchlauf + 1

        ' Durchlauf wraps back to 0 after 32000.
        If Durchlauf > 32000 Then
            Durchlauf = 0
        End If


        TT1 = Environment.TickCount

        IsRunning = True


        ' Puffer
        Dim bPuffer(10240) As Byte

        Dim lWDx As Integer = 1
        'Read List

        Try
            If gAuftrag.Auftragstyp = 2 Or gAuftrag.Auftragstyp = 3 Then

                MasAuftKopfZusStell()

                'zeichen checken

                If iDranetraInDat(13) > 0 Then
                    ' Header or data errors leave their code in iDranetraInDat(13). The exception
                    ' reports them to the host with 10002.
                    Throw New Exception("iDranetraInDat(13) > 0")
                End If


                If gAuftrag.Anzahl > iDranetraInDat(5) Then
                    ' Splits the transfer into blocks of iDranetraInDat(5) words. Example with
                    ' Anzahl 150 and block size 60: 2 full blocks and a leftover of 30, sent
                    ' as 60, 60, then 30. With Anzahl of 60 or less, (6) is 0, so the first
                    ' reply already ends the job.
                    iDranetraInDat(6) = Fix(gAuftrag.Anzahl / iDranetraInDat(5))
                    iDranetraInDat(7) = gAuftrag.Anzahl - (iDranetraInDat(6) * iDranetraInDat(5))
                    iDranetraInDat(10) = iDranetraInDat(5)
                Else
                    iDranetraInDat(6) = 0
                    iDranetraInDat(7) = 0
                    iDranetraInDat(10) = gAuftrag.Anzahl
                End If

                iDranetraInDat(8) = 0
                ' The first block starts at the job's Offset; DatEmpfHandhaben advances (9) for
                ' later blocks.
                iDranetraInDat(9) = gAuftrag.Offset
                Buffer = ""
                MasAuftDatenZusStell()
                If iDranetraInDat(13) > 0 Then
                    Throw New Exception("iDranetraInDat(13) > 0")
                End If



                'die Daten sind gut
                Auftragfertig = False
                LeereBuffer()
                ' Chr(5) precedes every request, and Seriell_Output clears Buffer once more just
                ' before sending.
                Seriell_Output(Chr(5) & sMaAuftrKopf & sMaAuftrDaten)

                iDranetraInDat(0) = 1

                ' Sende Zeichen
                Dim sec As Integer = DateTime.Now.Second
                Dim counter As Integer = 0
                Do
                    Thread.Sleep(1)
                    ' DatenSammeln reads and parses on this thread, so a job can complete without
                    ' the Event_Bearbeiten loop running.
                    DatenSammeln()
                    If sec <> DateTime.Now.Second Then
                        sec = DateTime.Now.Second
                        counter = counter + 1

                    End If
                Loop Until Auftragfertig = True Or counter >= 5


                If counter > 4 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout", 10002, iCalrozoAuftrPuffer)
                    Auftragfertig = True
                End If

            End If
        Catch ex As Exception

            Ergebnis = ex.Message

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10002, iCalrozoAuftrPuffer)

        Finally
            ' IsRunning is reset on every exit path.
            IsRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Combines two bytes with Byte1 as the high byte, so B2I(&amp;H12, &amp;H34) = &amp;H1234 =
    ''' 4660.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim b1(2) As Byte
        b1(0) = Byte2
        b1(1) = Byte1
        B2I = BitConverter.ToInt16(b1, 0)
    End Function

    ''' <summary>
    ''' Splits a Short in BitConverter's machine byte order; on little-endian systems &amp;H1234
    ''' gives bWert1 = &amp;H34 and bWert2 = &amp;H12.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim b1(2) As Byte
        b1 = BitConverter.GetBytes(iWert)
        bWert1 = b1(0)
        bWert2 = b1(1)
    End Sub

    ''' <summary>
    ''' Splits an Int32 into two Shorts, low word first on little-endian systems: &amp;H00010002
    ''' gives w1 = 2 and w2 = 1.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim b(3) As Byte
            b = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(b, 0)
            w2 = BitConverter.ToInt16(b, 2)
        Catch
        End Try
    End Sub

    Public Sub LeereBuffer()
        Buffer = ""
    End Sub

    ''' <summary>
    ''' Turns each character into its Asc code, one byte per character; an empty string yields an
    ''' empty array.
    ''' </summary>
    Private Function String2Array(ByVal Instring As String) As Byte()
        Dim Puffer(Instring.Length - 1) As Byte
        Dim z1 As Integer

        For z1 = 1 To Instring.Length
            Puffer(z1 - 1) = Asc(Mid(Instring, z1, 1))
        Next z1

        String2Array = Puffer
    End Function

    ''' <summary>
    ''' Sends text as one byte per character and sends nothing while the port is closed. Buffer is
    ''' emptied first, so a half-received reply to an earlier request is dropped.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)
        ' Buffer von der Gegenseite leeren

        If (SerialPort.IsOpen) = False Then Exit Sub

        Dim Puffer((Len(Instring) - 1)) As Byte
        Dim z1 As Integer

        For z1 = 1 To Len(Instring)
            Puffer(z1 - 1) = Asc(Mid(Instring, z1, 1))
        Next z1

        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Date.Now.ToString & " PV=" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " , Off=" & iDranetraInDat(9).ToString & " , Anz=" & iDranetraInDat(10).ToString & _
        "  ->  " & Instring, 0, iCalrozoAuftrPuffer)

        LeereBuffer()

        SerialPort.Output = Puffer

    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Received data is collected by polling in DatenSammeln and Event_Bearbeiten, not through this
    ''' handler.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived

    End Sub

    ''' <summary>
    ''' One polling step: reads whatever the port holds, appends it to Buffer as ASCII and parses
    ''' it. It returns at once when the port is closed or holds no data.
    ''' </summary>
    Public Sub DatenSammeln()

        If (SerialPort.IsOpen) = False Then Exit Sub

        If SerialPort.InBufferCount = 0 Then Exit Sub

        Dim Puffer() As Byte
        ReDim Puffer(SerialPort.InBufferCount - 1)
        Puffer = SerialPort.Input
        If Puffer.Length > 0 Then

            Buffer = Buffer & System.Text.Encoding.ASCII.GetString(Puffer, 0, Puffer.Length)
            DatEmpfHandhaben()
        End If
    End Sub

    ''' <summary>
    ''' Port errors are reported with code 10003 only in debug mode.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERR Serial Port" & Description, 10003, iCalrozoAuftrPuffer)
        System.Threading.Thread.Sleep(50)
    End Sub
End Class
