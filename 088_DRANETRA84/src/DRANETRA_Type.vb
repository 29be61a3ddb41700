' Drives meters on one serial line using M-Bus framing, and hands the decoded values to a host
' through word arrays. DRANETRA_INIT must run first: it configures and opens the port from the
' init words and reports the outcome in init word 9. Each DRANETRA_Auftrag copies the host words
' into gAuftrag and MyArray, then calls GoForGold. GoForGold either serves the per-station status
' table or calls Lesen, which sends two short frames and collects the long reply in bBuffer
' through GetBuffer; GoForGold then decodes that reply into MyArray from word 30 on. Results and
' errors go back only through HostCallBack, which must be set before the first order. MyArray,
' bBuffer and gAuftrag are instance state shared by all these steps, and a busy flag rejects a
' second order while one is running.
Option Explicit On
Imports System.Threading
Imports System.IO.Ports

''' <summary>
''' Driver for one serial line. The host calls DRANETRA_INIT once, then DRANETRA_Auftrag per order, and gets
''' results through HostCallBack. In the host word array, word 13 holds GR, word 14 holds PV, word
''' 25 holds the word count and decoded data starts at word 30.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    Private Fertig As Boolean = False
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private FlagErrorStatusAktiv As Boolean
    ''' <summary>
    ''' Per-station status table with 257 entries, indexed directly by the station address from host
    ''' word 22. An order whose global name is status reads or writes the Status field here without
    ''' bus traffic. An address outside 0 to 256 throws inside GoForGold.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType
    Private pStatus As Boolean = False
    Private Event_Status_Enabled As Boolean = False
    Private StatusGR As Integer = -1
    Private Statuspv As Integer = -1
    Private Event_Status As System.Threading.Thread
    ''' <summary>
    ''' Result words handed to the host, with indices 0 to 300. The array lives for the whole
    ''' instance, and each order overwrites only the words it copies or decodes, so words beyond the
    ''' decoded ones keep values from earlier orders. Writing past index 300 while decoding throws
    ''' and ends the order through the Catch of GoForGold.
    ''' </summary>
    Private MyArray(300) As Int16
    Private m_AuftragNR As Int16
    Private Const Version As String = "MBUS 1.0.0"
    Private m_KanalNR As Int16
    ''' <summary>
    ''' Declared WithEvents so that SerialPort_ErrorReceived is wired to its ErrorReceived event.
    ''' The port is configured in DRANETRA_INIT and reopened by GoForGold when it is closed.
    ''' </summary>
    Public WithEvents SerialPort As New SerialPort
    ''' <summary>
    ''' Receive accumulator of 1025 bytes. GetBuffer appends to it at bAnzahl, LeereBuffer empties
    ''' it, and GoForGold decodes the reply in place after Lesen returns.
    ''' </summary>
    Public bBuffer As Byte() = New Byte(1024) {}
    Public SERBuffer As Byte() = New Byte(1024) {}
    Public SerbAnzahl As Integer
    ''' <summary>
    ''' Number of valid bytes in bBuffer. Lesen compares it with the length byte of the reply to
    ''' decide that a frame is complete.
    ''' </summary>
    Public bAnzahl As Integer
    Private z1 As Integer
    Private Ergebnis As String
    Private Fehlertoleranz As Integer
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' The current order, filled by DRANETRA_Auftrag and read by GoForGold, Lesen and DebugBuffer.
    ''' Each new order overwrites it.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Int16
    Private GlbAnzahl As Int16
    Private DebugMode As Boolean
    Private AnzahlErwarte As Int16
    Private Const STX As Byte = 2
    Private Const ETX As Byte = 3
    Private Const EOT As Byte = 4
    Private Const ENQ As Byte = 5
    Private Const ACK As Byte = 6
    Private Const NAK As Byte = 21

#Region "Links"
    ''' <summary>
    ''' Receiver for the DRANETRA_AuftragFertig and DRANETRA_Fehler calls. Every result and every
    ''' debug line goes through it, so it has to be set before DRANETRA_Auftrag is called.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return Me.m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status) 'Set the property value
            Me.m_DRANETRA_Status = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the fixed text held in the Version constant.
    ''' </summary>
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property
    ''' <summary>
    ''' Applies the init words: word 1 is the COM number, word 4 plus one becomes Fehlertoleranz,
    ''' word 5 is a baud code, and bit 0 of word 19 turns debug mode on. The outcome goes back in
    ''' word 9: 0 when the port is open, 1000 for a COM number outside 1 to 99, 10012 for an unknown
    ''' baud code, and 1007 when opening fails or anything throws.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            Me.m_KanalNR = KanalNR
            ' Debug mode is only switched on here, never off. DRANETRA_Auftrag sets it again for
            ' every order from word 29.
            If (iVKKInit(19) And 1) Then
                Me.DebugMode = True
            End If
            Me.Fehlertoleranz = iVKKInit(4) + 1
            ' zuerst checken ob die Schnittstelle korrekt ist
            ' Das COM-Port muss zwischen 1 und 99 liegen
            If ((iVKKInit(1) < 1) Or (iVKKInit(1) > 99)) Then
                iVKKInit(9) = 1000
            Else
                Me.SerialPort.PortName = "COM" & iVKKInit(1).ToString
                If (Me.SerialPort.IsOpen) Then
                    Me.SerialPort.Close()
                End If
                ' The frame format is fixed at 8 data bits, even parity, one stop bit and no
                ' handshake. Only the speed comes from the init words.
                Me.SerialPort.BaudRate = 2400
                Me.SerialPort.Parity = Parity.Even
                Me.SerialPort.DataBits = 8
                Me.SerialPort.StopBits = StopBits.One
                Me.SerialPort.Handshake = Handshake.None

                ' Word 5 holds the baud rate divided by ten: 960 selects 9600, 11520 selects
                ' 115200 and 11 selects 110. Any other value sets word 0 to 0 and word 9 to 10012
                ' and returns before the port is opened. At that point the port name has already
                ' been changed and the 2400 default is in place.
                Select Case iVKKInit(5)
                    Case 11 'Baudrate 110
                        Me.SerialPort.BaudRate = 110
                    Case 30 'Baudrate 300
                        Me.SerialPort.BaudRate = 300
                    Case 60 'Baudrate 600
                        Me.SerialPort.BaudRate = 600
                    Case 120 'Baudrate 1200
                        Me.SerialPort.BaudRate = 1200
                    Case 240 'Baudrate 2400
                        Me.SerialPort.BaudRate = 2400
                    Case 960 'Baudrate 9600
                        Me.SerialPort.BaudRate = 9600
                    Case 1440 'Baudrate 14400
                        Me.SerialPort.BaudRate = 14400
                    Case 1920 'Baudrate 19200
                        Me.SerialPort.BaudRate = 19200
                    Case 3840 'Baudrate 38400
                        Me.SerialPort.BaudRate = 38400
                    Case 5760 'Baudrate 57600
                        Me.SerialPort.BaudRate = 57600
                    Case 11520 'Baudrate 115200
                        Me.SerialPort.BaudRate = 115200
                    Case Else
                        iVKKInit(0) = 0
                        iVKKInit(9) = 10012
                        Exit Sub
                End Select
                Me.SerialPort.WriteBufferSize = 640
                Me.SerialPort.ReadBufferSize = 640

                Me.SerialPort.DiscardNull = False
                ' Word 9 is set to 0 before Open. If Open throws, the Catch sets 1007.
                iVKKInit(9) = 0 'Alles OK
                Me.SerialPort.Open()
                If Not (Me.SerialPort.IsOpen) Then
                    iVKKInit(9) = 1007
                Else
                    Me.SerialPort.RtsEnable = True
                    Me.SerialPort.DtrEnable = True
                End If
            End If
        Catch ex As Exception
            ' Any exception ends with word 9 = 1007, whether it comes from the port name, from
            ' Open or from an index. An init array shorter than 20 words lands here too, because
            ' word 19 is read first. The exception text is gathered into strEx but is not passed
            ' to the host.
            Dim strEx As String = ""
            strEx = ex.ToString
            strEx = strEx & " "
            iVKKInit(9) = 1007
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for each order. It reads the order parameters from the host words into gAuftrag,
    ''' copies host words into MyArray, sets debug mode and runs GoForGold synchronously, so the
    ''' host callbacks happen before this method returns. Exceptions are swallowed after the busy
    ''' flag is cleared, and the host then gets no callback for that order. Examples are a host
    ''' array shorter than 31 words, or a write with more than 301 words.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' A Static local, so the busy flag keeps its value across calls on this instance.
        Static AuftragInProgress As Boolean
        Try
            ' A call that arrives while an order on this instance is still running returns at
            ' once, and that order gets no callback.
            If (AuftragInProgress = True) Then Exit Sub
            AuftragInProgress = True
            Me.m_AuftragNR = AuftragNR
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

            'Vorabwert ermitteln
            gAuftrag.Wert = iVKKDat(30)

            ' Word 1 selects the order type: 2 reads from the bus and 3 writes. Other values skip
            ' the copy below, and unless the global name is status, GoForGold answers them with a
            ' word count of 0.
            gAuftrag.Auftragstyp = iVKKDat(1)

            Dim MyInt As Int16
            ' For a read only words 0 to 29 are copied, so words from 30 on still hold the
            ' previous result until decoding overwrites them. A write copies the whole host array,
            ' including its values from word 30 on.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    For MyInt = 0 To 29
                        Me.MyArray(MyInt) = iVKKDat(MyInt)
                    Next MyInt
                Case 3
                    For MyInt = 0 To CType(UBound(iVKKDat), Int16)
                        Me.MyArray(MyInt) = iVKKDat(MyInt)
                    Next
            End Select

            ' Bit 0 of word 29 sets debug mode for each order and overrides the setting from
            ' DRANETRA_INIT.
            If (iVKKDat(29) And 1) Then
                Me.DebugMode = True
            Else
                Me.DebugMode = False
            End If

            'Auftrag starten
            GoForGold()

            AuftragInProgress = False

        Catch ex As Exception
            AuftragInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Closes the port if it is open and ignores any error; iVKKInit is not touched. The next order
    ''' reopens the port in GoForGold.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            If Me.SerialPort.IsOpen Then
                Me.SerialPort.Close()
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub
#End Region

#Region "Bus"

    ''' <summary>
    ''' Runs the order in gAuftrag. A status order is answered from FehlerStation, while a read
    ''' calls Lesen and decodes the reply into MyArray from word 30 on. Words 13 and 14 echo GR and
    ''' PV, and word 25 carries the requested count on success or 0 otherwise. A read timeout is
    ''' reported through DRANETRA_Fehler with code 10000 and is then still answered by
    ''' DRANETRA_AuftragFertig with count 0. Any exception is reported only as code 10009, without
    ''' an AuftragFertig call.
    ''' </summary>
    Public Sub GoForGold()
        Try

            ' A port closed by DRANETRA_Beenden is reopened here with the settings from the last
            ' DRANETRA_INIT.
            If Not (Me.SerialPort.IsOpen) Then
                Me.SerialPort.Open()
            End If

            Dim Rueckgabe As Integer = 0
            Dim sFunctionDesc1 As String = ""
            Dim sFunctionDesc2 As String = ""
            Dim sFunctionDesc3 As String = ""
            Dim sFunctionDesc4 As String = ""
            Dim sFunctionDesc5 As String = ""
            ' The global name is compared case-insensitively. Only status is handled specially;
            ' every other name goes to the bus. A Nothing name throws and ends in the Catch.
            Select Case gAuftrag.GlobalName.ToLower
                Case "status"
                    ' For a read, the station's Status is returned in word 30. CType throws an
                    ' OverflowException if the status is outside the Int16 range.
                    If gAuftrag.Auftragstyp = 2 Then
                        MyArray(30) = CType(Me.FehlerStation(gAuftrag.Station).Status, Int16)
                    Else
                        ' Any other order type stores word 30 as the new status of the station;
                        ' for a write this is the host's word 30.
                        FehlerStation(gAuftrag.Station).Status = MyArray(30)
                    End If
                    ' A status order always reports one word and sends nothing on the bus.
                    MyArray(25) = 1
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(Me.m_KanalNR, Me.m_AuftragNR, MyArray)
                    Exit Sub
                Case Else

                    'Auftragstyp 2 = LESEN
                    If gAuftrag.Auftragstyp = 2 Then
                        ' Debug lines use DRANETRA_Fehler with code -2, while the error paths of
                        ' this method use 10000, 10080 and 10009.
                        If DebugMode Then
                            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "R " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " -> " & sFunctionDesc2, -2, MyArray)
                        End If
                        ' Lesen returns the byte count of a complete reply frame, or 0 on timeout,
                        ' and leaves the reply itself in bBuffer starting at index 0.
                        Dim MyReturn As Integer = Lesen(gAuftrag)

                        If MyReturn > 0 Then
                            Dim Kennung As Byte = 0
                            ' Byte 6 of the long frame is the CI field, after the start byte, the
                            ' two length bytes, the second start byte, the C field and the
                            ' address. A reply of 6 bytes or fewer keeps Kennung at 0, so nothing
                            ' is decoded.
                            If MyReturn > 6 Then
                                Kennung = bBuffer(6)
                            End If
                            ' Visual Basic cases do not fall through, so 70h and 71h select empty
                            ' branches. They decode nothing but are still answered as success with
                            ' the requested count. Record decoding happens only under 72h.
                            Select Case Kennung
                                Case &H70
                                Case &H71
                                Case &H72
                                    'Okay
                                    If DebugMode Then Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "<- " & (bAnzahl - 8).ToString, -2, MyArray)
                                    'Array füllen
                                    Dim zähler As Integer
                                    ' Datenbereich 30000 copies the raw frame from byte 7 on as
                                    ' little-endian words and stores at most Anzahl of them. Bytes
                                    ' 34h and 12h at indices 7 and 8 give word 30 = 1234h.
                                    If gAuftrag.Datenbereich = 30000 Then
                                        zähler = 0
                                        For i = 7 To bAnzahl - 2 Step 2
                                            Dim b1() As Byte = New Byte(1) {}
                                            b1(0) = bBuffer(i)
                                            b1(1) = bBuffer(i + 1)
                                            ' Pairs beyond Anzahl are still read but not stored,
                                            ' so Anzahl caps how many words the host receives.
                                            If zähler < gAuftrag.Anzahl Then MyArray(30 + zähler) = BitConverter.ToInt16(b1, 0)
                                            zähler = zähler + 1
                                        Next
                                    Else
                                        ' Debug dump of the reply from byte 7 on, in hex separated
                                        ' by semicolons. A bar follows the twelfth byte, where the
                                        ' fixed header ends and the first record starts at index
                                        ' 19.
                                        If DebugMode Then
                                            Dim sOUT As String = "<- "
                                            Dim zBytes As Integer
                                            For i = 7 To MyReturn - 1
                                                sOUT = sOUT & Hex(bBuffer(i)) & ";"
                                                zBytes = zBytes + 1
                                                If zBytes = 12 Then
                                                    sOUT = sOUT & " | "
                                                End If
                                            Next
                                            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, sOUT, -2, MyArray)
                                        End If

                                        Dim sTemp As String = ""
                                        Dim myBytes(3) As Byte
                                        Dim Daten_Hour As Int32
                                        Dim Hours As Int16
                                        Dim DIFmin As Byte
                                        Dim DIFh As Byte
                                        Dim DIFY As Byte
                                        Dim DIFd As Byte
                                        Dim Days As Int16
                                        ' A reply of at least 19 bytes carries the 12-byte header
                                        ' at indices 7 to 18. In the M-Bus variable data layout
                                        ' these bytes are the identification number (7 to 10),
                                        ' manufacturer (11 to 12), version, medium, access number
                                        ' and status (13 to 16) and signature (17 to 18). The code
                                        ' keeps them under its own variable names.
                                        If MyReturn >= 19 Then
                                            'Hier Daten
                                            myBytes(0) = bBuffer(10)
                                            myBytes(1) = bBuffer(9)
                                            myBytes(2) = bBuffer(8)
                                            myBytes(3) = bBuffer(7)
                                            Daten_Hour = BitConverter.ToInt32(myBytes, 0)
                                            ' The four identification bytes are joined most
                                            ' significant first as hex digits and read as a
                                            ' decimal number, which turns BCD into its value.
                                            ' Bytes 78h 56h 34h 12h at indices 7 to 10 give the
                                            ' text 12345678, so Daten_Hour = 12345678. A byte
                                            ' holding a digit A to F makes Convert.ToInt32 throw a
                                            ' FormatException, reported as error 10009.
                                            sTemp = Hex(bBuffer(10)) &
                                                Right("00" & Hex(bBuffer(9)), 2) &
                                                Right("00" & Hex(bBuffer(8)), 2) &
                                                Right("00" & Hex(bBuffer(7)), 2)

                                            Daten_Hour = Convert.ToInt32(sTemp)
                                            myBytes = New Byte(1) {}
                                            ' Indices 11 and 12 form one little-endian word.
                                            ' Indices 13 to 16 are single bytes, packed in pairs
                                            ' further down.
                                            myBytes(0) = bBuffer(11)
                                            myBytes(1) = bBuffer(12)
                                            Hours = BitConverter.ToInt16(myBytes, 0)
                                            DIFmin = bBuffer(13)
                                            DIFh = bBuffer(14)
                                            DIFY = bBuffer(15)
                                            DIFd = bBuffer(16)
                                            myBytes(0) = bBuffer(17)
                                            myBytes(1) = bBuffer(18)
                                            Days = BitConverter.ToInt16(myBytes, 0)

                                        End If
                                        ' Records are decoded only when at least 22 bytes arrived.
                                        ' They start at index 19, and BiggieBW indexes the next
                                        ' result word, starting at 30.
                                        If MyReturn >= 22 Then
                                            'Hier beginnt die Datenzeile
                                            Dim Token As Byte = 0
                                            Dim BytesIDs() As Byte
                                            Dim MyData As Byte
                                            Dim MyIndex As Byte = 0
                                            Dim IDs As Integer
                                            Dim StartIndex As Integer = 19
                                            Dim BiggieBW As Integer = 30
                                            Dim MyBoolean As Boolean = False
                                            Dim Zähler2 As Int16 = 0
                                            ' Datenbereich 1 and 2 put the header into words 30 to
                                            ' 35 ahead of the records. Any other value except
                                            ' 30000 writes the record values from word 30 on,
                                            ' without a header.
                                            If gAuftrag.Datenbereich = 1 Or gAuftrag.Datenbereich = 2 Then
                                                MyBoolean = True
                                            End If
                                            If MyBoolean Then
                                                Dim SmallBW1, SmallBW2 As Int16
                                                SmallBW1 = 0 : SmallBW2 = 0
                                                ' Words 30 and 31 receive the low and high halves of
                                                ' the identification value: 12345678 is BC614Eh,
                                                ' giving 614Eh and 00BCh. Words 33 and 34 pack two
                                                ' bytes each with the first byte low, so bytes 15h
                                                ' and 07h give 0715h.
                                                Int32ToInt16(Daten_Hour, SmallBW1, SmallBW2)
                                                MyArray(BiggieBW) = SmallBW1
                                                BiggieBW = BiggieBW + 1
                                                MyArray(BiggieBW) = SmallBW2
                                                BiggieBW = BiggieBW + 1
                                                MyArray(BiggieBW) = Hours
                                                BiggieBW = BiggieBW + 1
                                                MyArray(BiggieBW) = B2I(DIFmin, DIFh)
                                                BiggieBW = BiggieBW + 1
                                                MyArray(BiggieBW) = B2I(DIFY, DIFd)
                                                BiggieBW = BiggieBW + 1
                                                MyArray(BiggieBW) = Days
                                                BiggieBW = BiggieBW + 1
                                            End If

                                            ' A record must start before the last three bytes,
                                            ' which keeps the checksum and stop byte out of header
                                            ' parsing. StartIndex is an Integer, so records may
                                            ' go past index 255.
                                            While StartIndex < MyReturn - 3
                                                'IDs einlesen
                                                Token = Me.bBuffer(StartIndex)
                                                Dim l As Integer
                                                ' The low nibble of the DIF byte is the data field
                                                ' code, which decides how many value bytes follow,
                                                ' as in GetDataLength. Bit 7 says that extension
                                                ' bytes follow.
                                                Dim PWert As Byte = CType(GetBits16(Token, 0, 4), Byte)
                                                l = Me.GetDataLength(PWert)
                                                Dim DIF As Byte = CType(GetBits16(Token, 4, 2), Byte)
                                                Dim mFnc As Byte = CType(GetBits16(Token, 6, 1), Byte)
                                                Dim Sign As Byte = CType(GetBits16(Token, 7, 1), Byte)
                                                ' The extension loop walks DIFE bytes while bit 7 is
                                                ' set and stops after at most 11 of them. MyIndex
                                                ' ends as the offset of the last DIF or DIFE byte
                                                ' from StartIndex.
                                                MyIndex = 0
                                                'In diesem Fall geht die IDs-Zeile immer weiter
                                                While Sign = 1
                                                    MyIndex = CType(MyIndex + 1, Byte)
                                                    Token = Me.bBuffer(StartIndex + MyIndex)
                                                    Sign = CType(GetBits16(Token, 7, 1), Byte)
                                                    If MyIndex > 10 Then
                                                        Sign = 0
                                                    End If
                                                End While
                                                ' With Datenbereich 2 a description word precedes
                                                ' each value. With no extension it is the DIF byte
                                                ' itself, so DIF 04h gives 4. With extensions, the
                                                ' last extension byte is the low byte and the first
                                                ' extension byte is the high byte.
                                                If gAuftrag.Datenbereich = 2 Then
                                                    Dim VifBW As Int16
                                                    If MyIndex = 0 Then
                                                        VifBW = B2I(Token, 0)
                                                    Else
                                                        VifBW = B2I(Token, bBuffer(StartIndex + 1))
                                                    End If
                                                    MyArray(BiggieBW) = VifBW
                                                    BiggieBW = BiggieBW + 1
                                                End If
                                                ' Moves StartIndex one past the last DIF or DIFE
                                                ' byte, onto the VIF.
                                                StartIndex = (StartIndex + MyIndex) + 1
                                                Token = Me.bBuffer(StartIndex)
                                                ' The VIF loop follows bit 7 through VIFE bytes with
                                                ' no upper limit. Afterwards StartIndex rests on the
                                                ' last VIF or VIFE byte. That is why every data case
                                                ' below reads from StartIndex + 1, and why the step
                                                ' after the Select lands on the next record.
                                                MyIndex = 0
                                                'In diesem Fall geht die DIF-Zeile immer weiter
                                                While GetBits16(Token, 7, 1) = 1
                                                    MyIndex = CType(MyIndex + 1, Byte)
                                                    Token = Me.bBuffer(StartIndex + MyIndex)
                                                End While
                                                'VIF
                                                If gAuftrag.Datenbereich = 2 Then
                                                    ' The second description word for Datenbereich 2 is
                                                    ' built the same way from the VIF and its
                                                    ' extensions; VIF 13h alone gives 0013h.
                                                    Dim VifBW As Int16
                                                    If MyIndex = 0 Then
                                                        VifBW = B2I(Token, 0)
                                                    Else
                                                        VifBW = B2I(Token, bBuffer(StartIndex + 1))
                                                    End If
                                                    MyArray(BiggieBW) = VifBW
                                                    BiggieBW = BiggieBW + 1
                                                End If
                                                StartIndex = StartIndex + MyIndex
                                                'Hier sind wir bereits im Datenfeld positioniert und der Wert kommt jetzt

                                                Select Case PWert
                                                    ' Example: record bytes 04h 13h 2Ah 00h 00h 00h at
                                                    ' index 19. The DIF gives code 4 and StartIndex
                                                    ' moves to 20 on the VIF. Case 4 reads indices 21 to
                                                    ' 24 as 42 and writes 002Ah and 0000h, and
                                                    ' StartIndex ends at 25 on the next DIF. Codes 0Fh,
                                                    ' 0, 8 and 0Dh read no value bytes, so only the
                                                    ' single step after the Select moves on.
                                                    Case &HF
                                                    Case &H0
                                                    Case &H1
                                                        ' Code 1 is one byte, stored unsigned from 0 to 255.
                                                        MyArray(BiggieBW) = bBuffer(StartIndex + 1)
                                                        StartIndex = StartIndex + 1
                                                        BiggieBW = BiggieBW + 1
                                                    Case &H2
                                                        Dim word1(1) As Byte
                                                        word1(0) = bBuffer(StartIndex + 1)
                                                        word1(1) = bBuffer(StartIndex + 2)
                                                        Dim intNC As Int16 = BitConverter.ToInt16(word1, 0)
                                                        ' The first data byte is the low byte: data
                                                        ' bytes 34h 12h give 1234h.
                                                        MyArray(BiggieBW) = intNC
                                                        StartIndex = StartIndex + 2
                                                        BiggieBW = BiggieBW + 1
                                                    Case &H3
                                                        ' Code 3 is 24 bits. The fourth array byte stays 0,
                                                        ' so the value is read unsigned and spans two words:
                                                        ' bytes 01h 02h 03h give 030201h, which is written
                                                        ' as 0201h and 0003h.
                                                        Dim word1(3) As Byte
                                                        word1(0) = bBuffer(StartIndex + 1)
                                                        word1(1) = bBuffer(StartIndex + 2)
                                                        word1(2) = bBuffer(StartIndex + 3)
                                                        Dim intNC As Int32 = BitConverter.ToInt32(word1, 0)

                                                        Dim BW1, BW2 As Int16
                                                        BW1 = 0 : BW2 = 0
                                                        Int32ToInt16(intNC, BW1, BW2)
                                                        MyArray(BiggieBW) = BW1
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW2
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 3
                                                    Case &H4
                                                        ' Code 4 is a 32-bit integer, stored as the low word
                                                        ' then the high word. The sign shows only in the
                                                        ' high word.
                                                        Dim word1(3) As Byte
                                                        word1(0) = bBuffer(StartIndex + 1)
                                                        word1(1) = bBuffer(StartIndex + 2)
                                                        word1(2) = bBuffer(StartIndex + 3)
                                                        word1(3) = bBuffer(StartIndex + 4)
                                                        Dim intNC As Int32 = BitConverter.ToInt32(word1, 0)

                                                        Dim BW1, BW2 As Int16
                                                        BW1 = 0 : BW2 = 0
                                                        Int32ToInt16(intNC, BW1, BW2)
                                                        MyArray(BiggieBW) = BW1
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW2
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 4
                                                    Case &H5
                                                        ' Code 5 is a 32-bit real. SingleToInt16 keeps its
                                                        ' raw IEEE bits, so the two words carry the float
                                                        ' bits rather than a rounded value: 1.0 gives 0000h
                                                        ' and 3F80h.
                                                        Dim word1(3) As Byte
                                                        word1(0) = bBuffer(StartIndex + 1)
                                                        word1(1) = bBuffer(StartIndex + 2)
                                                        word1(2) = bBuffer(StartIndex + 3)
                                                        word1(3) = bBuffer(StartIndex + 4)
                                                        Dim vSingle As Single = BitConverter.ToSingle(word1, 0)
                                                        Dim BW1, BW2 As Int16
                                                        BW1 = 0 : BW2 = 0
                                                        SingleToInt16(vSingle, BW1, BW2)
                                                        MyArray(BiggieBW) = BW1
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW2
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 4
                                                    Case &H6
                                                        ' Code 6 is 48 bits. The top two bytes stay 0, so
                                                        ' the value is unsigned and the fourth word is
                                                        ' always 0.
                                                        Dim byte1(7) As Byte
                                                        byte1(0) = bBuffer(StartIndex + 1)
                                                        byte1(1) = bBuffer(StartIndex + 2)
                                                        byte1(2) = bBuffer(StartIndex + 3)
                                                        byte1(3) = bBuffer(StartIndex + 4)
                                                        byte1(4) = bBuffer(StartIndex + 5)
                                                        byte1(5) = bBuffer(StartIndex + 6)
                                                        Dim intNC As Int64 = BitConverter.ToInt64(byte1, 0)

                                                        Dim BW1, BW2, BW3, BW4 As Int16
                                                        BW1 = 0 : BW2 = 0 : BW3 = 0 : BW4 = 0
                                                        'Int64 To Int16
                                                        Int64ToInt16(intNC, BW1, BW2, BW3, BW4)
                                                        MyArray(BiggieBW) = BW1
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW2
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW3
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BW4
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 6

                                                    Case &H7
                                                        ' Code 7 is 64 bits, written from the last data byte
                                                        ' back to the first, two bytes per word. Data bytes
                                                        ' 01h to 08h give the words 0708h, 0506h, 0304h and
                                                        ' 0102h.
                                                        MyArray(BiggieBW) = Me.B2I(bBuffer(StartIndex + 8), bBuffer(StartIndex + 7))
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = Me.B2I(bBuffer(StartIndex + 6), bBuffer(StartIndex + 5))
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = Me.B2I(bBuffer(StartIndex + 4), bBuffer(StartIndex + 3))
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = Me.B2I(bBuffer(StartIndex + 2), bBuffer(StartIndex + 1))
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 8
                                                    Case &H8
                                                    ' Codes 9, 0Ah, 0Bh, 0Ch and 0Eh are BCD with 2, 4,
                                                    ' 6, 8 and 12 digits. Each builds the hex text of
                                                    ' its bytes, last byte first, and parses it as
                                                    ' decimal, so byte 42h gives 42. A nibble A to F, as
                                                    ' in a negative BCD value, makes Convert.ToInt64
                                                    ' throw, which ends the order with error 10009.
                                                    Case &H9
                                                        'Nicht zu 100% sicher bei BCD
                                                        Dim ss As String = Right("00" & Hex(bBuffer(StartIndex + 1)), 2)
                                                        Dim intNC As Int64 = Convert.ToInt64(ss)
                                                        Dim byNewArr(7) As Byte
                                                        byNewArr = BitConverter.GetBytes(intNC)
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 0)
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 1
                                                    Case &HA
                                                        ' Two BCD bytes 34h 12h read as the text 1234 and
                                                        ' give 1234 in one word. Four digits, at most 9999,
                                                        ' always fit.
                                                        Dim ss As String = Hex(bBuffer(StartIndex + 2)) & Right("00" & Hex(bBuffer(StartIndex + 1)), 2)
                                                        Dim intNC As Int64 = Convert.ToInt64(ss)
                                                        Dim byNewArr(7) As Byte
                                                        byNewArr = BitConverter.GetBytes(intNC)
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 0)
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 2
                                                    Case &HB
                                                        ' Six BCD digits can reach 999999, more than one
                                                        ' word holds, so the result fills two words, low
                                                        ' word first. Bytes 56h 34h 12h give 123456 =
                                                        ' 1E240h, written as E240h (-7616 as Int16) and
                                                        ' 0001h.
                                                        Dim ss As String = Right("00" & Hex(bBuffer(StartIndex + 3)), 2) &
                                                            Right("00" & Hex(bBuffer(StartIndex + 2)), 2) & Right("00" & Hex(bBuffer(StartIndex + 1)), 2)
                                                        Dim intNC As Int64 = Convert.ToInt64(ss)
                                                        Dim byNewArr(7) As Byte
                                                        byNewArr = BitConverter.GetBytes(intNC)
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 0)
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 2)
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 3

                                                    Case &HC
                                                        ' Eight BCD digits give at most 99999999, stored in
                                                        ' two words, low word first.
                                                        Dim ss As String = Hex(bBuffer(StartIndex + 4)) & Right("00" & Hex(bBuffer(StartIndex + 3)), 2) & Right("00" & Hex(bBuffer(StartIndex + 2)), 2) & Right("00" & Hex(bBuffer(StartIndex + 1)), 2)
                                                        Dim intNC As Int64 = Convert.ToInt64(ss)
                                                        Dim byNewArr(7) As Byte
                                                        byNewArr = BitConverter.GetBytes(intNC)
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 0)
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 2)
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 4

                                                    Case &HD
                                                        Dim ss As String
                                                    Case &HE
                                                        ' Twelve BCD digits, at most 999999999999, stay
                                                        ' below 2^40, so the fourth of the four words is
                                                        ' always 0.
                                                        Dim ss As String = Right("00" & Hex(bBuffer(StartIndex + 6)), 2) & Right("00" & Hex(bBuffer(StartIndex + 5)), 2)
                                                        ss = ss & Right("00" & Hex(bBuffer(StartIndex + 4)), 2) & Right("00" & Hex(bBuffer(StartIndex + 3)), 2)
                                                        ss = ss & Right("00" & Hex(bBuffer(StartIndex + 2)), 2) & Right("00" & Hex(bBuffer(StartIndex + 1)), 2)
                                                        Dim intNC As Int64 = Convert.ToInt64(ss)
                                                        Dim byNewArr(7) As Byte
                                                        byNewArr = BitConverter.GetBytes(intNC)
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 0)
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 2)
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 4)
                                                        BiggieBW = BiggieBW + 1
                                                        MyArray(BiggieBW) = BitConverter.ToInt16(byNewArr, 6)
                                                        BiggieBW = BiggieBW + 1
                                                        StartIndex = StartIndex + 6
                                                End Select
                                                ' Steps from the last consumed byte to the first
                                                ' byte of the next record. Without this step, the
                                                ' last data byte would be parsed again as a DIF.
                                                StartIndex = StartIndex + 1

                                            End While
                                        End If
                                    End If

                                Case &H73
                                    If MyReturn > 22 Then
                                        Dim ByteXXX(3) As Byte
                                        ByteXXX(0) = bBuffer(7)
                                        ByteXXX(1) = bBuffer(8)
                                        ByteXXX(2) = bBuffer(9)
                                        ByteXXX(3) = bBuffer(10)
                                        Dim DatumUhrzeit As Int32 = BitConverter.ToInt32(ByteXXX, 0)
                                        Dim Code As Byte = bBuffer(11)
                                        Dim CodeWert As Byte = bBuffer(12)
                                        ByteXXX = New Byte(1) {}
                                        ByteXXX(0) = bBuffer(13)
                                        ByteXXX(1) = bBuffer(14)
                                        Dim Signatur As Int16 = BitConverter.ToInt16(ByteXXX, 0)
                                        ByteXXX = New Byte(3) {}
                                        ByteXXX(0) = bBuffer(15)
                                        ByteXXX(1) = bBuffer(16)
                                        ByteXXX(2) = bBuffer(17)
                                        ByteXXX(3) = bBuffer(18)
                                        Dim CMsPorts As Int32 = BitConverter.ToInt32(ByteXXX, 0)
                                        ByteXXX(0) = bBuffer(19)
                                        ByteXXX(1) = bBuffer(20)
                                        ByteXXX(2) = bBuffer(21)
                                        ByteXXX(3) = bBuffer(22)
                                        Dim MsPorts As Int32 = BitConverter.ToInt32(ByteXXX, 0)
                                    End If
                            End Select

                            ' Every reply that Lesen accepted arrives here, whatever its CI byte.
                            ' Word 25 reports the requested count from host word 25, not the
                            ' number of words actually decoded.
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(Me.m_KanalNR, Me.m_AuftragNR, MyArray)
                            Exit Sub
                        End If
                        ' Lesen returned 0, which it does on timeout. The error goes out first,
                        ' and the code after the outer Select then also sends
                        ' DRANETRA_AuftragFertig with count 0.
                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        If MyReturn = 0 Then
                            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "R VDF(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") :No Data (Timeout)", 10000, MyArray)
                        Else
                            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "R VDF(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") : PLC ERROR", 10080, MyArray)
                        End If
                    End If
                    'Auftragstyp 3 = SCHREIBEN
                    If gAuftrag.Auftragstyp = 3 Then
                        If DebugMode Then
                            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "W " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " -> " & sFunctionDesc2, -2, MyArray)
                        End If
                        'Schreiben
                        Dim MyReturn As Integer
                        If MyReturn > 0 Then
                            MyArray(2) = 3
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(Me.m_KanalNR, Me.m_AuftragNR, MyArray)
                            Exit Sub
                        Else
                            MyArray(25) = 0
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                        End If
                    End If
            End Select
            ' Every order that did not exit earlier ends here, with word 25 = 0 telling the host
            ' that no data came back.
            MyArray(25) = 0
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            Me.m_DRANETRA_Status.DRANETRA_AuftragFertig(Me.m_KanalNR, Me.m_AuftragNR, MyArray)
            Ergebnis = ""
        Catch ex As Exception
            ' Any exception during the order is reported as error 10009 with the exception
            ' message, and DRANETRA_AuftragFertig is not called. Examples are a port that will not
            ' open, an index past MyArray or bBuffer, or a BCD digit above 9.
            Ergebnis = ex.Message
            Dim ErrorCode As Int16 = 9
            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, z1.ToString & " " & Ergebnis, CType(10000 + ErrorCode, Int16), MyArray)
            Me.pStatus = False
        End Try
    End Sub
#End Region

#Region "Funkts"

    ''' <summary>
    ''' Splits a 64-bit value into four words, w1 lowest, on a little-endian machine.
    ''' 0001000200030004h gives w1 = 4, w2 = 3, w3 = 2 and w4 = 1.
    ''' </summary>
    Private Sub Int64ToInt16(ByVal s As Int64, ByRef w1 As Int16, ByRef w2 As Int16, ByRef w3 As Int16, ByRef w4 As Int16)
        Try
            Dim byNewArr(7) As Byte
            byNewArr = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(byNewArr, 0)
            w2 = BitConverter.ToInt16(byNewArr, 2)
            w3 = BitConverter.ToInt16(byNewArr, 4)
            w4 = BitConverter.ToInt16(byNewArr, 6)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of Int64ToInt16: w1 becomes the lowest two bytes and w4 the highest, so the words 4,
    ''' 3, 2, 1 give 0001000200030004h.
    ''' </summary>
    Private Function Int16ToInt64(ByRef w1 As Int16, ByRef w2 As Int16, ByRef w3 As Int16, ByRef w4 As Int16) As Int64
        Dim byTempArr1(), byTempArr2(), byTempArr3(), byTempArr4(), byNewArr(7) As Byte
        byTempArr1 = BitConverter.GetBytes(w1)
        byTempArr2 = BitConverter.GetBytes(w2)
        byTempArr3 = BitConverter.GetBytes(w3)
        byTempArr4 = BitConverter.GetBytes(w4)
        byTempArr1.CopyTo(byNewArr, 0)
        byTempArr2.CopyTo(byNewArr, 2)
        byTempArr3.CopyTo(byNewArr, 4)
        byTempArr4.CopyTo(byNewArr, 6)
        Return BitConverter.ToInt64(byNewArr, 0)
    End Function
    ''' <summary>
    ''' Splits a 32-bit value into its low word w1 and high word w2: 00012345h gives 2345h and
    ''' 0001h. A half with its top bit set comes out as a negative Int16.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim byNewArr(3) As Byte
            byNewArr = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(byNewArr, 0)
            w2 = BitConverter.ToInt16(byNewArr, 2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the IEEE single bits into two words, low half first, without any rounding. 1.0 is
    ''' 3F800000h and gives 0 and 3F80h.
    ''' </summary>
    Private Sub SingleToInt16(ByVal s As Single, ByRef w1 As Int16, ByRef w2 As Int16)
        Dim byNewArr(3) As Byte
        byNewArr = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(byNewArr, 0)
        w2 = BitConverter.ToInt16(byNewArr, 2)
    End Sub
    ''' <summary>
    ''' Joins two bytes with Byte1 low and Byte2 high, so B2I(34h, 12h) is 1234h. A high byte of 80h
    ''' or more gives a negative Int16.
    ''' </summary>
    Private Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim h(2) As Byte
        h(0) = Byte1
        h(1) = Byte2
        B2I = BitConverter.ToInt16(h, 0)
    End Function
    ''' <summary>
    ''' Joins four bytes, Byte1 lowest, into a signed 32-bit value: 78h 56h 34h 12h give 12345678h.
    ''' </summary>
    Private Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Int32
        Dim h(4) As Byte
        h(0) = Byte1
        h(1) = Byte2
        h(2) = Byte3
        h(3) = Byte4

        B2L = BitConverter.ToInt32(h, 0)
    End Function

    ''' <summary>
    ''' Packs a decimal number into BCD nibbles, lowest digit in the lowest nibble, so 123 gives
    ''' 123h = 291. Values outside 0 to 999 throw, so three digits always fit in 12 bits; 0 returns
    ''' 0.
    ''' </summary>
    Private Function IntToBCD(ByVal j As Integer) As Int16
        If ((j > 999) Or (j < 0)) Then
            Throw New ArgumentOutOfRangeException("j")
        End If

        Dim bcd As Int16 = 0
        Dim shift As Int16 = 0

        Do While (j > 0)
            bcd = CType(bcd + ((j Mod 10) << shift), Int16)
            shift = CType(shift + 4, Int16)
            j = j \ 10
        Loop
        Return bcd
    End Function 'int2bcd

    ''' <summary>
    ''' Reverses IntToBCD by reading one nibble per decimal digit, so 123h gives 123. The loop stops
    ''' at 0, so a negative input returns 0. A nibble above 9 is taken at face value: 1Ah gives 20.
    ''' </summary>
    Private Function BCDToInt(ByVal j As Int16) As Integer
        Dim i As Integer = 1
        Dim bin As Integer = 0

        Do While (j > 0)
            bin += (j And &HF) * i
            j = CType(j >> 4, Int16)
            i *= 10
        Loop
        Return bin
    End Function 'bcd2int
    ''' <summary>
    ''' Gives the same result as GetDataLength below for every code.
    ''' </summary>
    Private Function GetDataTyp(ByVal Dif As Byte) As Integer


        Select Case Dif
            Case 0 : GetDataTyp = 0
            Case 1 : GetDataTyp = 1
            Case 2 : GetDataTyp = 2
            Case 3 : GetDataTyp = 3
            Case 4 : GetDataTyp = 4
            Case 5 : GetDataTyp = 4
            Case 6 : GetDataTyp = 6
            Case 7 : GetDataTyp = 8
            Case 8
            Case 9 : GetDataTyp = 1
            Case 10 : GetDataTyp = 2
            Case 11 : GetDataTyp = 3
            Case 12 : GetDataTyp = 4
            Case 13 : GetDataTyp = -1
            Case 14 : GetDataTyp = 6
            Case 15 : GetDataTyp = -2

        End Select

    End Function
    ''' <summary>
    ''' Maps the data field code from the low nibble of a DIF to a byte count. Integer codes 1 to 4
    ''' and 6 give 1, 2, 3, 4 and 6; code 5, a 32-bit real, gives 4; code 7 gives 8; BCD codes 9 to
    ''' 0Ch and 0Eh give 1, 2, 3, 4 and 6. Code 0Dh gives -1 and 0Fh gives -2. Codes 0, 8 and
    ''' anything above 15 give 0, code 8 because its branch assigns nothing.
    ''' </summary>
    Private Function GetDataLength(ByVal Dif As Byte) As Integer


        Select Case Dif
            Case 0 : GetDataLength = 0
            Case 1 : GetDataLength = 1
            Case 2 : GetDataLength = 2
            Case 3 : GetDataLength = 3
            Case 4 : GetDataLength = 4
            Case 5 : GetDataLength = 4
            Case 6 : GetDataLength = 6
            Case 7 : GetDataLength = 8
            Case 8
            Case 9 : GetDataLength = 1
            Case 10 : GetDataLength = 2
            Case 11 : GetDataLength = 3
            Case 12 : GetDataLength = 4
            Case 13 : GetDataLength = -1
            Case 14 : GetDataLength = 6
            Case 15 : GetDataLength = -2

        End Select

    End Function
    ''' <summary>
    ''' The single byte E5h that a station sends as acknowledgment; Lesen waits for it after the
    ''' first short frame.
    ''' </summary>
    Private Function Bestätigung() As Byte
        Bestätigung = &HE5
    End Function

    ''' <summary>
    ''' Tests one bit of iValue, and an offset above 15 returns False. Any exception shows a modal
    ''' message box, which blocks the calling thread until it is closed, and then returns False.
    ''' </summary>
    Function IsBit16(ByRef iValue As Int16, ByRef BitOffset As Byte) As Boolean
        'Prüft ob das Bit X gesetzt ist
        'Wert der Funktion = False <= Bit ist nicht gesetzt
        '                     True <= Bit ist gesetzt
        Try
            'Ungültiger Wert wird abgefangen
            If BitOffset > 15 Then IsBit16 = False : Exit Function
            ' 2 ^ BitOffset is a Double, which And converts to an integer mask, so offset 4 tests
            ' 10h.
            If iValue And (2 ^ BitOffset) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Fehler in IsBit16: Wert: " & iValue.ToString & " Offset: " & BitOffset.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Extracts BitCount bits starting at BitOffset as a number, with bit BitOffset becoming bit 0.
    ''' For the DIF byte 84h, offset 0 with count 4 gives 4, and offset 7 with count 1 gives 1. A
    ''' count of 0 gives 0, and bits past 15 count as clear because IsBit16 rejects them.
    ''' </summary>
    Function GetBits16(ByVal iValue As Int16, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Int16
        'Gibt Bit-Nummer BitOffset bis BitOffset + (BitCount-1) zum Integer-Wert auf Position "BitOffset"
        'In:    iValue: Integer-Wert dessen Bits abgefragt werden sollen
        '       BitOffset: Startposition des Bitbereichs (0-15)
        '       BitCount: Bitanzahl des Bitbereichs (1-16)
        'Out:   GetBits16: Wert der extrahierten Bits"

        Dim byTokenArr() As Byte, I As Integer
        Try
            For BitNr As Byte = 1 To BitCount
                Dim by As Byte = CByte(BitNr + BitOffset - 1)
                If (IsBit16(iValue, by)) Then
                    I = I + CType(2 ^ (BitNr - 1), Integer)
                End If
            Next
            Try
                byTokenArr = BitConverter.GetBytes(I)
                GetBits16 = BitConverter.ToInt16(byTokenArr, 0)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            GetBits16 = 0
        End Try

    End Function
    ''' <summary>
    ''' Adds Anzahl bytes from Offset and keeps the sum modulo 256, which is the M-Bus frame
    ''' checksum: bytes 40h and 05h give 45h.
    ''' </summary>
    Private Function ChkSum(ByVal b() As Byte, ByVal Offset As Integer, ByVal Anzahl As Integer) As Byte
        Dim s As Long
        For i = Offset To Offset + Anzahl - 1
            s += b(i)
        Next
        ChkSum = CType(s Mod 256, Byte)
    End Function
    ''' <summary>
    ''' Builds the five-byte M-Bus short frame: 10h, C field, address, checksum of C field and
    ''' address, 16h. Station 5 with C field 40h gives 10h 40h 05h 45h 16h. A station outside 0 to
    ''' 255 makes the Byte conversion throw.
    ''' </summary>
    Private Function KurzRahmen(ByVal Station As Integer, ByVal Cfeld As Byte) As Byte()
        Dim byTemp(4) As Byte

        byTemp(0) = 16
        byTemp(1) = Cfeld
        byTemp(2) = CType(Station, Byte)
        byTemp(3) = ChkSum(byTemp, 1, 2)
        byTemp(4) = 22
        Return byTemp
    End Function
    ''' <summary>
    ''' Runs one read exchange and returns the byte count of the reply frame in bBuffer, or 0 on
    ''' timeout. It first sends a short frame with C field 40h, the M-Bus SND_NKE, and waits for the
    ''' E5h acknowledgment. It then sends C field 7Bh, a REQ_UD2, and waits for a long frame. A
    ''' reply counts as complete by its length and stop byte alone.
    ''' </summary>
    Private Function Lesen(ByRef gauftrag As Auftrag_Structure) As Integer
        'Hier wird das Datenfeld initialisiert
        Me.LeereBuffer()
        ' Clearing the buffer before sending means only bytes that arrive after this frame are
        ' examined.
        Dim byTemp() As Byte = Me.KurzRahmen(gauftrag.Station, &H40)
        Me.SerialPort.Write(byTemp, 0, byTemp.Length)
        Dim MadeFirstContact As Integer = 0
        ' The timeout counts changes of the wall-clock second, not elapsed milliseconds. If the
        ' wait starts at second 10, the count reaches 4 at second 14 and the wait gives up, so the
        ' limit lies between three and four seconds.
        Dim LastActionSecond As Integer = Second(Now)
        Dim Counter As Integer = 0
Step1:
        Call Sleep(1)
        If LastActionSecond = Second(Now) Then
            'Do nothing
        Else
            LastActionSecond = Second(Now)
            Counter = Counter + 1
            If Counter > 3 Then
                Return 0
            End If
        End If
        Me.GetBuffer()
        ' Contact needs E5h as the very first byte received. Because later bytes are only
        ' appended, any other first byte keeps the wait running until its timeout.
        If Me.bAnzahl > 0 Then
            'Erstmal schauen ob irgendwas kam!
            If Me.bBuffer(0) = Bestätigung() Then
                MadeFirstContact = 1
            End If
        End If
        If MadeFirstContact = 0 Then
            GoTo Step1
        End If
        ' Clearing after the acknowledgment puts the start of the long frame at index 0, which the
        ' length test and all the decoding offsets rely on.
        Me.LeereBuffer()
        'Variable ist OK, jetzt Daten abholen
        Dim varSize As Byte
        Dim irequest As Int16
        irequest = gauftrag.Datenbereich
        ' Sends C field 7Bh to the same station to ask for its data; the timeout count then
        ' restarts for the second wait.
        byTemp = Me.KurzRahmen(gauftrag.Station, &H7B)
        Me.SerialPort.Write(byTemp, 0, byTemp.Length)

        LastActionSecond = Second(Now)
        Counter = 0
        'WaitForAnswer
Step2:
        Call Sleep(1)
        If LastActionSecond = Second(Now) Then
            'Do nothing
        Else
            LastActionSecond = Second(Now)
            Counter = Counter + 1
            If Counter > 3 Then
                Return 0
            End If
        End If
        GetBuffer()
        If bAnzahl > 0 Then
            'Erstmal schauen ob irgendwas kam!
            If bAnzahl > 1 Then
                ' Byte 1 of a long frame is the length L, and the whole frame is L + 6 bytes:
                ' start, two length bytes, start, L bytes, checksum and stop. With L = 31 the
                ' frame is complete at 37 bytes, and its last byte must be 16h. If more than L + 6
                ' bytes arrive, the equality never holds and the read times out.
                varSize = bBuffer(1)
                If bAnzahl = varSize + 6 Then
                    If bBuffer(bAnzahl - 1) = 22 Then
                        Return bAnzahl
                    End If
                End If
            End If
        End If
        If MadeFirstContact = 1 Then
            GoTo Step2
        End If
        Return 0
    End Function
    ''' <summary>
    ''' XOR of the character codes of the whole string, returned as two hex digits: AB gives 41h xor
    ''' 42h = 03h, so 03. Strings shorter than two characters give 00.
    ''' </summary>
    Function CheckSum(ByVal Instring As String) As String
        Dim byTemp As Byte

        'Checksum berechnen
        'Mit 00 als fuehrende Stelle auffuellen
        If Instring.Length < 2 Then
            CheckSum = "00"
            Exit Function
        End If

        byTemp = CType(Asc(Mid(Instring, 1, 1)), Byte)
        For i = 2 To Instring.Length
            Dim byTemp2 As Byte
            byTemp2 = CType(Asc(Mid(Instring, i, 1)), Byte)
            byTemp = byTemp Xor byTemp2
        Next
        CheckSum = Right("00" & Hex(byTemp), 2)
    End Function

    ''' <summary>
    ''' Appends whatever the port has buffered to bBuffer at bAnzahl without blocking; with the port
    ''' closed or nothing waiting it does nothing. Bytes beyond the 1025-byte buffer are dropped,
    ''' and bAnzahl grows by every byte read but is then capped at 1025.
    ''' </summary>
    Private Sub GetBuffer()
        If Not (Me.SerialPort.IsOpen) Then
            Exit Sub
        End If
        Dim myCount As Integer = Me.SerialPort.BytesToRead
        If myCount = 0 Then
            Exit Sub
        End If
        Dim Tempbuffer(myCount - 1) As Byte
        If myCount = 0 Then
            Exit Sub
        End If
        Dim CountBytes As Integer
        Dim zx As Integer
        SyncLock (Tempbuffer)
            CountBytes = Me.SerialPort.Read(Tempbuffer, 0, myCount)
            If CountBytes > 0 Then
                For zx = 0 To Tempbuffer.Length - 1 Step 1
                    Dim lTempByte As Byte
                    Try
                        If bAnzahl + zx < bBuffer.Length Then
                            lTempByte = Tempbuffer(zx)
                            bBuffer(bAnzahl + zx) = lTempByte
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
                bAnzahl = bAnzahl + Tempbuffer.Length
                'Länge limitieren
                If bAnzahl > bBuffer.Length Then bAnzahl = bBuffer.Length
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Renders the received bytes for a debug line: bytes below 32 appear as their number in
    ''' brackets, and others appear as characters. The text is prefixed with GR/PV, the received
    ''' count and the expected count, so bytes 10h 41h for order 1/2 expecting 5 give 1/2 &lt;- 2:5
    ''' [16]A.
    ''' </summary>
    Private Function DebugBuffer(ByVal erwartet As Integer) As String
        Dim sTemp As String = ""

        For i = 0 To bAnzahl - 1
            If bBuffer(i) < 32 Then
                sTemp = sTemp & "[" & bBuffer(i).ToString & "]"
            Else
                sTemp = sTemp & Chr(bBuffer(i))
            End If
        Next
        DebugBuffer = gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " <- " & bAnzahl.ToString &
            ":" & erwartet.ToString & " " & sTemp
    End Function
    ''' <summary>
    ''' Raised on a thread of the serial port rather than on the order thread. In debug mode the
    ''' error type is reported with code 0, and the 50 ms sleep holds that event thread.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(sender As Object, e As SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        If DebugMode Then
            Me.m_DRANETRA_Status.DRANETRA_Fehler(Me.m_KanalNR, "Serial Port Error " & e.EventType.ToString, 0, MyArray)
        End If
        Sleep(50)
    End Sub

    ''' <summary>
    ''' Parses hex text through the &amp;H conversion and keeps the low two bytes, so 1234 gives
    ''' 1234h = 4660. Text that is not hex throws.
    ''' </summary>
    Function Hex2Int16(ByVal t As String) As Int16
        Dim byNewArr(3) As Byte
        byNewArr = CType(BitConverter.GetBytes(CType("&H" & t, Int32)), Byte())
        Dim byTempArr(2) As Byte
        byTempArr(0) = byNewArr(0)
        byTempArr(1) = byNewArr(1)
        Dim a As Int16 = BitConverter.ToInt16(byTempArr, 0)
        Return a
    End Function
    ''' <summary>
    ''' Blocks the calling thread; Lesen polls through it in steps of 1 ms.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' Processes pending Windows Forms messages on the calling thread.
    ''' </summary>
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Zeroes the first 1024 bytes of bBuffer and resets bAnzahl, so GetBuffer starts filling at
    ''' index 0 again.
    ''' </summary>
    Public Sub LeereBuffer()
        Try
            Array.Clear(bBuffer, 0, 1024)
            Me.bAnzahl = 0
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub
#End Region

    'Structures
    Structure Auftrag_Structure
        ''' <summary>
        ''' GR, PV, VarTyp, Station, Datenbereich, Offset and Anzahl come from host words 13, 14,
        ''' 15, 22, 23, 24 and 25; Auftragstyp comes from word 1 and Wert from word 30.
        ''' </summary>
        Dim GR As Int16
        Dim PV As Int16
        Dim Offset As Int16
        Dim Anzahl As Int16
        Dim VarTyp As Int16
        Dim AuffrischModus As Int16
        Dim Datenbereich As Int16
        Dim Station As Int16
        Dim VarZeit As Int16
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim SendeString As String
        Dim Auftragstyp As Int16
        Dim Inhalt As String
        Dim Wert As Int32
    End Structure
    ''' <summary>
    ''' Entry type of FehlerStation. Status is the field that a status order reads and writes.
    ''' </summary>
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure
End Class
