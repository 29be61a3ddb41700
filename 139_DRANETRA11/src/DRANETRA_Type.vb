' Runs request/response exchanges over a serial line with 3964R framing (STX 2, DLE 16, ETX 3, NAK
' 21, XOR block check) through an OpenNETCF serial port, for a host that passes in integer
' parameter arrays and gets results back through a callback object. DRANETRA_INIT sets up and
' opens the port from an init array. DRANETRA_Auftrag copies one request into gAuftrag and MyArray
' and then calls GoForGold, which runs the whole handshake synchronously, builds the outgoing
' frame with MakeAuftrag and unpacks reply words into MyArray. Received bytes collect in
' bBuffer/bAnzahl through DatenEmpfangen, which is called both by the polling loop and by the
' DataReceived event. Results and errors go to HostCallBack, so it must be assigned before debug
' output or any request.
Imports OpenNETCF.IO.Serial
Imports System.Threading

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Created on COM1; DRANETRA_INIT replaces the name with the configured port before opening.
    ''' </summary>
    Public WithEvents SerialPort As New OpenNETCF.IO.Serial.Port("COM1")
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Shared request/result array, indexes 0 to 300: entries 0-29 hold the copied request
    ''' parameters, and entries from 30 on hold data words that are sent for type 3 or received for
    ''' type 2. It is passed to every callback.
    ''' </summary>
    Dim MyArray(300) As Short

    Private m_AuftragNR As Short
    Private Const Version As String = "V1.2 3964R"

    Private m_KanalNR As Short

    ''' <summary>
    ''' Receive accumulator; bAnzahl is the count of valid bytes in it. GoForGold discards received
    ''' data by setting bAnzahl to 0, and DatenEmpfangen always appends at index bAnzahl.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public bAnzahl As Integer
    ''' <summary>
    ''' DRANETRA_Auftrag accepts a request only while this timer is disabled; GoForGold switches it
    ''' off on entry.
    ''' </summary>
    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer
    ''' <summary>
    ''' Must be empty for DRANETRA_Auftrag to accept a request; GoForGold's exception path sets it
    ''' back to empty.
    ''' </summary>
    Dim Ergebnis As String
    ''' <summary>
    ''' Allowed retries is init index 4 plus 1, so 0 gives one retry and 2 gives three retries
    ''' before a timeout or NAK is reported.
    ''' </summary>
    Dim Fehlertoleranz As Integer
    ''' <summary>
    ''' Init index 7; a value of 1 makes MakeAuftrag halve the word offset.
    ''' </summary>
    Dim iS7Modus As Integer
    ''' <summary>
    ''' Set to 1 only when init index 7 is 2; this swaps the byte order of the data words sent for
    ''' type 3 requests.
    ''' </summary>
    Dim iHiLoAnordnung As Integer


    Private Data(1024) As Byte

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '                Initwerte für Das DRANETRA Protokoll
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        ''' <summary>
        ''' Sent as a single byte by MakeAuftrag, so values outside 0-255 raise an overflow that
        ''' GoForGold reports as error 10009.
        ''' </summary>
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

    ''' <summary>
    ''' The current request; each accepted DRANETRA_Auftrag call overwrites it, and GoForGold and
    ''' MakeAuftrag read it.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure

    Dim RefNR As Short
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean   ' Dient zum Debuggen

    Dim AnzahlErwarte As Short



    ''' <summary>
    ''' Every status, debug and result notification goes to this object, and the code calls it
    ''' directly, so the host must set it before INIT or Auftrag.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)

            m_DRANETRA_Status = Value
        End Set
    End Property


    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property


    ''' <summary>
    ''' Reads the port number from index 1 (1-99), the retry tolerance from 4, a baud code from 5,
    ''' framing flags from 6, a mode from 7 and a debug bit from 19. Failures are returned in index
    ''' 9: 1000 for a bad port number or any exception, and 10012 for an unknown baud code, which
    ''' also sets index 0 to 0.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        Try

            m_KanalNR = KanalNR

            ' Only switches debug on; DRANETRA_Auftrag later sets it again for each request from
            ' bit 0 of iVKKDat(29).
            If (iVKKInit(19) And 1) Then DebugMode = True

            Fehlertoleranz = iVKKInit(4) + 1


            'Port
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If

            ' For example, 3 gives "COM3:". The port is closed next so that the new settings take
            ' effect when it is opened at the end.
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"

            If SerialPort.IsOpen = True Then SerialPort.Close()

            'Port (iBaud) ' Baudrate
            Select Case iVKKInit(5)
                Case 11 : SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30 : SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60 : SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120 : SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240 : SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960 : SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 1440 : SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920 : SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840 : SerialPort.Settings.BaudRate = BaudRates.CBR_38400
                Case 5760 : SerialPort.Settings.BaudRate = BaudRates.CBR_57600
                Case 11520 : SerialPort.Settings.BaudRate = BaudRates.CBR_115200
                Case Else
                    iVKKInit(0) = 0
                    iVKKInit(9) = 10012
                    Exit Sub
            End Select

            iS7Modus = iVKKInit(7)

            If iVKKInit(7) = 2 Then iHiLoAnordnung = 1

            'Parität
            If iVKKInit(6) And 4 Then
                If iVKKInit(6) And 8 Then
                    SerialPort.Settings.Parity = Parity.Odd
                Else
                    SerialPort.Settings.Parity = Parity.Even
                End If
            Else
                SerialPort.Settings.Parity = Parity.None
            End If

            'Datenbit (Low)
            'Port (iStore) + 1 =Flag
            If iVKKInit(6) And 1 Then
                SerialPort.Settings.ByteSize = 7
            Else
                SerialPort.Settings.ByteSize = 8
            End If

            'Stopbit (High)
            'Port (iStore) + 1 =Flag
            If iVKKInit(6) And 2 Then
                SerialPort.Settings.StopBits = StopBits.Two
            Else
                SerialPort.Settings.StopBits = StopBits.One
            End If


            SerialPort.DetailedSettings.RTSControl = 0
            SerialPort.DetailedSettings.RTSControl = 1
            SerialPort.InputLen = 640
            SerialPort.DetailedSettings.DiscardNulls = False

            ' A threshold of 1 raises DataReceived as soon as a single byte arrives.
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0

            SerialPort.Open()

            If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init...", 0, MyArray)


        Catch
            iVKKInit(0) = 0
            iVKKInit(9) = 1000
        End Try


    End Sub


    ''' <summary>
    ''' Accepts one request. iVKKDat(1) selects the type: 2 expects data words in the reply and 3
    ''' sends data words from index 30 onward. Indexes 13, 14, 15, 22, 23, 24 and 25 supply GR, PV,
    ''' VarTyp, station, area, offset and count. The call returns only after GoForGold has finished,
    ''' so any completion or error callback has already fired.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag


        ' Static locals in an instance method belong to this object. A call made while a previous
        ' one on the same object is still running returns at once, with no callback.
        Static AuftragInArbeit As Boolean


        If AuftragInArbeit Then Exit Sub
        AuftragInArbeit = True


        ''''''''''''''''''''''' Debug '''''''''''''''''''''''''''''''''''''
        If (iVKKDat(29) And 1) Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ' A request is silently dropped unless the timer is off and Ergebnis is empty.
        If Timer1.Enabled = False And Ergebnis = "" Then

            m_AuftragNR = AuftragNR

            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)

            ' In S7 mode 1 MakeAuftrag halves this value before sending it.
            gAuftrag.Offset = iVKKDat(24)           ' Vorsicht !!! in Worten !!!
            gAuftrag.Anzahl = iVKKDat(25)


            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName

            gAuftrag.Auftragstyp = iVKKDat(1)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Select Case gAuftrag.Auftragstyp

                Case 2 ' Parameter

                    ' Type 2 copies only the 30 parameter entries. Type 3 copies the whole array,
                    ' including the words at index 30 and above that MakeAuftrag transmits. Other
                    ' types leave MyArray unchanged.
                    For i As Short = 0 To 29
                        MyArray(i) = iVKKDat(i)
                    Next

                Case 3 ' Daten
                    For i As Short = 0 To UBound(iVKKDat, 1)
                        MyArray(i) = iVKKDat(i)
                    Next

            End Select


            GoForGold()

        End If

        ' Cleared only after GoForGold returns, so the whole exchange counts as in progress.
        AuftragInArbeit = False

    End Sub


    ''' <summary>
    ''' Closes the port if it is open and ignores any exception. A later request reopens the port,
    ''' because GoForGold opens it when it is closed.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

        Try

            If SerialPort.IsOpen = True Then SerialPort.Close()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' A 3964R exchange as a step machine in Schritt. In step 1 STX has been sent and DLE is
    ''' awaited; in step 2 the frame has been sent and DLE is awaited; in step 3 the partner's STX
    ''' is awaited; in step 4, after answering DLE, the reply telegram is awaited. Each path that
    ''' ends the call resets bHandling and reports through the callback.
    ''' </summary>
    Sub GoForGold()

        ' Counts calls and wraps to 0 after 32000.
        Static Aufrufzaehler As Integer

        Aufrufzaehler = Aufrufzaehler + 1


        If Aufrufzaehler > 32000 Then Aufrufzaehler = 0

        Timer1.Enabled = False

        ' Per-object guard against re-entry; each exit path below sets it back to False.
        Static bHandling As Boolean

        ''''''''''''''''''''''''' DÜRFEN WIR ???? '''''''''''''''''''''''''''
        '               nur einmal aufs Empfangbuffer zugreifen
        If bHandling Then Exit Sub
        bHandling = True

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim ByteArray(1024) As Byte

        Dim Laeufer As Short
        Dim Laeufer1 As Integer
        Dim Laeufer2 As Integer
        Dim LaeuferBCC As Integer

        Dim TimeoutZaehler As Integer = 0
        Dim Sekunde1 As Integer

        Dim Schritt As Integer = 0
        Dim DataLaenge As Integer
        Dim RepeatAnzahl As Integer
        Dim RepeatPuff() As Byte

        Dim StringResonse As String
        Dim ResponseLength As Integer
        Dim RecvTelegrammLength As Integer
        Dim Response() As Byte
        Dim UProtokoll As Integer
        Dim g As Short

        Dim AuftragString As String

        Dim ex As Exception

        Dim ErrorCode As Short


        '''''''''''''''''''''''''''''''' 3964R ''''''''''''''''''''''''''''''

        Dim bRendezvous As Boolean
        Dim iLoopCounter As Integer

        Dim RepeatTimer As Integer

        '''''''''''''''''''''''''''''''' GoForGold ''''''''''''''''''''''''''

        Try

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If gAuftrag.Anzahl > 64 Then
                ' Splits the count into 64-word blocks and a remainder; for example, 150 gives 2
                ' blocks and 22 words.
                RepeatAnzahl = gAuftrag.Anzahl \ 64
                DataLaenge = gAuftrag.Anzahl Mod 64
            End If

