' Drives a serial link to a controller: an instance opens a COM port, learns a file-register base
' address, then turns each job from the host into a read or write frame and reports the outcome.
' The host sets HostCallBack first, then calls DRANETRA_INIT, then DRANETRA_Auftrag for each job,
' and DRANETRA_Beenden to close the port. A job is copied into MyArray and mapped to a device byte
' address in AuftragBearbeiten. It is framed by CalculateStringRead or CalculateStringWrite with
' STX, ETX and a two-digit checksum, and sent by Seriell_Output. Incoming bytes arrive through the
' DataReceived event in the shared Buffer text, which WarteNachricht polls and decodes into
' MyArray from index 30 on; results and errors go back through DRANETRA_AuftragFertig and
' DRANETRA_Fehler.
Imports Schnittstellen
Public Class DRANETRA_Type
    Implements iDRANETRA_Type
    ''' <summary>
    ''' Host callback used for every completion and error report; DRANETRA_INIT already reports
    ''' through it, so HostCallBack must be set before that call.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' Working copy of the job's iVKKDat block (indices 0 to 300); write values are taken from
    ''' index 30 on, read results are stored from index 30 on, and the whole array is handed back
    ''' with every callback.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    Private Const Version As String = "MelsecFX V1.4.2 "
    '   1.4.1 20.01.10 DLE war unberechtigt
    Private m_KanalNR As Short
    '------------------ Serial ----------------------
    Public WithEvents SerialPort As New IO.Ports.SerialPort
    Public bBuffer(2048) As Byte
    Public bAnzahl As Integer
    '------------------ Serial ----------------------
    Private SK_Status(255) As Short
    Private z1 As Integer

    Private Ergebnis As String
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    ''' <summary>
    ''' Once a job with Datenbereich 256 has sent its frame, this stays True and later jobs in
    ''' AuftragBearbeiten skip sending and only wait for a reply.
    ''' </summary>
    Private ModusEvent As Boolean    'Sonderverhalten für 8000er

    ''' <summary>
    ''' Set in DRANETRA_INIT from bit 1 of iVKKInit(7), so it holds 0 or 2; a nonzero value selects
    ''' the five-digit "E0"/"E1" frame format and its address mapping.
    ''' </summary>
    Public FXTyp As Integer
    ''' <summary>
    ''' Base learned by WoIsFileregister at startup; 0 means none was found, and AuftragBearbeiten
    ''' then leaves the band at 0 for offsets 1000 to 2999.
    ''' </summary>
    Public FileregisterAdresse As Integer
    Public FileregisterLength As Integer
    Public WoIsFileregisterflag As Boolean
    ''' <summary>
    ''' Expected read reply length in characters including four framing characters, set before each
    ''' read frame and checked in WarteNachricht.
    ''' </summary>
    Public Solllaenge As Integer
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
        Dim Auftragstyp As Short    ' 1 Init, 2 Lesen, 3 Schreiben
    End Structure
    ''' <summary>
    ''' The job being processed; filled by DRANETRA_Auftrag and read by AuftragBearbeiten and
    ''' WarteNachricht.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short
    Private DebugMode As Boolean
    Private SPB As Short
    ''' <summary>
    ''' Retry count for unanswered frames: iVKKInit(4) + 1, capped at 5.
    ''' </summary>
    Private Fehlertoleranz As Short
    Private Baudrate As String
    ''' <summary>
    ''' IsRunning guards AuftragBearbeiten and BinNochDran guards DRANETRA_Auftrag, so a call
    ''' arriving while a job is still in progress returns without doing anything.
    ''' </summary>
    Private IsRunning As Boolean
    Private BinNochDran As Boolean
    Private TT0 As Long    ' Interner Zähler
    Private TT1 As Long    ' holt Ticks vom Start
    Private TT2 As Long    ' holt Ticks vom Start
    Private TT3 As Long    ' holt Ticks vom Start
    Private DLE As String = Chr(16)       ' Prefix-Zeichen für Steuerzeichen
    ''' <summary>
    ''' STX opens each frame and ETX ends its body; a reply starting with NAK is treated as a
    ''' rejection.
    ''' </summary>
    Private STX As String = Chr(2)
    Private ETX As String = Chr(3)
    Private NAK As String = Chr(21)
    Private SollAnzahl As Integer
    Private STACKBUFFER As String
    '--------------------- Winsocket Spezifisch --------------------'
    Private Const SocketTyp As Integer = 0
    Private Verbindungshandle As Integer
    ''' <summary>
    ''' Received text, one character per byte; appended by DatenEmpfangen from the port event thread
    ''' and read by WarteNachricht and WoIsFileregister.
    ''' </summary>
    Public Buffer As String
    ''' <summary>
    ''' Guards appends to and clears of Buffer; the readers poll Buffer without taking it.
    ''' </summary>
    Private ReadOnly BufferLock As New Object
    Public Property HostCallBack() As iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Me.Version
        End Get
    End Property


    ''' <summary>
    ''' Reads the port number from iVKKInit(1) and the debug flag from bit 0 of iVKKInit(19), opens
    ''' the port at 9600 baud, 7 data bits, even parity and one stop bit, then sets the retry count
    ''' and frame format and queries the file-register base. Status goes back in iVKKInit(9): 1000
    ''' for a port number outside 1 to 99 and 1007 for any exception.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Init
        Try
            m_KanalNR = KanalNR
            If (iVKKInit(19) And &H1S) Then
                DebugMode = True
            End If
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, MyArray)

            'COM-Port setzen

            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                ' ungültiger Port

                iVKKInit(9) = 1000
                Exit Sub
            End If
            SerialPort.PortName = "COM" & iVKKInit(1).ToString
            If SerialPort.IsOpen Then SerialPort.Close()
            SerialPort.BaudRate = 9600
            SerialPort.Parity = IO.Ports.Parity.Even
            SerialPort.DataBits = 7
            SerialPort.StopBits = IO.Ports.StopBits.One
            SerialPort.Handshake = IO.Ports.Handshake.None
            SerialPort.DtrEnable = True
            SerialPort.RtsEnable = False
            SerialPort.WriteBufferSize = 640
            SerialPort.ReadBufferSize = 640
            SerialPort.DiscardNull = False
            SerialPort.Open()

            Dim sComPort As String = iVKKInit(1).ToString
            Dim MS_Result As String = ""

            MS_Result = "MS Result COM" & sComPort & "= " & SerialPort.IsOpen.ToString & " " & SerialPort.BaudRate.ToString & " " & SerialPort.DataBits.ToString & " " & SerialPort.Parity.ToString & " " & SerialPort.StopBits.ToString
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, MS_Result, 0, MyArray)

            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007
            End If


            ' Example: iVKKInit(4) = 2 gives 3 retries; any value of 4 or more gives 5.
            Fehlertoleranz = iVKKInit(4) + 1
            If Fehlertoleranz > 5 Then Fehlertoleranz = 5
            FXTyp = iVKKInit(7) And &H2S
            ' WoIsFileregister must run after FXTyp is set, because it picks the frame format from
            ' it.
            LeereBuffer()
            WoIsFileregister()
            iVKKInit(9) = 0
        Catch
            iVKKInit(9) = 1007
        End Try
    End Sub


    ''' <summary>
    ''' Accepts one job: the job type comes from iVKKDat(1), GR and PV from 13 and 14, and station,
    ''' data area, offset and word count from 22 to 25. The whole block is copied to MyArray and
    ''' AuftragBearbeiten runs synchronously, reporting through the callback before this returns.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        ' Overlapping calls are dropped, not queued; the Finally below clears the flag even if
        ' processing throws.
        If BinNochDran Then Exit Sub    ' solang der DOC noch dran ist, erst mal nix machen

        BinNochDran = True
        Try

        ' Bit 0 of iVKKDat(29) sets debug tracing per job, overriding the value from
        ' DRANETRA_INIT.
        If (iVKKDat(29) And &H1S) Then
            DebugMode = True
        Else
            DebugMode = False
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

        gAuftrag.Auftragstyp = iVKKDat(1)

        ' Every element of iVKKDat is copied, and nothing here catches the error, so more than 301
        ' elements raise to the caller.
        For q As Short = 0 To UBound(iVKKDat)
            MyArray(q) = iVKKDat(q)
        Next
        AuftragBearbeiten()
        TT0 = Environment.TickCount ' erst Mal Initialisieren

        Finally
        BinNochDran = False
        End Try
    End Sub

    ''' <summary>
    ''' Only closes the port; errors from Close are ignored and iVKKInit is not touched.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
            SerialPort.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Maps the job's data area and offset to a device byte address, builds and sends the frame,
    ''' waits for the reply and reports it; a read of more than 32 words goes through BlockLesen.
    ''' Each unanswered frame is reported with code 10070 and resent until Fehlerversuche reaches
    ''' Fehlertoleranz, and any exception ends the job with code 10009.
    ''' </summary>
    Private Sub AuftragBearbeiten()
        Static MyStart As Integer
        Dim Fehlerversuche As Integer

        MyStart = MyStart + 1
        If MyStart > 32000 Then MyStart = 0

        TT1 = Environment.TickCount ' Holt Ticks vom Start

        If IsRunning Then Exit Sub
        IsRunning = True
        Dim bBuffer() As Byte = New Byte(10240) {}

        Dim Band, Offset As Integer

        Offset = gAuftrag.Offset

        ' The frame address is Band + Offset * 2, since each word takes two bytes. Example with
        ' FXTyp 0 and another data area: offset 8010 picks Band &HE00 and Offset 10, giving &HE14;
        ' offset 6005 gives &H2000 + 10 = &H200A.
        Select Case gAuftrag.Datenbereich
            Case 10
                Band = 0
            Case 11
                Band = &H1000S
            Case 12
                Band = &H8000
            Case Else
                ' With FXTyp set, every offset below 8000 uses band 16384 (&H4000) with the offset
                ' unchanged.
                If FXTyp > 0 Then
                    If Offset < 8000 Then
                        Band = 16384
                    Else
                        If Offset < 3000 Then    'after 
                            Band = &H1000S
                        End If
                        If Offset > 5999 And Offset < 8000 Then
                            Band = &H4000S
                        End If
                        If Offset > 7999 And Offset < 8256 Then
                            Band = &HE00S
                            Offset = Offset - 8000
                        End If
                    End If
                ElseIf FXTyp = 0 Then
                    If Offset < 1000 Then
                        Band = &H1000S
                    ElseIf Offset > 5999 And Offset < 8000 Then
                        Band = &H2000S
                        Offset = Offset - 6000
                    ElseIf Offset > 7999 And Offset < 8256 Then
                        Band = &HE00S
                        Offset = Offset - 8000
                    ElseIf Offset > 999 And Offset < 3000 Then
                        ' Offsets 1000 to 2999 are relative to the file-register base learned by
                        ' WoIsFileregister; with base 0 the band stays 0.
                        If FileregisterAdresse = 0 Then ' Für alle Register auch die Over 1000 d0 --> zwingend auf FD0 Register setzen
                            ' wegen Logik ist die Adresse eing Position nach links verschoben wo dann Register EB Fehler im Download entstehen

                        End If
                        If FileregisterAdresse <> 0 Then Band = FileregisterAdresse + &H8000
                        ' D1000
                        Offset = Offset - 1000
                    End If
                End If
        End Select

        ' For FXTyp reads the file-register band overrides the mapping above whenever the offset
        ' is at least 1000 and a base is known; writes get the same override inside Case 3.
        If FXTyp > 0 AndAlso gAuftrag.Auftragstyp = 2 AndAlso Offset >= 1000 AndAlso FileregisterAdresse > 0 Then
            Band = FileregisterAdresse + &H18000
            Offset = Offset - 1000
        End If

        Dim FehlerNR As Integer
        Dim Ergebnis As String
        Dim Datestring As String
        '
        '     ----------------------------- Lese-Status-Schleife -----------------
        '
        Do

            Try

                ' Reads longer than 32 words are split by BlockLesen; its results land directly in
                ' MyArray, and MyArray(25) reports the requested count.
                If gAuftrag.Anzahl > 32 AndAlso gAuftrag.Auftragstyp = 2 Then
                    Select Case gAuftrag.Auftragstyp
                        Case 2
                            If BlockLesen(Band + Offset * 2, gAuftrag.Anzahl) Then
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                TT3 = Environment.TickCount ' erst Mal Initialisieren
                                BufferLoeschen()
                            Else

                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10060, MyArray)
                                IsRunning = False
                            End If
                            Exit Sub
                    End Select
                Else
                    Select Case gAuftrag.Auftragstyp
                        Case 2
                            ' The length is given in bytes, and the reply carries four hex
                            ' characters per word plus four framing characters. Example: 3 words
                            ' give byte length 6 and Solllaenge 16.
                            Datestring = CalculateStringRead(Band + Offset * 2, gAuftrag.Anzahl * 2)
                            Solllaenge = 4 + gAuftrag.Anzahl * 4

                        Case 3

                            Dim StrToINTCache As String = String.Empty
                            Dim MyStrToINTCache As New System.Text.StringBuilder(StrToINTCache)
                            Dim MyValue As Int16
                            Dim Myline As String
                            ' Each word from MyArray(30) on becomes four hex digits with its two
                            ' bytes swapped. Example: 5 becomes "0005" then "0500"; &H1234 becomes
                            ' "3412"; -1 gives "FFFF".
                            For i = 1 To gAuftrag.Anzahl
                                MyValue = MyArray(29 + i)
                                Myline = MyValue.ToString("X")
                                If Myline.Length < 4 Then Myline = Myline.PadLeft(4, CChar("0"))
                                Myline = Myline.Substring(2, 2) & Myline.Substring(0, 2)
                                MyStrToINTCache = MyStrToINTCache.Append(Myline)
                            Next i

                            If FXTyp > 0 Then
                                If Offset >= 1000 Then
                                    If FileregisterAdresse > 0 Then
                                        Band = FileregisterAdresse + &H18000
                                        Offset = Offset - 1000
                                    End If
                                End If
                            End If
                            Datestring = CalculateStringWrite(Band + Offset * 2, gAuftrag.Anzahl * 2, MyStrToINTCache.ToString)

                    End Select
                    ' Discards anything still in Buffer so WarteNachricht sees only the reply to
                    ' this frame.
                    LeereBuffer()
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-> " + Datestring, 0, MyArray)
                    End If
                    ' After a job with Datenbereich 256 has sent once, no frame is written again;
                    ' WarteNachricht then waits for whatever the device sends next.
                    If ModusEvent = False Then
                        Seriell_Output(Datestring)      'Output String to Serial 
                        If gAuftrag.Datenbereich = 256 Then ModusEvent = True
                    End If
                    FehlerNR = WarteNachricht()

                    ' For a read FehlerNR is the number of words decoded, for a write 1 on ACK;
                    ' either is returned to the host in MyArray(25).
                    If FehlerNR > 0 Then
                        '     ------------------------- Resultat ------------
                        MyArray(25) = CShort(FehlerNR)
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        IsRunning = False
                        TT3 = Environment.TickCount
                        BufferLoeschen()
                        Exit Sub
                    End If

                    ' FehlerNR 0 means NAK or no complete reply within 3 seconds.
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10070, MyArray)
                    IsRunning = False

                    '  Fehlerschleife
                    If Fehlerversuche < Fehlertoleranz Then
                        Fehlerversuche = Fehlerversuche + 1
                        Sleep(10)
                        Continue Do
                    End If
                    Exit Sub
                End If
            Catch ex As Exception
                Me.Ergebnis = ex.Message
                IsRunning = False
                Dim ErrorCode As Short = 9
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Me.Ergebnis, 10000 + ErrorCode, MyArray)
                Me.Ergebnis = ""
                Exit Sub
            End Try

            Exit Do
        Loop

        IsRunning = False
        Me.Ergebnis = ""
    End Sub
    ''' <summary>
    ''' Joins two bytes into a signed word, Byte1 high and Byte2 low, on a little-endian platform.
    ''' Example: B2I(&amp;H12, &amp;H34) = &amp;H1234 = 4660.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim bArray(2) As Byte

        bArray(1) = Byte1
        bArray(0) = Byte2

        B2I = BitConverter.ToInt16(bArray, 0)
    End Function
    ''' <summary>
    ''' Splits a word into bytes, bWert1 low and bWert2 high on a little-endian platform; &amp;H1234
    ''' gives &amp;H34 and &amp;H12.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim bArray(2) As Byte
        bArray = BitConverter.GetBytes(iWert)
        bWert1 = bArray(0)
        bWert2 = bArray(1)

    End Sub
    ''' <summary>
    ''' Splits a 32-bit value into its low word (w1) and high word (w2) on a little-endian platform;
    ''' &amp;H0019A411 gives w1 = -23535 (&amp;HA411 as a signed word) and w2 = &amp;H19. Errors are
    ''' swallowed, leaving both unchanged.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        ' ACHTUNG WORD !!!  ------------------------- ACHTUNG WORD !!!
        ' DEC:  A411 0019
        ' Regs: 0019 A411  
        ' 2-Byte = 1-Word
        Try


            Dim arr As Byte() = New Byte(3) {}
            arr = BitConverter.GetBytes(s)

            w1 = BitConverter.ToInt16(arr, 0)
            w2 = BitConverter.ToInt16(arr, 2)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Discards both Buffer and any bytes already waiting in the port's input queue; the bytes read
    ''' are appended and then cleared, so nothing survives the call.
    ''' </summary>
    Public Sub LeereBuffer()
        BufferLoeschen()
        If SerialPort.IsOpen = False Then Exit Sub
        ' --------------------------- der einfache Weg ohne Überlegung -----'
        Dim NumberBytesInBuffer As Integer = SerialPort.BytesToRead
        If NumberBytesInBuffer < 1 Then Exit Sub
        Dim bByteArray(NumberBytesInBuffer - 1) As Byte
        Dim readLen As Integer = SerialPort.Read(bByteArray, 0, NumberBytesInBuffer)

        If bByteArray.Length > 0 Then Buffer = Buffer + System.Text.Encoding.Default.GetString(bByteArray, 0, bByteArray.Length)
        BufferLoeschen()


    End Sub
    Private Sub BufferLoeschen()
        SyncLock BufferLock
            Buffer = ""
        End SyncLock
    End Sub
    ''' <summary>
    ''' Moves every byte the port has queued into Buffer under BufferLock, one character per byte;
    ''' runs from the DataReceived event and is also polled by WoIsFileregister. Exceptions are only
    ''' reported in debug mode.
    ''' </summary>
    Public Sub DatenEmpfangen()
        Try
            If SerialPort.IsOpen = False Then
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "serial port closed", -2, MyArray)
                End If
                Exit Sub
            End If
            SerialPort.ReadTimeout = 200
            Dim NumberBytesInBuffer As Integer = SerialPort.BytesToRead
            If NumberBytesInBuffer < 1 Then Exit Sub

            Dim bByteArray(NumberBytesInBuffer - 1) As Byte
            Dim readLen As Integer = SerialPort.Read(bByteArray, 0, NumberBytesInBuffer)
            SyncLock BufferLock
                If bByteArray.Length > 0 Then Buffer = Buffer + ByteArray_2_String(bByteArray)
            End SyncLock
        Catch ex As Exception
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error Datenempfangen..." + ex.ToString, -2, MyArray)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Polls Buffer every 10 ms for up to 3 seconds by Timer. For a read, once an STX ... ETX frame
    ''' holds at least Solllaenge - 4 characters, each four-character group is byte-swapped, parsed
    ''' as hex and stored at MyArray(DiffOffset + 29 + i), and the group count is returned. For a
    ''' write, ACK (6) returns 1 and NAK returns 0; a leading NAK, a timeout or any other job type
    ''' returns 0.
    ''' </summary>
    Public Function WarteNachricht(Optional ByVal DiffOffset As Integer = 0) As Integer
        On Error Resume Next
        ' return 0   keine Antwort. Strukturfehler
        ' return 1   Antwort angekommen
        Dim Nachricht As String
        Dim StartwertTimer As Single


        StartwertTimer = Timer

        ' Timer counts seconds since midnight and wraps to 0, so a start in the last second of the
        ' day sleeps past the wrap first; otherwise StartwertTimer + 3 would never be reached.
        If StartwertTimer > 86399 Then
            Sleep(1000)
            StartwertTimer = Timer
        End If

Schleife:

        Sleep(10)


        If Buffer.Length > 0 Then

            If Left(Buffer, 1) = NAK Then WarteNachricht = 0 : Exit Function

            If gAuftrag.Auftragstyp = 2 Then

                If Buffer.Length > 2 Then

                    Dim p1, p2 As Integer
                    p1 = InStr(1, Buffer, STX, CompareMethod.Binary)
                    ' The ETX search starts at the second character; the message is the text
                    ' strictly between the first STX and that ETX.
                    p2 = InStr(2, Buffer, ETX, CompareMethod.Binary)
                    If p1 > 0 And p2 > p1 Then
                        Nachricht = Mid(Buffer, p1 + 1, p2 - p1 - 1)
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "<- " + Nachricht + "#" + Buffer, 0, MyArray)
                        End If

                        If Nachricht.Length + 4 >= Solllaenge Then

                            Dim i As Integer
                            ' Example: Nachricht "34120500" gives nZaehler 2, with MyArray(30) =
                            ' &H1234 and MyArray(31) = 5 when DiffOffset is 0.
                            Dim nZaehler As Integer = Nachricht.Length / 4
                            For i = 1 To nZaehler
                                Dim sDaten As String = Mid(Nachricht, i * 4 - 3, 4)
                                sDaten = Right(sDaten, 2) & Left(sDaten, 2)
                                Dim d As Integer = Val("&H" & sDaten)
                                ' A parsed value outside the Short range leaves that MyArray
                                ' element unchanged.
                                If d >= -32768 And d <= 32767 Then
                                    MyArray(DiffOffset + 29 + i) = d
                                End If
                            Next i
                            BufferLoeschen()
                            Return nZaehler
                        End If    ' 4 Byte bekommen

                    End If
                End If
            ElseIf gAuftrag.Auftragstyp = 3 Then    ' Antwort auf Schreiben prüfen
                If AscW(Buffer.Chars(0)) = 6 Then
                    Return 1
                ElseIf AscW(Buffer.Chars(0)) = 21 Then
                    Return 0
                End If

            End If
        End If
        If Not (Timer >= StartwertTimer + 3) Then GoTo Schleife

        WarteNachricht = 0
    End Function
    ''' <summary>
    ''' Reads MAnzahl words as full 32-word frames and then one frame for the remainder, storing
    ''' each answer at its word offset so results are contiguous from MyArray(30); returns False as
    ''' soon as one frame gets no valid reply. Example: 70 words give frames at word offsets 0 and
    ''' 32, then 6 words at offset 64, at byte addresses MeinOffset, +64 and +128.
    ''' </summary>
    Private Function BlockLesen(ByVal MeinOffset, ByVal MAnzahl) As Boolean
        Dim Datestring As String = String.Empty
        Dim Offset As Integer
        Dim BlockSize As Integer
        BlockSize = MAnzahl \ 32
        Dim RestSize As Object
        RestSize = MAnzahl Mod 32

        Dim i As Integer
        For i = 0 To BlockSize - 1
            LeereBuffer()
            Offset = i * (32)
            Datestring = CalculateStringRead(MeinOffset + (Offset * 2), (32 * 2))
            Solllaenge = 32 * 4
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-> " + Datestring, 0, MyArray)
            End If

            Seriell_Output(Datestring)
            If WarteNachricht(Offset) = 0 Then Exit Function
        Next i
        Offset = BlockSize * 32
        ' Read rest of block
        LeereBuffer()
        If RestSize > 0 Then
            Datestring = CalculateStringRead(MeinOffset + (Offset * 2), RestSize * 2)
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-> " + Datestring, 0, MyArray)
            End If
            Solllaenge = RestSize * 4

            Seriell_Output(Datestring)
            If WarteNachricht(Offset) = 0 Then Exit Function
        End If

        Return 1
    End Function
    ''' <summary>
    ''' Queries the device once at startup for the file-register base and length, waiting about 2
    ''' seconds while pumping DoEvents and polling DatenEmpfangen. The first reply word becomes
    ''' FileregisterAdresse and the second FileregisterLength; on NAK, timeout or a runtime error
    ''' Buffer is cleared.
    ''' </summary>
    Public Sub WoIsFileregister()
        Dim Datestring As String = ""
        On Error GoTo WaterFallEnd
        Dim Adresse1 As Long
        Dim CheckSumStr As String
        Dim DatestringCksum As String = ""
        Dim i As Integer


        Dim StartWertTimer As Integer ' Timeout
        Adresse1 = Val("&H8048")

        'Das Register, aus dem die Filenumber gelesen wird, ist Register D8050. 
        'Dieses Adreß-Register hat unterschiedliche Adreßpositionen in dem jeweiligen Speicherbereich des Zielsystems. 
        'Alternativ kann auch die Adresse D8060 verwendet werden. Der Lesebefehl "RD" kann nicht mit dieser Adresse ausgeführt werden.
        'das 32 Bit WordFeld btw. 16 Bit LowByte dec=80=&H50 beinhaltet die Block-Number Dateiregister Startlokation
        'das 32 Bit WordFeld btw. 16 Bit HighByte dec=105=&H69 beinhaltet die Block-Number Dateiregister Length

        If FXTyp > 0 Then
            ' hard code, da beim Einschalten nix zu lesen geht
            Datestring = "E00804804" + ETX
            Datestring = "E00804808" + ETX
            ' Der Datensatz mit der Adresse für den Dateispeicher-Beginn 
            'ist entsprechend des Adressaufbaus D8000 für QnA, D8080 für ACPU, D8150 für Q4AR, D8100 bei allen CnUn, Q00UJCPU, QnAU und C24 bei Zeitumstellung, 
            'D8102 für A0J2 H-Serie, D8150 bei AnUCPU 

            i = 0
            ' Same checksum as CalculateStringRead: the ASCII codes of the body, ETX included, are
            ' summed and the last two hex digits appended.
            For z = 1 To Len(Datestring)
                i = i + Asc(Mid(Datestring, z, 1))
            Next z
            CheckSumStr = Right(Hex(i), 4)
            If Len(CheckSumStr) < 4 Then CheckSumStr = CheckSumStr.PadLeft(4, CChar("0")) & CheckSumStr

            Datestring = STX + Datestring + Right(CheckSumStr, 2)
        Else
            ' Read Register Length and Start
            Datestring = CalculateStringRead(Adresse1, 8)
        End If
        ' FileregisterAdresse is reset before sending, so a query with no usable reply leaves it
        ' at 0.
        WoIsFileregisterflag = True
        FileregisterAdresse = 0
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read FileregisterAdresse :" + Datestring, -2, MyArray)
        StartWertTimer = Timer
        LeereBuffer()
        Seriell_Output(Datestring)

        Do While WoIsFileregisterflag

            Doevents()
            Sleep(1)
            DatenEmpfangen()

            If Len(Buffer) > 0 Then
                If Left(Buffer, 1) = NAK Then
                    WoIsFileregisterflag = False
                    FileregisterAdresse = 0
                    LeereBuffer()
                End If

                If InStr(2, Buffer, ETX, CompareMethod.Binary) > 0 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read Fileregisterlength :" + Buffer, -2, MyArray)
                    ' Character 1 is STX, so characters 2 to 5 hold the first word and 6 to 9 the
                    ' second, each with its bytes swapped. Example: "0010" becomes "1000", i.e.
                    ' 4096.
                    DatestringCksum = Mid(Buffer, 2, 4)
                    DatestringCksum = Right(DatestringCksum, 2) & Left(DatestringCksum, 2)
                    If FXTyp > 0 Then
                        FileregisterAdresse = Val("&H" & DatestringCksum)
                    Else
                        FileregisterAdresse = Val("&H" & DatestringCksum)
                    End If

                    ' ------------- Start Command nur dann wenn die richtige Antwort hereinkommt    ------------
                    ' 02363031303032303630303034354434310D03
                    If Len(Buffer) > 6 Then
                        DatestringCksum = Mid(Buffer, 6, 4)
                        DatestringCksum = Right(DatestringCksum, 2) & Left(DatestringCksum, 2)
                        FileregisterLength = Val("&H" & DatestringCksum)
                    End If

                    WoIsFileregisterflag = False
                    LeereBuffer()
                End If
            End If
            If Timer > StartWertTimer + 2 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Back=" + Buffer, -2, MyArray)
                GoTo WaterFallEnd
            End If
        Loop
        If FileregisterAdresse = 4096 Then FileregisterAdresse = 18384

        WoIsFileregisterflag = False
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Buffer + " # " + DatestringCksum, -2, MyArray)
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "FileregisterAdresse=" + Hex(FileregisterAdresse), -2, MyArray)
        Exit Sub

' Reached on timeout or on any runtime error in this method.
WaterFallEnd:
        WoIsFileregisterflag = False

        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error get FileregisterAdresse=" + Hex(FileregisterAdresse), -2, MyArray)
        LeereBuffer()
    End Sub
    Private Function String2Array(ByVal Instring As String) As Byte()
        Dim MyArray(Instring.Length - 1) As Byte
        For i As Integer = 1 To Instring.Length
            MyArray(i - 1) = Asc(Mid(Instring, i, 1))
        Next
        Return MyArray
    End Function
    ''' <summary>
    ''' Sends the frame as one byte per character via Asc; nothing is sent while the port is closed.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)
        If SerialPort.IsOpen = False Then Exit Sub
        Dim MyArray(Len(Instring) - 1) As Byte
        For i As Integer = 1 To Len(Instring)
            MyArray(i - 1) = Asc(Mid(Instring, i, 1))
        Next
        SerialPort.Write(MyArray, 0, MyArray.Length)
    End Sub
    ''' <summary>
    ''' Runs on the port's event thread, so Buffer can grow while WarteNachricht is polling it.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        DatenEmpfangen()
    End Sub

    ''' <summary>
    ''' Port errors are reported only when DebugMode is on and never end the current job.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        Try
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
            System.Threading.Thread.Sleep(50)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Chr maps each byte to one character, so Buffer positions match received byte positions.
    ''' </summary>
    Private Function ByteArray_2_String(ByRef ba As Byte()) As String
        Dim sb As New System.Text.StringBuilder

        For i As Integer = 0 To ba.Length - 1
            sb.Append(Chr(ba(i)))
        Next i
        ByteArray_2_String = sb.ToString()
    End Function
    ''' <summary>
    ''' Builds a read frame: STX, then "0" and four hex address digits (or "E0" and five with FXTyp
    ''' set), the byte length in hex and ETX, then the last two hex digits of the body's ASCII sum.
    ''' Example with FXTyp 0, address &amp;H100A and length 4: body "0100A04" + ETX sums to 361 =
    ''' &amp;H169, so the frame is STX "0100A04" ETX "69".
    ''' </summary>
    Function CalculateStringRead(ByVal Adressenr As Long, ByVal Laengenr As Integer) As String
        ' For Ethernet  0 + X34X0 + AdressesPLC + LängeCPL + CheckSum
        ' For RS232/422 X34X0 + AdressesPLC + LängeCPL
        BufferLoeschen()

        On Error Resume Next
        Dim Datestring As String = "0"
        Dim Adresse1 As String
        Dim CheckSumStr As String
        Dim i As Integer

        Dim Laenge1 As String
        ' Lengths below 16 get a leading 0, e.g. 4 becomes "04".
        Laenge1 = Laengenr.ToString("X").TrimStart() ' obere Länge nur Low High
        If Laenge1.Length < 2 Then Laenge1 = Laenge1.PadLeft(2, CChar("0"))

        If FXTyp > 0 Then
            Adresse1 = Right(String.Concat("00000", LTrim(Hex(Adressenr))), 5)
            If Len(Adresse1) < 5 Then Adresse1 = Adresse1.PadLeft(5, CChar("0"))
            Datestring = "E0" + Adresse1 + Laenge1 + ETX
        Else

            Adresse1 = Right(String.Concat("0000", LTrim(Hex(Adressenr))), 4)
            If Len(Adresse1) < 4 Then Adresse1 = Adresse1.PadLeft(4, CChar("0"))
            Datestring = "0" + Adresse1 + Laenge1 + ETX

        End If

        i = 0
        For z = 1 To Len(Datestring)
            i = i + Asc(Mid(Datestring, z, 1))
        Next z
        CheckSumStr = Right(String.Concat("0000", Hex(i)), 4)

        Datestring = STX + Datestring + Right(CheckSumStr, 2)

        CalculateStringRead = Datestring

    End Function
    ''' <summary>
    ''' Builds a write frame the same way with command "1" (or "E1" with FXTyp), the byte length cut
    ''' to its last two hex digits, and the hex data from AuftragBearbeiten before ETX. Example: one
    ''' word of value 5 at &amp;H1000 with FXTyp 0 gives body "1100002" + "0500" + ETX.
    ''' </summary>
    Function CalculateStringWrite(ByVal Adressenr As Long, ByVal Laengenr As Integer, ByVal Daten As String) As String

        '                         X1 + X34X1 + AdressesPLC + LängeCPL + X + CheckSum
        'Daten in hex mit &H nicht vorgesehen 
        On Error Resume Next
        Dim Datestring As String = "0"
        Dim Adresse1 As String
        Dim CheckSumStr As String
        Dim i As Integer
        Dim sLaengenr As String
        sLaengenr = Right("0" + LTrim(Hex(Laengenr)), 2)

        If FXTyp > 0 Then
            Adresse1 = Right(String.Concat("00000", LTrim(Hex(Adressenr))), 5)
            Datestring = "E1" + Adresse1 + sLaengenr + Daten + ETX
        Else

            Adresse1 = Right(String.Concat("0000", LTrim(Hex(Adressenr))), 4)
            Datestring = "1" + Adresse1 + sLaengenr + Daten + ETX

        End If
        i = 0
        For z = 1 To Len(Datestring)
            i = i + Asc(Mid(Datestring, z, 1))

        Next z

        CheckSumStr = Right(String.Concat("0000", Hex(i)), 4)

        Datestring = STX + Datestring + Right(CheckSumStr, 2)

        CalculateStringWrite = Datestring

    End Function
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' Lets WoIsFileregister process pending window messages while it waits on the calling thread.
    ''' </summary>
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
