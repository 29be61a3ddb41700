' Runs one serial-line channel that exchanges six-byte telegrams with a remote station and reports
' every result to the host through the iDRANETRA_Status callback. DRANETRA_INIT sets up and opens
' the COM port from the iVKKInit array. DRANETRA_Auftrag copies a job from iVKKDat into gAuftrag
' and MyArray and runs GoForGold, which either completes the job at once or sends a write telegram
' and waits for an answer. Incoming bytes reach HoleDaten through the DataReceived event; it
' decodes them into MyArray events, echoes some back, and clears the SchreibauftragUnterwegs flag
' that GoForGold polls. HostCallBack must be assigned before INIT or Auftrag run, because their
' reporting goes through it.
Imports VB = Microsoft.VisualBasic
Imports OpenNETCF.IO.Serial
Imports System.Threading
Imports System.Text
Imports Schnittstellen

Public Class DRANETRA_Type
Implements iDRANETRA_Type

    ''' <summary>
    ''' Declared WithEvents so the DataReceived and OnError handlers below are attached; the COM1
    ''' name is replaced in DRANETRA_INIT.
    ''' </summary>
    Private WithEvents SerialPort As New Port("COM1")

    Private m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Shared scratch array with indices 0 to 300: it holds the copied job data and the decoded
    ''' events, and every callback receives it, so writers overwrite each other's slots.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    Const Version As String = "Nagel FK 80/100 1.5"
    Private m_KanalNR As Short

    ''' <summary>
    ''' Set by GoForGold just before a write telegram goes out and cleared by HoleDaten when a reply
    ''' arrives; the companion tick count drives the 1000 ms timeout.
    ''' </summary>
    Private SchreibauftragUnterwegs As Boolean
    Private SchreibauftragUnterwegsZeit As Long

    Private DLE As String = Chr(16)
    Private STX As String = Chr(2)
    Private ETX As String = Chr(3)
    Private NAK As String = Chr(21)


    Private SollAnzahl As Int32
    Private STACKBUFFER As String

    Const SocketTyp As Int32 = 0
    Dim Verbindungshandle As Int32

    Private Buffer As String = String.Empty
    Private SK_Status(255) As Short

    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer


    Dim Ergebnis As String
    Private m_Status As Short

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String

    Dim ModusEvent As Boolean

    ''' <summary>
    ''' Job parameters filled by DRANETRA_Auftrag from fixed iVKKDat indices: 1 type, 13 GR, 14 PV,
    ''' 15 VarTyp, 22 to 27 the remaining fields.
    ''' </summary>
    Public Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Intervall As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short

    Dim DebugMode As Boolean

    Dim SPB As Short
    Dim Fehlertoleranz As Short
    Dim Baudrate As String

    Public Structure EventItem
        Dim Aktiv As Short
        Dim GR As Short
        Dim PV As Short
        Dim Anzahl As Short
        Dim Time1 As Single
        Dim Buffer As String
        Dim Wert As Int32
    End Structure
    ''' <summary>
    ''' EventFehler.Anzahl stays 0 until a "lasterror" job arrives; after that GoForGold raises an
    ''' event on every write timeout.
    ''' </summary>
    Dim EventFehler As EventItem
    Dim EventReceive As EventItem
    Dim EventStatus As EventItem
    Dim EventReceiveLength As EventItem

    ''' <summary>
    ''' IsRunning blocks re-entry into GoForGold and BinNochDran blocks re-entry into
    ''' DRANETRA_Auftrag; each must be cleared on every exit path, or later calls are silently
    ''' dropped.
    ''' </summary>
    Dim IsRunning As Boolean
    Dim BinNochDran As Boolean

    Dim TT0 As Long
    Dim TT1 As Long
    Dim TT2 As Long
    Dim TT3 As Long

    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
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

    ''' <summary>
    ''' iVKKInit layout: (1) port number 1 to 99, (4) tolerance minus one, (5) baud code, (6)
    ''' framing bit flags, (19) bit 0 debug; (9) returns 0 on success, 1000 for a bad port number,
    ''' 1007 if the port did not open.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT

        Try

            m_KanalNR = KanalNR

            ' Debug is only switched on here; DRANETRA_Auftrag later recomputes it from
            ' iVKKDat(29).
            If iVKKInit(19) And 1 Then DebugMode = True

            ' The result is cleared first, so an early exit leaves only its own error code.
            iVKKInit(9) = 0

            IsRunning = False
            BinNochDran = False

            If DebugMode = True Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0I, MyArray)
            End If

            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000S
                Exit Sub
            End If

            ' For example, iVKKInit(1) = 3 gives the name "COM3:".
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"

            If SerialPort.IsOpen = True Then
                SerialPort.Close()
            End If

            ' The code is the baud rate divided by ten, so 960 selects 9600 and 3840 selects
            ' 38400; any unlisted code falls back to 9600.
            Select Case iVKKInit(5)
                Case 11S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 480S
                    SerialPort.Settings.BaudRate = BaudRates.CBR_4800
                Case 1440
                    SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920s
                    SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840s
                    SerialPort.Settings.BaudRate = BaudRates.CBR_38400


                Case Else
                    SerialPort.Settings.BaudRate = BaudRates.CBR_9600
            End Select

            ' Bit 2 turns parity on and bit 3 then picks value 1 instead of 2. For example,
            ' iVKKInit(6) = 4 gives parity 2, 8 data bits and stop-bit value 0.
            If iVKKInit(6) And 4 Then
                If iVKKInit(6) And 8 Then
                    SerialPort.Settings.Parity = 1
                Else
                    SerialPort.Settings.Parity = 2
                End If
            Else
                SerialPort.Settings.Parity = 0
            End If

            If iVKKInit(6) And 1 Then ' Byte
                SerialPort.Settings.ByteSize = 7
            Else
                SerialPort.Settings.ByteSize = 8
            End If


            If iVKKInit(6) And 2 Then
                SerialPort.Settings.StopBits = 2
            Else
                SerialPort.Settings.StopBits = 0
            End If


            SerialPort.InputLen = 1024
            SerialPort.DTREnable = False
            SerialPort.RTSEnable = True

            ' Opening briefly with DTR off and RTS on, then reopening with DTR on and RTS off,
            ' toggles the handshake lines before real use. ResetPort repeats the same cycle with a
            ' 50 ms pause.
            SerialPort.Open()
            Thread.Sleep(100)
            SerialPort.Close()

            ' A receive threshold of one byte lets DataReceived fire for any arriving data, and
            ' HoleDaten then decides whether enough has arrived.
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0
            SerialPort.DTREnable = True
            SerialPort.RTSEnable = False
            SerialPort.DetailedSettings.DTRControl = DTRControlFlows.Enable

            SerialPort.Open()


            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007S
                Exit Sub
            End If

            Fehlertoleranz = CType(iVKKInit(4) + 1, Short)

            LeereBuffer()

            ' Success is reported only if the port is actually open at this point.
            If SerialPort.IsOpen Then iVKKInit(9) = 0
            If DebugMode Then
                Dim s As String
                s = SerialPort.DetailedSettings.BasicSettings.BaudRate.ToString & ","
                s = s & SerialPort.DetailedSettings.BasicSettings.ByteSize.ToString & ","
                s = s & SerialPort.DetailedSettings.BasicSettings.Parity.ToString & ","
                s = s & SerialPort.DetailedSettings.BasicSettings.StopBits.ToString & ","
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init with " & s, 0I, MyArray)
            End If


        Catch ex As Exception
            ' Exceptions are only reported; iVKKInit(9) keeps whatever value it had reached,
            ' usually 0 from the start.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " & ex.ToString, 0I, MyArray)
        End Try

    End Sub

    ''' <summary>
    ''' A call made while an earlier one is still inside returns at once, without completing and
    ''' without any callback.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag

        If BinNochDran = True Then
            Exit Sub
        End If

        BinNochDran = True


        ' The debug flag is recomputed for each job from bit 0 of iVKKDat(29), overriding the INIT
        ' setting.
        If iVKKDat(29) And 1 Then DebugMode = True Else DebugMode = False

        m_AuftragNR = AuftragNR


        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.AuffrischModus = iVKKDat(26)
        gAuftrag.Intervall = iVKKDat(27)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)


        ' A "lasterror" job, matched ignoring case and surrounding spaces, never touches the line.
        ' Type 2 reads the stored error value into iVKKDat(30), and other types store iVKKDat(30).
        ' Setting Anzahl to 1 registers the item for GoForGold's timeout event.
        If gAuftrag.GlobalName.Trim.ToLower = "lasterror" Then
            EventFehler.GR = gAuftrag.GR
            EventFehler.PV = gAuftrag.PV
            EventFehler.Anzahl = 1
            If gAuftrag.Auftragstyp = 2 Then
                'KKE zu EE
                iVKKDat(30) = CShort(EventFehler.Wert)
            Else
                EventFehler.Wert = iVKKDat(30)
            End If
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iVKKDat)
            BinNochDran = False
            Exit Sub

        End If


        Dim iii As Short
        ' Indices 0 to UBound minus 1 are copied, so the last element is skipped; an iVKKDat
        ' longer than 302 elements would overrun MyArray's 301 slots.
        For iii = 0 To CType(VB.UBound(iVKKDat) - 1, Short)
            MyArray(iii) = iVKKDat(iii)
        Next
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "auftrag..", 0, MyArray)
        End If

        ' GoForGold runs synchronously, and TT0 records the tick count after it returns.
        GoForGold()
        TT0 = Environment.TickCount


        BinNochDran = False

    End Sub

    ''' <summary>
    ''' Only closes the port and swallows any exception; iVKKInit is not changed.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        Try
            SerialPort.Close()
        Catch
        End Try

    End Sub

    Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Drains pending input first, then branches on the job type. Type 2 completes at once with
    ''' MyArray. Type 3 sends a six-byte telegram ('S', Offset, GR, 'A', value high byte, value low
    ''' byte) up to twice and waits up to 1000 ms each time. Other types fall through to the debug
    ''' output and the mode flag.
    ''' </summary>
    Sub GoForGold()

        Dim i As Int32 ' Schleifenzähler
        Dim L As Short ' Länge
        Dim bArray() As Byte
        Dim iAnz As Int32

        Static LoopCount As Int32

        ' LoopCount only counts calls and wraps to 0 after 32000.
        LoopCount += 1
        If LoopCount > 32000 Then LoopCount = 0

        Timer1.Enabled = False

        TT1 = Environment.TickCount


        ' Guards against overlapping runs; every return below clears IsRunning again.
        If IsRunning = True Then
            Exit Sub
        End If
        IsRunning = True

        ReDim bArray(10240)
        iAnz = 1

        Try
            HoleDaten()

            Select Case gAuftrag.Auftragstyp
                Case 2
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    IsRunning = False
                    Exit Sub
                Case 3
                    'Kumulierter Wert von EE auf KKE 
                    Dim bLog(0 To 5) As Byte
                    bLog(0) = Asc("S")
                    ' CByte throws for an Offset or GR outside 0 to 255. The Catch then reports
                    ' code 10000, because L is never assigned, and resets the port.
                    bLog(1) = CByte(gAuftrag.Offset)
                    bLog(2) = CByte(gAuftrag.GR)

                    bLog(3) = Asc("A")

                    Dim t() As Byte
                    ReDim t(0 To 1)
                    ' BitConverter gives the low byte first, so the swap puts the value on the
                    ' line high byte first; for example 300 (0x012C) is sent as 0x01, 0x2C.
                    t = BitConverter.GetBytes(MyArray(30))
                    bLog(4) = t(1)
                    bLog(5) = t(0)

                    If SerialPort.IsOpen = False Then
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "sending..serial port not open", 0, MyArray)
                        IsRunning = False
                        Exit Sub
                    End If

                    ' At most two attempts are made; a failed attempt reports error 11000 and
                    ' resets the port before the retry.
                    For i = 0 To 1
                        SchreibauftragUnterwegs = True
                        SerialPort.Output = bLog

                        Dim bBlockVoruber As Boolean = False
                        SchreibauftragUnterwegsZeit = Environment.TickCount
                        ' Busy-waits in 1 ms steps for HoleDaten, running from the DataReceived
                        ' event, to clear the flag; after 1000 ms the wait counts as a timeout.
                        Do While SchreibauftragUnterwegs = True
                            If Environment.TickCount > SchreibauftragUnterwegsZeit + 1000 Then
                                SchreibauftragUnterwegs = False
                                bBlockVoruber = True
                            End If

                            System.Threading.Thread.Sleep(1)
                        Loop

                        If bBlockVoruber = False Then
                            ' HoleDaten writes decoded telegrams into MyArray from index 0 upward,
                            ' four slots each, so the job fields are written back before
                            ' completion is reported.
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV

                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit For
                        End If

                        ' This event is only raised if a "lasterror" item was registered through
                        ' DRANETRA_Auftrag. It then reports the value 1 before error 11000 is sent and
                        ' the port is reset.
                        If EventFehler.Anzahl > 0 Then
                            EventFehler.Wert = 1
                            MyArray(0) = 5
                            MyArray(1) = EventFehler.GR
                            MyArray(2) = EventFehler.PV
                            MyArray(3) = 1
                            MyArray(4) = CShort(EventFehler.Wert)
                            m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, MyArray)
                        End If
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no ack", 11000, MyArray)
                        ResetPort()
                    Next

            End Select

            If DebugMode = True Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Sending...", 0I, MyArray)
            End If

            ' Once a job with Datenbereich 256 has been seen, ModusEvent stays true, because
            ' nothing here resets it.
            If ModusEvent = False Then
                If gAuftrag.Datenbereich = 256 Then
                    'Wir müssen uns auf eine Modus-Änderung einstellen
                    ModusEvent = True
                End If
            End If

        Catch ex As Exception
            ' Any exception clears IsRunning, reports the message and resets the port, so the next
            ' job starts on a freshly opened line.
            Ergebnis = ex.Message
            IsRunning = False
            Ergebnis = ""
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.Message, CShort(10000 + L), MyArray)
            ResetPort()
            Exit Sub
        End Try

        IsRunning = False
        Ergebnis = ""

    End Sub

    ''' <summary>
    ''' Byte1 ends up as the high byte; for example B2I(&amp;H01, &amp;H2C) returns 300. Only the
    ''' first two of the three array slots are read.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim B(2) As Byte
        'Byte 1 = LO-Byte   Byte2 = Hi-Byte

        B(0) = Byte2    'Nagel belegt die Bytes vertauscht
        B(1) = Byte1

        B2I = BitConverter.ToInt16(B, 0)

    End Function

    ''' <summary>
    ''' For example, 300 yields bWert1 = &amp;H2C and bWert2 = &amp;H01; iWert itself is not
    ''' changed.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

        Dim B(2) As Byte

        ' Wert = LO-Byte + 256 *Hi-Byte
        B = BitConverter.GetBytes(iWert)
        bWert1 = B(0)
        bWert2 = B(1)

    End Sub

    ''' <summary>
    ''' w1 gets the low 16 bits and w2 the high 16 bits, both signed; for example 70000 (0x00011170)
    ''' gives w1 = 4464 and w2 = 1.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim arr(0 To 3) As Byte

            arr = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(arr, 0)
            w2 = BitConverter.ToInt16(arr, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears the debug hex text and, only if EventReceive is active, its buffer.
    ''' </summary>
    Private Sub LeereBuffer()

        Buffer = ""

        If EventReceive.Aktiv = 1 Then
            EventReceive.Buffer = ""
        End If

    End Sub

    ''' <summary>
    ''' An empty string gives an empty array, because the loop never runs.
    ''' </summary>
    Private Function String2Array(ByVal Instring As String) As Byte()

        Dim The_Array(Instring.Length - 1) As Byte
        Dim i As Integer
        For i = 1 To Instring.Length
            The_Array(i - 1) = CByte(Asc(Mid(Instring, i, 1)))
        Next
        String2Array = The_Array
    End Function

    Public Sub New()
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub

    ''' <summary>
    ''' GoForGold's wait loop depends on this handler running while it sleeps, so that HoleDaten can
    ''' clear SchreibauftragUnterwegs.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        HoleDaten()
    End Sub

    Sub HoleDaten()

        'Debug erst wenn Kanal Daten hat

        Dim bAr() As Byte
        Dim ix As Int32

        Try
            If SerialPort.IsOpen = False Then Exit Sub
            If SerialPort.InBufferCount = 0 Then Exit Sub
            ' Reads only when the buffered byte count is a nonzero multiple of six; a partial
            ' telegram stays in the port buffer until the rest arrives.
            If SerialPort.InBufferCount Mod 6 <> 0 Then
                Exit Sub
            End If

            ReDim bAr(0 To SerialPort.InBufferCount - 1)

            ' Setting InputLen to the buffered count makes Input return every waiting byte in one
            ' read.
            SerialPort.InputLen = SerialPort.InBufferCount
            bAr = SerialPort.Input

            If DebugMode Then
                If bAr.Length > 0 Then
                    Buffer = ""
                    For i As Integer = 0 To bAr.Length - 1
                        Buffer = Buffer & Hex(bAr(i)) & ";"
                    Next
                End If
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "receiving.." & Buffer, 0, MyArray)
            End If

            If (bAr.Length Mod 6) = 0 Then
                Dim iEvents As Int32 = bAr.Length \ 6
                ' For n telegrams, slot 0 holds 1 + 4n, so 12 bytes give 9, with entries in slots
                ' 1 to 4 and 5 to 8. A telegram not starting with 'S' is still counted, but its
                ' slots keep their old values.
                MyArray(0) = CShort(1 + 4 * iEvents)

                For ix = 0 To iEvents - 1
                    If bAr(ix * 6 + 0) = Asc("S") Then

                        MyArray(ix * 4 + 1) = bAr(ix * 6 + 2)
                        MyArray(ix * 4 + 2) = bAr(ix * 6 + 1)
                        MyArray(ix * 4 + 3) = 1
                        Dim iiv As Integer

                        Dim tArr(1) As Byte
                        ' Bytes 4 and 5 are swapped into little-endian order before conversion, so
                        ' 0x01, 0x2C gives 300 and 0xFF, 0xFF gives -1.
                        tArr(0) = bAr(ix * 6 + 5)
                        tArr(1) = bAr(ix * 6 + 4)
                        iiv = System.BitConverter.ToInt16(tArr, 0)
                        MyArray(ix * 4 + 4) = CShort(iiv)
                    End If
                Next
                ' All telegrams of one read go to the host in a single event callback.
                m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, MyArray)

                'Answer on Slavereset??
                If bAr(3) = Asc("A") Then
                    bAr(3) = 0
                    If SerialPort.IsOpen = False Then
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "sending..serial port not open", 0, MyArray)
                        Exit Sub
                    End If

                    SerialPort.Output = bAr

                Else
                    If SchreibauftragUnterwegs = True Then
                        SchreibauftragUnterwegs = False
                        Exit Sub
                    End If
                End If

            End If
        Catch ex As Exception
            ' Even after an error, a block that looks like an 'S' reply without 'A' still releases
            ' GoForGold's wait, so it does not run into the timeout; bAr may still be Nothing
            ' here.
            If bAr IsNot Nothing AndAlso bAr.Length >= 6 AndAlso bAr(0) = Asc("S") AndAlso bAr(3) <> Asc("A") Then SchreibauftragUnterwegs = False
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error HoleDaten " & ex.Message, 0I, MyArray)
        End Try

    End Sub

    ''' <summary>
    ''' Repeats INIT's handshake cycle with a 50 ms pause and empties the buffers before and after
    ''' it; failures are reported, not rethrown.
    ''' </summary>
    Sub ResetPort()
        Try
            LeereBuffer()
            SerialPort.Close()

            SerialPort.DTREnable = False
            SerialPort.RTSEnable = True
            SerialPort.Open()

            System.Threading.Thread.Sleep(50)

            SerialPort.Close()
            SerialPort.RThreshold = 1
            SerialPort.SThreshold = 0
            SerialPort.DTREnable = True
            SerialPort.RTSEnable = False
            SerialPort.DetailedSettings.DTRControl = DTRControlFlows.Enable
            SerialPort.Open()
            LeereBuffer()

        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error ResetPort " & ex.ToString, 0I, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Port errors are logged only in debug mode; the 50 ms pause runs on the thread that raised
    ''' the event.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError

        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        End If

        Thread.Sleep(50)
    End Sub

End Class