' Retry entry point. It reopens the port if needed, returns to step 1, clears the receive data and
' sends STX to request the line.
RepeatSchnittstelleOeffnen:

            If SerialPort.IsOpen = False Then SerialPort.Open()

            Schritt = 1
            RepeatTimer = 0
            ReDim RepeatPuff(0)
            ' Zeroing the buffer and resetting bAnzahl stop old bytes from being read as a fresh
            ' control byte.
            LeereBuffer()
            RepeatPuff(0) = &H2

            bAnzahl = 0

            SerialPort.Output = RepeatPuff

' Wait loop. It polls for input every millisecond and ends as soon as any byte is present, or
' after three second ticks with bAnzahl forced to 0. RepeatTimer is reset only at
' RepeatSchnittstelleOeffnen.
RepeatNAK:
            Sekunde1 = Now.Second
            bRendezvous = False

            Do Until bRendezvous
                Sleep(1)


                DatenEmpfangen()


                ' A tick is counted whenever Now.Second changes, so the first tick can come almost
                ' at once and three ticks last between 2 and 3 seconds.
                If Now.Second <> Sekunde1 Then
                    RepeatTimer = RepeatTimer + 1
                    TimeoutZaehler = TimeoutZaehler + 1
                    Sekunde1 = Now.Second

                End If

                If RepeatTimer > 2 Then
                    bRendezvous = True
                    bAnzahl = 0
                End If

                ' TimeoutZaehler is never reset during the call, so 16 ticks across all retries
                ' end the exchange with error 10001.
                If TimeoutZaehler > 15 Then
                    bHandling = False
                    ErrorCode = 1
                    If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout BIG", 0, MyArray)
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, AuftragString, 10000 + ErrorCode, MyArray)
                    Exit Sub
                    'TIMEOUTFEHLER 
                End If

                ' Even a partial telegram ends the wait; the step code decides whether enough has
                ' arrived and otherwise loops back to wait again.
                If bAnzahl > 0 Then bRendezvous = True

            Loop

