' Drives one serial COM port as a channel for a host that talks through the Schnittstellen
' interfaces. DRANETRA_INIT opens and configures the port from a Short parameter array,
' DRANETRA_Auftrag takes each job and runs it through GoForGold, and DRANETRA_Beenden closes the
' port. HoleDaten pulls received bytes into ByteBuffer; it is called both from the DataReceived
' handler and at the start of each job that GoForGold runs, and it packs two bytes per Short word
' with the first byte high. GoForGold picks a job by job type 2 (read) or 3 (write) and by the
' lower-cased global name, takes its data from MyArray(30) on and answers through
' DRANETRA_AuftragFertig. A read job with AuffrischModus 2 arms an EventItem, after which changes
' are pushed unasked through DRANETRA_Ereignis.
Option Strict Off
Option Explicit On

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

#Region "deklarations"
    ''' <summary>
    ''' Filled by DRANETRA_Auftrag from fixed slots of iVKKDat for each job.
    ''' </summary>
    Public Structure Auftrag_Structure
        ''' <summary>
        ''' DRANETRA_Auftrag fills these from iVKKDat: GR 13, PV 14, VarTyp 15, Station 22,
        ''' Datenbereich 23, Offset 24, Anzahl 25, AuffrischModus 26, Intervall 27 and Auftragstyp
        ''' 1, trimming only ServerName. GoForGold reads Auftragstyp, GlobalName, Anzahl,
        ''' AuffrischModus and Datenbereich, and echoes GR, PV and Anzahl into every result.
        ''' </summary>
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Intervall As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure
    ''' <summary>
    ''' Holds one push subscription, armed by a type-2 job with AuffrischModus 2. Aktiv = 1 means
    ''' armed, and GR, PV and Anzahl come from that job and head each event array. Wert is either
    ''' the last status sent, since status events fire only on change, or, for EventReceiveLength,
    ''' the bytes counted since the buffer was last emptied.
    ''' </summary>
    Public Structure EventItem
        Public Aktiv As Short
        Public GR As Short
        Public PV As Short
        Public Anzahl As Short
        Public Time1 As Single
        Public Buffer As String
        Public Wert As Integer
    End Structure


#End Region

#Region "iDRANETRA_Type"

    ''' <summary>
    ''' INIT, Auftrag, GoForGold, HoleDaten and the port handlers all report through this callback.
    ''' It must be assigned before DRANETRA_INIT, because both INIT's first report and its Catch
    ''' call it.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status    ' Schnittstelle für Statusänderung - Fehlermeldung - Anzeige
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Job image of 301 words (indices 0 to 300). DRANETRA_Auftrag copies each job into it, write
    ''' jobs read their data from index 30 on, and results are written from 30 on with 13, 14 and 25
    ''' echoed. The same array accompanies every callback.
    ''' </summary>
    Private MyArray() As Short = New Short(300) {}


    Private m_AuftragNR As Short


    Const Version As String = "RS232 Universal V1.3.9 " ' Wird im NET als Version transportiert....   

    Private m_KanalNR As Short    ' eigene Kanalnummer

    ' Im NET wird die Version als STRING transportiert
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    Private DLE As String = Chr(16)
    Private STX As String = Chr(2)
    Private ETX As String = Chr(3)
    Private NAK As String = Chr(21)
    Private SollAnzahl As Integer
    Private STACKBUFFER As String
    Private Const SocketTyp As Integer = 0
    Private Verbindungshandle As Integer

    ''' <summary>
    ''' Opens and configures the port from iVKKInit: slot 1 is the COM number, 5 a baud code, 6
    ''' frame bits, 7 line and handshake bits, and bit 0 of 19 debug mode. Slot 9 returns the
    ''' result: 0 on success, 1000 for a bad port number, 10012 for an unknown baud code and 1007
    ''' when any step throws.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Dim Baudrate As String

        Try
            ' Konfiguration des DRANETRA
            m_KanalNR = KanalNR
            ' DebugMode is only switched on here; DRANETRA_Auftrag sets or clears it again for
            ' each job from bit 0 of iVKKDat(29).
            If (iVKKInit(19) And 1) <> 0 Then DebugMode = True
            iVKKInit(9) = 0

            ' Both job guards start cleared, so the first DRANETRA_Auftrag after INIT is accepted.
            IsRunning = False
            BinNochDran = False

            If DebugMode Then
            End If

            ' Statusmeldungen an Menschen senden
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "... Initialize the ComPort", 0, MyArray)

            ' *Kanalnummer (iVKKInit[1]) validieren

            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                ' A port number outside 1 to 99 returns before the port is touched, so an already
                ' open port keeps its settings.
                iVKKInit(9) = 1000
                Exit Sub
            End If

            ' SerialPort does not allow PortName to change while the port is open, so it is closed
            ' first; 3 in slot 1 gives COM3.
            If SerialPort.IsOpen Then SerialPort.Close()
            SerialPort.PortName = "COM" + iVKKInit(1).ToString + ":"   ' weiverewendet im manchen Readline bei WINCE

            SerialPort.PortName = "COM" + iVKKInit(1).ToString    ' Zielport
            If SerialPort.IsOpen Then SerialPort.Close()
            Threading.Thread.Sleep(500)

            ' Each accepted code is the baud rate divided by ten, e.g. 960 gives 9600 and 11520
            ' gives 115200. Any other code sets slots 0 and 9 and returns with the port closed.
            Select Case iVKKInit(5)
                ' V.24 Parameter
                ' *Baudrate; Parity; *Data_Bits; Stop_Bits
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
            ' Slot 6 bits: 4 turns parity on, and with it 8 picks odd over even; 1 selects 7 data
            ' bits and 2 selects two stop bits. Example: 13 (8+4+1) gives odd parity, 7 data bits
            ' and one stop bit.
            If (iVKKInit(6) And 4) <> 0 Then
                If (iVKKInit(6) And 8) <> 0 Then
                    SerialPort.Parity = IO.Ports.Parity.Odd
                Else
                    SerialPort.Parity = IO.Ports.Parity.Even
                End If
            Else
                SerialPort.Parity = IO.Ports.Parity.None
            End If
            If (iVKKInit(6) And 1) <> 0 Then   ' 7 bit
                SerialPort.DataBits = 7
            Else               ' 8 bit
                SerialPort.DataBits = 8
            End If
            If (iVKKInit(6) And 2) <> 0 Then  ' 2 stopbit
                SerialPort.StopBits = IO.Ports.StopBits.Two
            Else               ' 1 stopbit
                SerialPort.StopBits = IO.Ports.StopBits.One
            End If

            ' Handshaking
            SerialPort.DtrEnable = True
            SerialPort.RtsEnable = False

            Try
                ' Bit 1 of slot 7 raises RTS and bit 2 raises DTR; an exception from setting
                ' either line is swallowed so configuration goes on.
                If (iVKKInit(7) And &H1) <> 0 Then
                    SerialPort.RtsEnable = True
                Else
                    SerialPort.RtsEnable = False
                End If
                If (iVKKInit(7) And &H2) <> 0 Then
                    SerialPort.DtrEnable = True
                Else
                    SerialPort.DtrEnable = False
                End If
            Catch ex As Exception
                ' local Fifo protocol not implemented ??
            End Try
            ' Bits 4 and 8 of slot 7 pick the handshake: neither gives None, 4 alone
            ' RequestToSend, 8 alone RequestToSendXOnXOff and both XOnXOff.
            SerialPort.Handshake = IO.Ports.Handshake.None
            Try
                ' CTS, xon/xoff
                If (iVKKInit(7) And &H4) = 0 AndAlso (iVKKInit(7) And 8) = 0 Then
                    SerialPort.Handshake = IO.Ports.Handshake.None
                End If
                If (iVKKInit(7) And &H4) > 0 AndAlso (iVKKInit(7) And 8) = 0 Then
                    SerialPort.Handshake = IO.Ports.Handshake.RequestToSend
                End If
                If (iVKKInit(7) And &H4) = 0 AndAlso (iVKKInit(7) And 8) > 0 Then
                    SerialPort.Handshake = IO.Ports.Handshake.RequestToSendXOnXOff
                End If
                If (iVKKInit(7) And &H4) > 0 AndAlso (iVKKInit(7) And 8) > 0 Then
                    SerialPort.Handshake = IO.Ports.Handshake.XOnXOff
                End If
            Catch ex As Exception
                ' CTS, xon/xoff not implemented ??
            End Try
            SerialPort.WriteBufferSize = 640
            SerialPort.ReadBufferSize = 640

            ' With DiscardNull False, zero bytes stay in the received data, so binary replies keep
            ' their length.
            SerialPort.DiscardNull = False

            ' The settings above take effect here; Open throws for a missing or busy port, and the
            ' outer Catch turns that into 1007.
            SerialPort.Open()
            If SerialPort.IsOpen = False Then iVKKInit(9) = 1007

            Fehlertoleranz = iVKKInit(4) + 1

            ' Success is reported as 0, followed by a summary of the settings the port actually
            ' holds.
            iVKKInit(9) = 0
            Baudrate = SerialPort.BaudRate.ToString + ","
            Baudrate += SerialPort.DataBits.ToString + ","
            Baudrate += SerialPort.Parity.ToString + ","
            Baudrate += SerialPort.StopBits.ToString + ","
            ' Reading RtsEnable throws while Handshake is RequestToSend or RequestToSendXOnXOff,
            ' which is why this part has its own Catch with a fallback text.
            Try
                Baudrate += " RTS=" + SerialPort.RtsEnable.ToString + ","
            Catch ex As Exception
                Baudrate += " RTS overwritten from Handshake ,"
            End Try
            Try
                Baudrate += " DTR=" + SerialPort.DtrEnable.ToString + ","
            Catch ex As Exception
            End Try
            Try
                Baudrate += " Handshake=" + SerialPort.Handshake.ToString + ","
            Catch ex As Exception
            End Try
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init done with " + Baudrate, 0, MyArray)


        Catch ex As Exception
            ' Any failure leaves 1007 in slot 9 and sends the full exception text to the host.
            iVKKInit(9) = 1007
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error DRANETRA_INIT " + ex.ToString, 0, MyArray)
        End Try

    End Sub

    Private RefNR As Short
    Private DebugMode As Boolean

    Private SPB As Short    ' Speicherplatzbedarf in Words
    Private Fehlertoleranz As Short
    Private Baudrate As String

    ''' <summary>
    ''' Stores one job and runs it at once: the fixed iVKKDat slots go into gAuftrag and the whole
    ''' array into MyArray. GoForGold then does the work and answers through DRANETRA_AuftragFertig.
    ''' Bit 0 of iVKKDat(29) switches debug reports on or off for this job.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' A call that arrives while the previous one is still inside this method is dropped
        ' without any answer to the host.
        If BinNochDran Then Exit Sub
        BinNochDran = True  ' WICHTIG

        ' Paßt der Auftrag für eine solche Variante ?
        If (iVKKDat(29) And 1) <> 0 Then DebugMode = True Else DebugMode = False
        Try
            ' parameter update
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
            ' DRANETRA Auftraege konvertieren

            For i As Short = 0 To UBound(iVKKDat)
                ' Copying the full array matters for write jobs, whose data words at iVKKDat(30)
                ' and above are read back from MyArray by GoForGold.
                MyArray(i) = iVKKDat(i)
            Next i
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "auftrag.." & sGlobalName, 0, MyArray)
            End If
            ' GoForGold runs synchronously, so TT0 marks the tick after the job has finished.
            GoForGold()
            TT0 = Environment.TickCount
        Catch ex As Exception

        End Try
        ' The guard is released on every path, because any exception above is caught and ignored.
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Closes the port, drops the SerialPort instance and waits 200 ms; exceptions here are
    ''' ignored.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

        Try
            SerialPort.Close()
            SerialPort = Nothing
            Threading.Thread.Sleep(200)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs the current gAuftrag. It first drains the port through HoleDaten, then dispatches on
    ''' Auftragstyp (2 reads, 3 writes) and the lower-cased GlobalName, fills MyArray and answers
    ''' with DRANETRA_AuftragFertig. A combination not listed below ends without an answer. An
    ''' exception raised before the answer gives an error report coded 10000 + f instead.
    ''' </summary>
    Public Sub GoForGold()
        Static x As Integer

        ' Call counter that wraps back to 0 above 32000.
        x = x + 1
        If x > 32000 Then x = 0

        Timer1.Enabled = 0
        TT1 = Environment.TickCount

        ' IsRunning allows one job at a time; a job arriving while another runs returns at once
        ' with no answer.
        If IsRunning Then
            Exit Sub
        Else
            IsRunning = True
            Dim b2(10240) As Byte
            Dim AnzahlEchterDaten As Integer = 1
            ' f marks how far the receive copy got: 42 before the loop, 44 for a byte pair and 45
            ' for a padded last byte. In the Catch it becomes 10000 + f, e.g. 10044; outside that
            ' copy it stays 0, giving 10000.
            Dim f As Short
            Try

                ' Hole alle daten, egal ob ich gerade einen Ordentlichen Auftrag habe
                HoleDaten()

                ' HoleDaten has just moved pending port bytes into ByteBuffer, so the receive
                ' branches see current data. This progress report is sent for every job, whether
                ' debug mode is on or not.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ".. " & gAuftrag.GR.ToString & "/" + gAuftrag.PV.ToString + " " + gAuftrag.GlobalName, 0, MyArray)

                Dim b As Integer
                Dim e As Integer
                Dim c As Integer

                Dim DasSollteSein() As Byte
                Dim byt1, byt2 As Byte
                Dim b3() As Byte

                Dim y As Integer
                Dim g As Short
                ' Every branch below copies Anzahl, GR and PV back into MyArray slots 25, 13 and
                ' 14 before answering.
                Select Case gAuftrag.Auftragstyp
                    'Global name is key
                    ' read
                    Case 2
                        Select Case gAuftrag.GlobalName.ToLower
                            Case "signal_rts"
                                ' The line state comes back as 1 or 0 in MyArray(30). With an RTS
                                ' handshake active, reading RtsEnable throws and the job ends in
                                ' the Catch.
                                If SerialPort.RtsEnable Then MyArray(30) = 1 Else MyArray(30) = 0
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            Case "signal_dtr"
                                If SerialPort.DtrEnable Then MyArray(30) = 1 Else MyArray(30) = 0
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            Case "receive"
                                ' AuffrischModus 2 arms EventReceive. After that, HoleDaten pushes
                                ' the buffer contents to GR/PV on each arrival, and LeereBuffer
                                ' pushes zeros when the buffer is emptied.
                                If gAuftrag.AuffrischModus = 2 Then
                                    EventReceive.GR = gAuftrag.GR
                                    EventReceive.PV = gAuftrag.PV
                                    EventReceive.Anzahl = gAuftrag.Anzahl
                                    EventReceive.Buffer = ""
                                    EventReceive.Aktiv = 1
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                ' Bytes are packed two per word, first byte high, from MyArray(30)
                                ' on. Reading does not empty the buffer; only a type-3 receive or
                                ' receivelength job clears it.
                                If ByteBufferlength > 0 Then
                                    e = ByteBufferlength / 2
                                    ' This clip changes the shared length itself, so bytes beyond
                                    ' Anzahl*2 are gone for later jobs too; e.g. 25 buffered bytes
                                    ' with Anzahl 10 leave 20.
                                    If ByteBufferlength > gAuftrag.Anzahl * 2 Then ByteBufferlength = gAuftrag.Anzahl * 2
                                    If ByteBufferlength Mod 2 <> 0 Then
                                        e = e + 1
                                    End If
                                    ' Copy Array
                                    If ByteBufferlength = 1 Then
                                        ' A lone byte becomes the high byte with a space (32) as
                                        ' the low byte, e.g. 65 gives 65*256+32 = 16672.
                                        g = B2I(ByteBuffer(0), Asc(" "))
                                        MyArray(30) = g
                                    Else
                                        f = 42
                                        c = ByteBufferlength
                                        ' At most 512 bytes are copied, which is 256 words in
                                        ' MyArray(30) to MyArray(285).
                                        If c > 512 Then c = 512
                                        For y = 0 To c - 1 Step 2
                                            ' Example with 5 bytes: y = 0 and y = 2 pack pairs
                                            ' into MyArray(30) and MyArray(31). At y = 4 there is
                                            ' no partner byte, so byte 4 is padded with a space
                                            ' into MyArray(32).
                                            If y < ByteBufferlength - 1 Then
                                                f = 44
                                                g = B2I(ByteBuffer(y), ByteBuffer(y + 1))
                                                MyArray(30 + y / 2) = g
                                            Else
                                                f = 45
                                                MyArray(30 + y \ 2) = B2I(ByteBuffer(y), Asc(" "))
                                            End If
                                        Next y
                                        ' Array len ( 30 + (c/2) -1 )
                                    End If

                                End If
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            Case "status"
                                ' Arming sets Wert to 0, so the next send or status write that
                                ' leaves a nonzero status fires an event.
                                If gAuftrag.AuffrischModus = 2 Then
                                    EventStatus.GR = gAuftrag.GR
                                    EventStatus.PV = gAuftrag.PV
                                    EventStatus.Anzahl = gAuftrag.Anzahl
                                    EventStatus.Wert = 0
                                    EventStatus.Aktiv = 1
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                ' m_Status holds the last value written by a type-3 status job,
                                ' with bit 0 set by each send.
                                MyArray(30) = m_Status
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub
                            Case "receivelength"
                                If gAuftrag.AuffrischModus = 2 Then
                                    EventReceiveLength.GR = gAuftrag.GR
                                    EventReceiveLength.PV = gAuftrag.PV
                                    EventReceiveLength.Anzahl = gAuftrag.Anzahl
                                    EventReceiveLength.Aktiv = 1
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                ' The byte count reflects any clip done by an earlier receive job.
                                MyArray(30) = ByteBufferlength
                                IsRunning = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                        End Select

                    Case 3
                        Select Case gAuftrag.GlobalName.ToLower

                            ' This branch and the receive and receivelength branches below have no
                            ' Exit Sub, so after answering they continue to the ModusEvent check
                            ' at the end.
                            Case "sendlength"
                                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Sendlength=" + MyArray(30).ToString, 0, MyArray)
                                ' Sendlength stays in force for every later send: 5 trims each
                                ' frame to 5 bytes, while 0 or a negative value sends the full
                                ' Anzahl*2 bytes.
                                Sendlength = MyArray(30)
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False

                            Case "signal_rts"
                                ' Any nonzero MyArray(30) raises the line and 0 drops it. Under an
                                ' RTS handshake, setting RtsEnable throws and the job ends in the
                                ' Catch.
                                If MyArray(30) <> 0 Then
                                    SerialPort.RtsEnable = True
                                Else
                                    SerialPort.RtsEnable = False
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV

                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                IsRunning = False
                                Exit Sub

                            Case "signal_dtr"
                                If MyArray(30) <> 0 Then
                                    SerialPort.DtrEnable = True
                                Else
                                    SerialPort.DtrEnable = False
                                End If
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                IsRunning = False
                                Exit Sub

                            Case "send"

                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                Dim s As String = ""
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "sending...", 0, MyArray)
                                ' With the port closed nothing is written, but the job is still
                                ' answered and bit 0 of m_Status is still set.
                                If SerialPort.IsOpen Then
                                    ' A ReDim with upper bound Anzahl*2 - 1 makes Anzahl*2 bytes.
                                    ' A Sendlength above 0 resizes the array to
                                    ' exactly that many bytes, padding with 0 if it is longer.
                                    ' Example: Anzahl 3 gives 6 bytes, and Sendlength 5 sends the
                                    ' first 5.
                                    ReDim DasSollteSein(gAuftrag.Anzahl * 2 - 1)
                                    For b = 0 To gAuftrag.Anzahl - 1
                                        ' BitConverter gives the low byte first on little-endian
                                        ' machines, so the swap sends each word high byte first,
                                        ' e.g. &H4142 goes out as &H41 then &H42. This matches how
                                        ' B2I packs received bytes.
                                        b3 = BitConverter.GetBytes(MyArray(30 + b))
                                        byt2 = b3(0)
                                        byt1 = b3(1)
                                        b3(1) = byt2
                                        b3(0) = byt1
                                        If DebugMode Then s = s + Chr(byt2) + Chr(byt1)
                                        b3.CopyTo(DasSollteSein, b * 2)
                                    Next b
                                    If Sendlength > 0 Then ReDim Preserve DasSollteSein(Sendlength - 1)
                                    If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "->" & s, 0, MyArray)
                                    ' A write still blocked after 200 ms throws TimeoutException,
                                    ' which ends the job in the Catch with code 10000.
                                    SerialPort.WriteTimeout = 200
                                    SerialPort.Write(DasSollteSein, 0, DasSollteSein.Length)
                                End If
                                IsRunning = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                m_Status = m_Status Or 1
                                ' A status event goes out only if it is armed and the status
                                ' changed. Its array is 4, GR, PV, Anzahl, then the new status,
                                ' and Wert remembers what was sent.
                                If EventStatus.Aktiv = 1 Then
                                    If EventStatus.Wert <> m_Status Then
                                        Dim iWert1(4) As Short
                                        iWert1(0) = 4
                                        iWert1(1) = EventStatus.GR
                                        iWert1(2) = EventStatus.PV
                                        iWert1(3) = EventStatus.Anzahl
                                        iWert1(4) = m_Status
                                        EventStatus.Wert = m_Status
                                        m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, iWert1)
                                    End If
                                End If
                                Exit Sub

                            Case "status"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                ' The host writes the status word directly, and the same
                                ' change-only event rule as after a send applies.
                                m_Status = MyArray(30)
                                If EventStatus.Aktiv = 1 Then
                                    If EventStatus.Wert <> m_Status Then
                                        Dim iWert1(4) As Short
                                        iWert1(0) = 4
                                        iWert1(1) = EventStatus.GR
                                        iWert1(2) = EventStatus.PV
                                        iWert1(3) = EventStatus.Anzahl
                                        iWert1(4) = m_Status
                                        EventStatus.Wert = m_Status
                                        m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, iWert1)
                                    End If
                                End If
                                IsRunning = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                Exit Sub

                            Case "receive"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                ' The answer goes out first; LeereBuffer then empties the receive
                                ' buffer and, if the receive event is armed, pushes the emptied
                                ' state as an event.
                                LeereBuffer()
                                IsRunning = False
                            Case "receivelength"
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                LeereBuffer()
                                IsRunning = False
                        End Select
                End Select

                ' Datenbereich 256 sets ModusEvent, and nothing in this class sets it back.
                If Not ModusEvent Then
                    If gAuftrag.Datenbereich = 256 Then
                        ModusEvent = True ' könnte "aus" scheinen ....
                    End If
                End If

            Catch ex As Exception
                ' A failed job reports the message with code 10000 + f and frees IsRunning;
                ' Ergebnis ends empty.
                Ergebnis = ex.Message
                IsRunning = False
                Ergebnis = "" '' macht finaly nicht bei WINCE ??
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.Message, 10000 + f, MyArray)
                Exit Sub
            End Try
            IsRunning = False
            Ergebnis = "" '' macht finaly nicht bei WINCE ??

        End If
    End Sub


    ''' <summary>
    ''' On a little-endian machine, packs Byte1 as the high and Byte2 as the low byte of a Short,
    ''' e.g. B2I(&amp;H41, &amp;H42) = &amp;H4142. A Byte1 of 128 or more gives a negative result.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim i1 As Short
        Dim bwert(2) As Byte
        bwert(0) = Byte2
        bwert(1) = Byte1
        i1 = BitConverter.ToInt16(bwert, 0)

        Return i1
    End Function

    ''' <summary>
    ''' Splits a Short into its bytes in BitConverter order, low byte first on little-endian
    ''' machines: &amp;H4142 gives bWert1 &amp;H42 and bWert2 &amp;H41.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim bwert(2) As Byte
        bwert = BitConverter.GetBytes(iWert)
        bWert1 = bwert(0)
        bWert2 = bwert(1)
    End Sub

    ''' <summary>
    ''' On little-endian machines, splits an Integer into two Shorts, w1 from the low and w2 from
    ''' the high 16 bits, e.g. &amp;H12345678 gives &amp;H5678 and &amp;H1234.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim b(3) As Byte
            b = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(b, 0)
            w2 = BitConverter.ToInt16(b, 2)
        Catch ex As Exception

        End Try

    End Sub

    Private z1 As Integer
    Private Ergebnis As String
    Private m_Status As Short

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    Private ModusEvent As Boolean
    Private gAuftrag As Auftrag_Structure
    Private EventReceive As EventItem
    Private EventStatus As EventItem
    Private EventReceiveLength As EventItem
    Private Sendlength As Integer
    Private Buffer As String = String.Empty
    ''' <summary>
    ''' Receive buffer shared by HoleDaten, GoForGold and LeereBuffer. HoleDaten appends only while
    ''' the total stays below 1024 bytes, so the upper part is never filled.
    ''' </summary>
    Private ByteBuffer() As Byte = New Byte((2048)) {}
    ''' <summary>
    ''' Number of valid bytes in ByteBuffer, from 0 to 1023.
    ''' </summary>
    Private ByteBufferlength As Integer
    ''' <summary>
    ''' Guards the appending and clearing of ByteBuffer, since HoleDaten also runs on the port's
    ''' DataReceived thread.
    ''' </summary>
    Private ReadOnly BufferLock As New Object
    ''' <summary>
    ''' Created with the object and reconfigured by INIT; its DataReceived and ErrorReceived events
    ''' arrive on a secondary thread.
    ''' </summary>
    Public WithEvents SerialPort As New IO.Ports.SerialPort
    Private SK_Status() As Short = New Short(255) {}   ' Session-Data-Kopie

    ''' <summary>
    ''' IsRunning serializes GoForGold, and BinNochDran serializes DRANETRA_Auftrag.
    ''' </summary>
    Private IsRunning As Boolean
    Private BinNochDran As Boolean

    Private TT0, TT1, TT2, TT3 As Long

    Dim Timer1 As New Windows.Forms.Timer

    ''' <summary>
    ''' Empties the receive buffer and its byte count. If EventReceive is armed, it also sends an
    ''' event with Anzahl zero words so the host sees the cleared data.
    ''' </summary>
    Private Sub LeereBuffer()
        Buffer = ""
        SyncLock BufferLock
            ByteBufferlength = 0
            EventReceiveLength.Wert = 0
            ' Clearing indices 0 to 1023 covers every byte HoleDaten can have stored.
            For i As Integer = 0 To 1023
                ByteBuffer(i) = Nothing
            Next
        End SyncLock
        If EventReceive.Aktiv = 1 Then


            EventReceive.Buffer = ""
            ' send answer

            Dim d As Integer = EventReceive.Anzahl
            ' Event layout: slot 0 is d + 4, then GR, PV, d and d zero words; e.g. Anzahl 3 gives
            ' 7 elements with slot 0 = 7.
            Dim dim1(3 + d) As Short
            dim1(0) = d + 4
            dim1(1) = EventReceive.GR
            dim1(2) = EventReceive.PV
            dim1(3) = d

            For x As Integer = 0 To d - 1
                dim1(4 + x) = 0
            Next
            ' An armed length event is appended as GR, PV, Anzahl and 0, starting at index
            ' dim1(0), and slot 0 grows by 4. With 7 elements before, indices 7 to 10 are filled
            ' and slot 0 becomes 11.
            If EventReceiveLength.Aktiv = 1 Then
                Dim i As Integer = dim1(0)
                ReDim Preserve dim1(i + 4)
                dim1(i) = EventReceiveLength.GR
                dim1(i + 1) = EventReceiveLength.PV
                dim1(i + 2) = EventReceiveLength.Anzahl
                dim1(i + 3) = 0
                dim1(0) = i + 4
            End If
            m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, dim1)
        End If
    End Sub

    ' Wandelt einen String in ein Array mit Bytes
    Private Function String2Array(ByVal Instring As String) As Byte()
        ' Builds one byte per character, taken in order from Asc of each character.
        Dim b((Instring.Length) - 1) As Byte
        For t As Integer = 1 To Instring.Length
            b(t - 1) = Asc(Mid(Instring, t, 1))
        Next
        Return b
    End Function

#End Region
#Region "RX TX Daten"



    Public Sub New()
    End Sub

    ''' <summary>
    ''' Moves every byte waiting at the port into ByteBuffer. If EventReceive is armed, it then
    ''' pushes the whole buffered content to the host as packed words. Exceptions are reported to
    ''' the host, not thrown.
    ''' </summary>
    Public Sub HoleDaten()

        Try


            If Not SerialPort.IsOpen Then Exit Sub

            ' hole alle neuen Daten vom ComPort und packe sie in receivebuffer

            SerialPort.ReadTimeout = 200
            ' Only the bytes counted now are read; bytes arriving later wait for the next call.
            Dim z1 As Integer = SerialPort.BytesToRead

            If z1 = 0 Then Exit Sub
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "neu=" + z1.ToString, 0, MyArray)

            Dim b3() As Byte
            ReDim b3(z1 - 1)

            Dim SK_Status(1) As Short    ' Session-Data-Kopie
            SK_Status(0) = &HFFFFS
            SK_Status(1) = z1
            ' Read can return fewer bytes than asked for, so z2, not z1, is used from here on.
            Dim z2 As Integer = SerialPort.Read(b3, 0, z1)
            If b3.Length > 0 And z2 > 0 Then
                ' The debug text keeps growing here and is only reset by LeereBuffer.
                If DebugMode Then Buffer += System.Text.Encoding.ASCII.GetString(b3, 0, z2)
                SyncLock BufferLock
                ' New bytes are stored only if the total stays below 1024; e.g. with 1000 bytes
                ' held, a read of 30 bytes is not stored.
                If ByteBufferlength < 1024 - z2 Then
                    Array.Copy(b3, 0, ByteBuffer, ByteBufferlength, z2)
                    ByteBufferlength = ByteBufferlength + z2
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "bytebufferlength=" + ByteBufferlength.ToString, 0, MyArray)
                        Dim s As String
                        For q As Integer = 0 To ByteBufferlength
                            s = s + Chr(ByteBuffer(q))
                        Next
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "inhalt=" + s, 0, MyArray)

                    End If
                End If
                End SyncLock
            End If

            ' Each event carries the entire buffer, not just the new bytes, up to Anzahl words.
            If ByteBufferlength > 0 Then
                If EventReceive.Aktiv = 1 Then
                    Dim anz As Integer = EventReceive.Anzahl
                    Dim zz As Integer = ByteBufferlength \ 2
                    Dim zz2 As Byte
                    ' An odd byte count adds one more word, whose low byte is a space (32).
                    If (ByteBufferlength Mod 2) > 0 Then
                        zz = zz + 1
                        zz2 = 32
                    End If
                    ' E.g. 5 bytes with Anzahl 10: zz is 3, giving words from bytes (0,1), (2,3)
                    ' and (4, space).
                    If zz > anz Then zz = anz

                    Dim sa(3 + zz) As Short
                    sa(0) = zz + 4
                    sa(1) = EventReceive.GR
                    sa(2) = EventReceive.PV
                    sa(3) = zz

                    ' Running byte count since the buffer was last emptied, counted only while
                    ' EventReceive is armed.
                    EventReceiveLength.Wert = EventReceiveLength.Wert + z2
                    For i As Integer = 0 To zz - 1
                        Dim x1, x2 As Byte
                        Dim y As Short
                        x1 = ByteBuffer(i * 2)
                        x2 = ByteBuffer((i * 2) + 1)
                        If (i * 2) + 1 >= ByteBufferlength Then
                            x2 = zz2
                        End If
                        y = B2I(x1, x2)
                        sa(4 + i) = y
                    Next
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "callback " + zz.ToString, 0, MyArray)
                    End If


                    ' The length event only rides along with a receive event. It is appended as
                    ' GR, PV, Anzahl and the count clamped to 32767, starting at index sa(0), and
                    ' sa(0) then grows by 4.
                    If EventReceiveLength.Aktiv = 1 Then
                        Dim i As Integer = sa(0)
                        ReDim Preserve sa(i + 4)
                        sa(i) = EventReceiveLength.GR
                        sa(i + 1) = EventReceiveLength.PV
                        sa(i + 2) = EventReceiveLength.Anzahl
                        sa(i + 3) = CShort(Math.Min(EventReceiveLength.Wert, CInt(Int16.MaxValue)))
                        sa(0) = i + 4
                    End If
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "receiving.." + Buffer, 0, MyArray)
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "myarray=" + sa.Length.ToString, 0, MyArray)
                    End If
                    m_DRANETRA_Status.DRANETRA_Ereignis(m_KanalNR, sa)
                End If

            End If
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "err:" + ex.ToString, 0, MyArray)
        End Try

    End Sub


    ' Datenempfang...
    ' muß Synconisiert werden, die Daten in DRANETRA Array verschieben....
    '
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        ' SerialPort raises this on a secondary thread, so HoleDaten may run alongside a GoForGold
        ' call; BufferLock covers only the append and clear of ByteBuffer.
        HoleDaten()
    End Sub


    ''' <summary>
    ''' Port errors are reported only in debug mode and otherwise ignored; the handler pauses 50 ms,
    ''' and any exception in reporting is swallowed.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        Try
            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port Error " + e.EventType.ToString, 0, MyArray)
            System.Threading.Thread.Sleep(50)
        Catch ex As Exception
        End Try
    End Sub


#End Region


End Class