RepeatSendeAuftrag:

            ' No answer in the window: the exchange restarts from STX after 30 ms. iLoopCounter is
            ' shared with NAK retries, and once it exceeds Fehlertoleranz error 10004 is reported.
            If bAnzahl = 0 Then
                iLoopCounter = iLoopCounter + 1

                If iLoopCounter <= Fehlertoleranz Then
                    'WARTE ERST MAL LÄNGER
                    Sleep(30)
                    If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Repeat S" & Schritt.ToString & " " & iLoopCounter.ToString, 0, MyArray)

                    GoTo RepeatSchnittstelleOeffnen
                Else
                    bHandling = False
                    ErrorCode = 4
                    If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Timeout S" & Schritt.ToString(), 0, MyArray)
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, AuftragString, 10000 + ErrorCode, MyArray)
                    Exit Sub
                    'TIMEOUTFEHLER 

                End If
            End If

            If bAnzahl = 1 Then
                ' A lone NAK (21) uses the same retry budget and ends with error 10005.
                If (bBuffer(0) = 21) Then
                    iLoopCounter = iLoopCounter + 1
                    If iLoopCounter <= Fehlertoleranz Then
                        'WARTE ERST MAL LÄNGER
                        Sleep(30)
                        If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Repeat NAK S" & Schritt.ToString & " " & iLoopCounter.ToString, 0, MyArray)

                        GoTo RepeatSchnittstelleOeffnen
                    Else
                        If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "NAK S" & Schritt.ToString(), 0, MyArray)
                        bHandling = False
                        ErrorCode = 5
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, AuftragString, 10000 + ErrorCode, MyArray)
                        Exit Sub
                        'NAK

                    End If
                End If
            End If


            Select Case Schritt
                Case 1
                    If bAnzahl >= 1 Then
                        ' The partner granted the line with DLE. Any other first byte just loops
                        ' back to wait, without resending STX.
                        If (bBuffer(0) = 16) Then

                            ReDim ByteArray(1024)
                            ResponseLength = MakeAuftrag(ByteArray)

                            If DebugMode = True Then
                                StringResonse = "-> "
                                For i As Short = 1 To ResponseLength
                                    StringResonse = StringResonse & Hex(ByteArray(i - 1)) & ";"
                                Next
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, StringResonse, -2, MyArray)
                            End If

                            ' MakeAuftrag returns the index of the checksum byte, so ReDim
                            ' Preserve to that bound keeps the whole frame including the checksum.
                            ReDim Preserve ByteArray(ResponseLength)

                            Schritt = 2
                            bAnzahl = 0

                            ' Clearing before sending makes the partner's answer start at index 0.
                            LeereBuffer()
                            SerialPort.Output = ByteArray
                        End If

                    End If

                Case 2
                    If bAnzahl >= 1 Then
                        ' A DLE alone moves to waiting for the partner's STX. A DLE and STX that
                        ' arrive in the same read skip step 3 and are acknowledged with DLE at
                        ' once.
                        If (bAnzahl = 1 And bBuffer(0) = 16) Then
                            Schritt = 3
                            bAnzahl = 0
                        End If

                        If (bAnzahl = 2 And bBuffer(0) = 16 And (bBuffer(1) = 2)) Then
                            Schritt = 4
                            RepeatPuff(0) = 16
                            bAnzahl = 0
                            SerialPort.Output = RepeatPuff
                        End If
                    End If

                Case 3
                    If (bAnzahl >= 1 And bBuffer(0) = 2) Then
                        Schritt = 4
                        RepeatPuff(0) = 16
                        bAnzahl = 0
                        SerialPort.Output = RepeatPuff
                    End If

                Case 4
                    ''''''''''''''''''''''''' Telegrammlänge prüfen ''''''''''''''

                    If gAuftrag.Auftragstyp = 2 Then
                        ' Expected raw reply length: 7 bytes plus 2 per word for type 2 (for
                        ' example, 10 words give 27), and 7 bytes for type 3.
                        UProtokoll = 7 + (gAuftrag.Anzahl * 2)
                    End If

                    If gAuftrag.Auftragstyp = 3 Then
                        UProtokoll = 7
                    End If

                    ''''''''''''''''''''''''' Antwort verarbeiten '''''''''''''''''

                    If bAnzahl > 1 And bAnzahl >= UProtokoll Then


                        ''''''''''''''''''''''''' Anwort auswerten ''''''''''''''''
                        ' Länge des benötigten Protokolls bestimmen
                        ' Stueckzahl (1+2n)+(Anfang)+(Ziel)+Cycle+Add+Par
                        ' Stueckzahl (Add+(gZahl2*2))+3

                        RecvTelegrammLength = bAnzahl
                        ' The DLE acknowledgement is sent before the checksum is checked.
                        RepeatPuff(0) = 16
                        bAnzahl = 0
                        SerialPort.Output = RepeatPuff

                        ReDim Response(RecvTelegrammLength)
                        Laeufer2 = 0

                        ' Removes DLE stuffing: after a 16, the next byte is skipped, except
                        ' within the last three bytes (DLE ETX BCC). For example, 0,16,16,5
                        ' becomes 0,16,5.
                        For Laeufer1 = 0 To RecvTelegrammLength - 1
                            Response(Laeufer2) = bBuffer(Laeufer1)

                            If bBuffer(Laeufer1) = 16 And Laeufer1 < (RecvTelegrammLength - 3) Then Laeufer1 = Laeufer1 + 1

                            Laeufer2 = Laeufer2 + 1
                        Next

                        '''''''''''''''' BCC Checksumme bilden

                        Dim mBCC As Byte

                        ' XOR of all raw bytes except the last, compared with the last. For
                        ' example, 1,2,16,3 XOR to 16, so the check byte must be 16.
                        mBCC = bBuffer(0)

                        For LaeuferBCC = 1 To RecvTelegrammLength - 2
                            mBCC = mBCC Xor bBuffer(LaeuferBCC)

                        Next

                        If (mBCC <> bBuffer(RecvTelegrammLength - 1)) Then
                            ' On a mismatch the code keeps step 4 and waits for another telegram;
                            ' it sends no NAK.
                            GoTo RepeatNAK
                        End If

                        '''''''''''''''''''''''''''''''''''' empfangene Daten überprüfen


                        If (Response(UProtokoll - 2) = 3 And Response(UProtokoll - 3) = 16) Then


                            ' Copies the count, GR and PV back into MyArray so that the callback
                            ' sees which request finished.
                            MyArray(25) = gAuftrag.Anzahl '''''''''' BDE ; falls watchdog
                            MyArray(13) = gAuftrag.GR '''''''''''''''''' BDE
                            MyArray(14) = gAuftrag.PV '''''''''''''''''' BDE

                            bHandling = False
                            Ergebnis = ""

                            If gAuftrag.Auftragstyp = 2 Then


                                g = 0
                                Dim pString As String = "<- "
                                ' Words start at unstuffed index 4, two bytes each with the high
                                ' byte first, and are stored from MyArray(30) on, up to index 300.
                                ' For example, 2 words give UProtokoll 11, so Laeufer takes 4 and
                                ' 6.
                                For Laeufer = 4 To UProtokoll - 5 Step 2
                                    If 30 + g > UBound(MyArray) Then Exit For
                                    MyArray(30 + g) = B2I(Response(Laeufer), Response(Laeufer + 1))

                                    g = g + 1

                                    If DebugMode = True Then pString = pString & Hex(Response(Laeufer)) & ";" & Hex(Response(Laeufer + 1)) & ";"
                                Next

                                If DebugMode = True Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, pString, -2, MyArray)
                                End If

                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            End If

                            If gAuftrag.Auftragstyp = 3 Then
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            End If
                            Exit Sub
                        End If


                    End If

                Case 5


                Case Else

                    ' Wenn nix in den Anfragen Pass, bei Anfragen auf Anfrage antworten

                    If bBuffer(0) = 2 Then
                        RepeatPuff(0) = 16
                        bAnzahl = 0
                        SerialPort.Output = RepeatPuff

                    End If

                    '''''''''''''''''''''''''' Keine Aufträge vorhanden '''''''''''

            End Select

            ' Any pass that does not end the call returns to the wait loop and keeps the current
            ' step.
            GoTo RepeatNAK

        Catch ex
            ' Reports error 10009 with z1 and the exception text, and leaves Ergebnis empty so
            ' that later requests are accepted.
            Ergebnis = ex.Message
            bHandling = False
            Ergebnis = ""
            ErrorCode = 9

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + ErrorCode, MyArray)

        End Try

    End Sub


    ''' <summary>
    ''' Joins a high byte and a low byte into a signed 16-bit value, since BitConverter reads index
    ''' 0 as the low byte on little-endian machines. For example, 1,2 gives 258 and 255,255 gives
    ''' -1.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim B As Byte()
        Dim I As Short

        ReDim B(2)
        B(0) = Byte2
        B(1) = Byte1

        I = BitConverter.ToInt16(B, 0)
        Return I

    End Function

    ''' <summary>
    ''' For example, 258 gives a low byte of 2 and a high byte of 1; GetBytes replaces the array
    ''' sized by ReDim.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte) ' bWert1 = LoByte ,bWert2 =HiByte
        Dim B As Byte()
        ReDim B(2)

        B = BitConverter.GetBytes(iWert)


        bWert1 = B(0)
        bWert2 = B(1)

    End Sub

    ''' <summary>
    ''' Builds the request frame from index 0: header bytes 0-3, DB number, start word, 0, count,
    ''' 255, station and, for type 3, the data words. DLE ETX and the XOR checksum follow. Payload
    ''' bytes equal to 16 are doubled. The return value is the index of the checksum; for an
    ''' unstuffed type 2 frame that is 12, so the frame has 13 bytes.
    ''' </summary>
    Private Function MakeAuftrag(ByRef Data() As Byte)

        Dim i As Integer
        Dim iStartByteLen As Integer
        Dim bPruefsumme As Byte
        Dim Laeufer As Integer

        Dim sHigh As Byte
        Dim sLow As Byte


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' Längenbyte setzen

        Data(0) = 0
        Data(1) = 0

        If gAuftrag.Auftragstyp = 2 Then Data(2) = 69

        If gAuftrag.Auftragstyp = 3 Then Data(2) = 65

        Select Case gAuftrag.Datenbereich

            Case 30000  ' Merker
                Data(3) = 77

            Case 30001  ' Eingang E
                Data(3) = 69

            Case 30002  ' Ausgang A
                Data(3) = 70   ' A

            Case 30004  ' Zeiten  AB UP24
                Data(3) = 90   '90 = Z

            Case Else
                Data(3) = 68   'DB = D

        End Select


        '''''''''''''''''''''''''''''' S7 DB Nummer
        i = 4

        ' Only areas 1-255 are sent as a DB number; the area codes from 30000 on, and every other
        ' value, send 0.
        If gAuftrag.Datenbereich > 0 And gAuftrag.Datenbereich < 256 Then
            Data(i) = CByte(gAuftrag.Datenbereich)
        Else
            Data(i) = 0
        End If


        ' DLE stuffing: a payload byte of 16 is sent twice so that the receiver does not read it
        ' as a control byte.
        If Data(i) = 16 Then
            i = i + 1
            Data(i) = 16
        End If

        ''''''''''''''''''''''''''''' Startbyte

        i = i + 1
        If iS7Modus = 1 Then
            If gAuftrag.Offset >= 2 Then
                ' CByte rounds to even, so offset 5 becomes 2 and offset 7 becomes 4. A result
                ' above 255, or a negative offset, raises an overflow that is reported as 10009.
                Data(i) = CByte(gAuftrag.Offset / 2)
            Else
                Data(i) = 0
            End If
        Else
            Data(i) = CByte(gAuftrag.Offset)
        End If


        '''''''''''''''''''''''''''' Startbit???
        If Data(i) = 16 Then
            i = i + 1
            Data(i) = 16
        End If
        '''''''''''''''''''''''''''


        i = i + 1
        Data(i) = 0   ' Startbit ???
        '''''''''''''''''''''''''''''' Anzahl
        i = i + 1

        Data(i) = CByte(gAuftrag.Anzahl)
        If Data(i) = 16 Then
            i = i + 1
            Data(i) = 16
        End If


        ''''''''''''''''''''''''''''' Wichtung

        i = i + 1
        Data(i) = 255   ' Wichtung ???
        ''''''''''''''''''''''''''''' Stationsnummer

        i = i + 1

        ' A station outside 1-255 is sent as 255.
        If gAuftrag.Station < 1 Or gAuftrag.Station > 255 Then
            Data(i) = 255
        Else

            Data(i) = CByte(gAuftrag.Station)
        End If

        If Data(i) = 16 Then
            i = i + 1
            Data(i) = 16

        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        i = i + 1


        If gAuftrag.Auftragstyp = 3 Then
            ' Sends words MyArray(30) onward, high byte first by default; for example, 258 is sent
            ' as 1,2, or as 2,1 when iHiLoAnordnung is 1.
            For Laeufer = 1 To gAuftrag.Anzahl
                I2B(MyArray(Laeufer + 29), sLow, sHigh)

                If iHiLoAnordnung = 1 Then
                    Data(i) = sLow
                Else
                    Data(i) = sHigh

                End If
                If Data(i) = 16 Then
                    i = i + 1
                    Data(i) = 16
                End If

                i = i + 1

                If iHiLoAnordnung = 1 Then
                    Data(i) = sHigh
                Else
                    Data(i) = sLow

                End If
                If Data(i) = 16 Then
                    i = i + 1
                    Data(i) = 16
                End If

                i = i + 1

            Next
        End If


        ' The closing DLE ETX is not stuffed.
        Data(i) = 16
        i = i + 1
        Data(i) = 3
        i = i + 1


        ' This is the index of ETX, the last byte covered by the checksum.
        iStartByteLen = i - 1

        ''''''''''''''''''''''''' Prüfsumme bilden '''''''''''''''''''''

        bPruefsumme = Data(0)

        ' The checksum covers every byte from 0 through ETX, including doubled DLEs. When the loop
        ' ends, i is one past ETX, which is where the checksum goes.
        For i = 1 To iStartByteLen
            bPruefsumme = bPruefsumme Xor Data(i)
        Next
        Data(i) = bPruefsumme
        MakeAuftrag = i

    End Function

    ''' <summary>
    ''' Pads to two uppercase hex digits for values below 256; for example, 10 gives "0A".
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String
        On Error Resume Next
        Dim s As String

        s = Hex(b)
        If Len(s) < 2 Then s = "0" & s
        ByteToHex = s


    End Function

    ''' <summary>
    ''' Called by the wait loop and by the DataReceived event, which may fire on another thread; the
    ''' lock on bBuffer serializes the two. It appends the bytes read to bBuffer at bAnzahl and
    ''' drops any that do not fit. If the port is closed it reads nothing.
    ''' </summary>
    Public Sub DatenEmpfangen()
        Dim Buffer() As Byte
        Dim i As Integer
        SyncLock bBuffer
        If SerialPort.IsOpen = False Then Exit Sub

        Dim anzahl As Integer = SerialPort.InBufferCount
        ReDim Buffer(0 To anzahl - 1)
        ' The array sized from InBufferCount is replaced by whatever Input returns.
        Buffer = SerialPort.Input

        If Buffer.Length > 0 Then
            Dim frei As Integer = bBuffer.Length - bAnzahl
            If frei < 0 Then frei = 0
            Dim uebernahme As Integer = Math.Min(Buffer.Length, frei)
            For i = 0 To uebernahme - 1
                bBuffer(bAnzahl + i) = Buffer(i)
            Next
            bAnzahl = bAnzahl + uebernahme
        End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Lets bytes be collected between polls of GoForGold's wait loop.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        DatenEmpfangen()
    End Sub

    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        ' A port error does not end the exchange; only the timeouts and retries in GoForGold do.
        If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        Sleep(50)
    End Sub

    ''' <summary>
    ''' Blocks the calling thread; GoForGold uses it for 1 ms polling and 30 ms retry delays.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Public Sub LeereBuffer()

        ' Zeroes the first 1024 bytes without changing bAnzahl, which callers reset separately.
        Array.Clear(bBuffer, 0, 1024)

    End Sub
End Class
