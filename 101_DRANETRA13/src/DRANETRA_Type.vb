' Implements a driver for the host's iDRANETRA_Type interface that runs read and write jobs
' against controllers, either over the network (UdpClient sockets per station, with station
' addresses read from an INI file) or over a serial port configured from the iVKKInit array.
' DRANETRA_INIT picks the mode and prepares it, DRANETRA_Auftrag copies one job from iVKKDat into
' gAuftrag and MyArray and runs it synchronously, and DRANETRA_Beenden closes sockets or the port.
' A serial job builds a frame with Read_SER or Write_SER, sends it, gathers reply bytes in
' SERBuffer through DatenEmpfangen, decodes values into MyArray from index 30 and reports through
' HostCallBack with DRANETRA_AuftragFertig or DRANETRA_Fehler. Every frame ends with a two-byte
' CRC, high byte first. HostCallBack has to be assigned before DRANETRA_INIT, because INIT reports
' through it right away.
Imports System.Text
Imports System.Threading
Imports System.Math
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports OpenNETCF.IO.Serial

Partial Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    ''' <summary>
    ''' Holds 1025 bytes, since VB array bounds are upper indices. GetUDPBuffer appends received
    ''' datagrams at ReturnbytesTCP and drops whatever would run past the end.
    ''' </summary>
    Public TCPBuffer(1024) As Byte
    ''' <summary>
    ''' Receives serial reply bytes, which DatenEmpfangen appends at SerbAnzahl. GoForGold_Seriell
    ''' sets SerbAnzahl to 0 and clears the buffer before each attempt, so bytes left from an
    ''' earlier reply are not counted.
    ''' </summary>
    Public SERBuffer(1024) As Byte
    ''' <summary>
    ''' Holds one job as DRANETRA_Auftrag takes it from iVKKDat. Datenbereich below 10000 is treated
    ''' by the frame builders as a data block number, while 10000 to 10006 select fixed areas with
    ''' their own command bytes.
    ''' </summary>
    Public Structure Auftrag_Structure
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
        Dim Auftragstyp As Int16

        ''' <summary>
        ''' Copied from SK_SBUS_Adresse only when Station is non-zero, so a job for station 0 keeps
        ''' the value left by the previous job in gAuftrag.
        ''' </summary>
        Dim sbus_adress As Integer

    End Structure

    ''' <summary>
    ''' SerbAnzahl counts the valid bytes in SERBuffer, and the receive loop compares it with
    ''' AnzahlErwartetSer to decide when a reply is complete.
    ''' </summary>
    Public TCPbAnzahl, SerbAnzahl As Integer
    Public ReturnbytesTCP As Integer = 0

    ''' <summary>
    ''' Set by Read_SER and Write_SER to the reply length the receive loop waits for. For example, a
    ''' read of 4 words expects 4*2+4 = 12 bytes, and every serial write expects 6.
    ''' </summary>
    Public AnzahlErwartetSer As Integer
    Public AnzahlErwartetTCP As Integer

    Const Version As String = "V1.35 SAIA SER/TCPIP"
    Dim m_AuftragNR As Int16
    ''' <summary>
    ''' True selects the network path (GoForGold_TCP, sockets closed on shutdown), False the serial
    ''' path.
    ''' </summary>
    Dim m_Modus As Boolean = True

    Dim m_KanalNR As Int16

    Dim m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' All station tables are indexed by station number 0 to 255. A non-zero SK_Status tells
    ''' DRANETRA_Beenden that SK holds a socket to close, and SK_FehlerZähler is reset to 0 after a
    ''' successful serial job.
    ''' </summary>
    Dim SK(255) As UdpClient
    ''' <summary>
    ''' Shared job record exchanged with the host. Indices 0 to 29 mirror the iVKKDat header (13 GR,
    ''' 14 PV, 25 count), and values to write or read values start at 30.
    ''' </summary>
    Dim MyArray(300) As Int16
    Dim SK_Status(255) As Int16
    Dim SK_FehlerZähler(255) As Int16
    ''' <summary>
    ''' Both address tables are filled from INI lines of the form station=host:address and are reset
    ''' in DRANETRA_INIT before the file is read.
    ''' </summary>
    Dim SK_SBUS_Adresse(255) As Integer
    Dim SK_IP_Adresse(255) As String
    ''' <summary>
    ''' Created for COM1 and renamed in DRANETRA_INIT. WithEvents connects the DataReceived and
    ''' OnError handlers further down.
    ''' </summary>
    Public WithEvents SerialPort As New OpenNETCF.IO.Serial.Port("COM1")

    Dim TH_Receive As Thread
    Dim Th_Receive_Run As Boolean = False
    ''' <summary>
    ''' Frame counter advanced by Read_TCP, Write_TCP and Read_SER. It wraps to 0 on reaching 10000,
    ''' and only the network frames carry it, in bytes 6 and 7.
    ''' </summary>
    Dim LC As Int16
    Dim z1 As Integer
    ''' <summary>
    ''' DRANETRA_Auftrag only starts a job while this is empty, so every exit path of
    ''' GoForGold_Seriell empties it again.
    ''' </summary>
    Dim Ergebnis As String
    ''' <summary>
    ''' Set to iVKKInit(4)+1. GoForGold_Seriell then makes Fehlertoleranz+1 attempts, so iVKKInit(4)
    ''' = 2 gives four attempts per job.
    ''' </summary>
    Dim Fehlertoleranz As Integer
    Dim Zeit0, Zeit1, Zeit2, Zeit3, Zeit4 As Long
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String

    Dim gAuftrag As Auftrag_Structure

    Dim RefNR, GlbAnzahl As Int16
    Dim DebugMode As Boolean
    Dim AnzahlErwarte As Int16
    Dim Adresse As String = ""


    ''' <summary>
    ''' Command bytes placed in the frames. The read builders use the literal values 0, 2, 3, 4, 5,
    ''' 6 and 7, which match these read constants, and WriteDB is 151, one above the read code 150
    ''' that Read_SER and Read_TCP use for data blocks.
    ''' </summary>
    Const Counters As Byte = 0
    Const Displays As Byte = 1
    Const Flags As Byte = 2
    Const WriteRegister As Byte = 14
    Const WriteFlags As Byte = 11
    Const WriteDB As Byte = &H96 + &H1 '(151 Dec)
    Const WriteOutputs As Byte = 13
    Const InPuts As Byte = 3
    Const Clocks As Byte = 4
    Const OutPuts As Byte = 5
    Const Register As Byte = 6
    Const Timers As Byte = 7

    ''' <summary>
    ''' Every status message and job result goes through this host interface, so it has to be set
    ''' before DRANETRA_INIT runs.
    ''' </summary>
    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Reads these iVKKInit entries: 19 bit 0 debug, 4 retry tolerance, 5 mode or baud code, 1 COM
    ''' number and 6 line bits. Writes back 9 as a result code, and sets 0 on an unknown baud code.
    ''' Exceptions end up in a message box with the step reached in ErrorNumber.
    ''' </summary>
    Sub DRANETRA_INIT(ByVal KanalNR As Int16, ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        Dim ErrorNumber As Integer
        Dim FQN As String
        Dim Verzeichnis As String
        Dim IniFile As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim strHelp As String
        Dim DummyStelle As Integer
        Dim k As Integer
        Dim Station As Integer

        Try
            m_KanalNR = KanalNR

            ' Only turns DebugMode on. DRANETRA_Auftrag sets it again for every job from
            ' iVKKDat(29).
            If (iVKKInit(19) And 1) > 0 Then
                DebugMode = True
            End If
            ErrorNumber = 1
            Fehlertoleranz = iVKKInit(4) + 1
            ErrorNumber = 2
            'Schnittstelle INIT


            For k = 0 To 255
                SK_IP_Adresse(k) = ""
                SK_SBUS_Adresse(k) = 0
            Next

            ErrorNumber = 3
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SER O TCP ? " & iVKKInit(5).ToString, 0, MyArray)


            ErrorNumber = 4
            ' A value of 0 selects network mode. Any other value is read as a serial baud code in
            ' the Else branch.
            If iVKKInit(5) = 0 Then
                m_Modus = True
                iVKKInit(9) = 0

                FQN = ""
                Verzeichnis = ""

                ' The INI file is looked for in the directory of the executing assembly's first
                ' module, with a separator added if it is missing.
                FQN = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
                Verzeichnis = IO.Path.GetDirectoryName(FQN)
                If Not Verzeichnis.EndsWith(IO.Path.DirectorySeparatorChar) Then Verzeichnis += IO.Path.DirectorySeparatorChar

                IniFile = Verzeichnis & "DRANETRA_SAIA.INI"


                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "INI=" & IniFile, 0, MyArray)
                If IO.File.Exists(IniFile) Then
                    sr = New System.IO.StreamReader(IniFile)
                    strHelp = "1"


                    ' strHelp starts as "1" so that the loop is entered. ReadLine returns Nothing
                    ' at end of file, InStr on Nothing gives 0 so nothing is parsed, and the loop
                    ' then ends. Text after "//" is dropped first. For example, "5=plc1:3" gives
                    ' Station 5, SK_SBUS_Adresse(5) = 3 and SK_IP_Adresse(5) = "plc1".
                    Do Until strHelp Is Nothing
                        strHelp = sr.ReadLine
                        DummyStelle = InStr(1, strHelp, "//")
                        If DummyStelle > 0 Then
                            strHelp = Left(strHelp, DummyStelle - 1)
                        End If

                        DummyStelle = InStr(1, strHelp, "=")

                        ' Lines without "=" or without ":" are skipped. A station number that is
                        ' not numeric or lies outside 0 to 255 throws, which stops reading, and
                        ' the Catch shows error step 4.
                        If DummyStelle > 0 Then

                            Station = CInt(Left(strHelp, DummyStelle - 1))

                            strHelp = Right(strHelp, Len(strHelp) - DummyStelle)

                            DummyStelle = InStr(1, strHelp, ":")

                            If DummyStelle > 0 Then

                                SK_SBUS_Adresse(Station) = CInt(Right(strHelp, strHelp.Length - DummyStelle))
                                SK_IP_Adresse(Station) = Trim(Left(strHelp, DummyStelle - 1))

                            End If

                        End If

                    Loop

                    sr.Close()

                End If


            Else
                m_Modus = False
                ' The port name is built from iVKKInit(1), so 2 becomes "COM2:". The port is
                ' closed before it is reconfigured.
                SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
                If SerialPort.IsOpen Then SerialPort.Close()

                ' The code is mostly the baud rate divided by 10 (960 for 9600), except that 11
                ' means 110 and 11520 means 115200. Any other code sets iVKKInit(0) to 0 and
                ' iVKKInit(9) to 10012 and returns without opening the port.
                Select Case iVKKInit(5)
                    Case 11 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_110, OpenNETCF.IO.Serial.BaudRates)
                    Case 30 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_300, OpenNETCF.IO.Serial.BaudRates)
                    Case 60 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_600, OpenNETCF.IO.Serial.BaudRates)
                    Case 120 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_1200, OpenNETCF.IO.Serial.BaudRates)
                    Case 240 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_2400, OpenNETCF.IO.Serial.BaudRates)
                    Case 960 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_9600, OpenNETCF.IO.Serial.BaudRates)
                    Case 1440 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_14400, OpenNETCF.IO.Serial.BaudRates)
                    Case 1920 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_19200, OpenNETCF.IO.Serial.BaudRates)
                    Case 3840 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_38400, OpenNETCF.IO.Serial.BaudRates)
                    Case 5760 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_57600, OpenNETCF.IO.Serial.BaudRates)
                    Case 11520 : SerialPort.Settings.BaudRate = CType(BaudRates.CBR_115200, OpenNETCF.IO.Serial.BaudRates)
                    Case Else : iVKKInit(0) = 0 : iVKKInit(9) = 10012 : Exit Sub
                End Select

                ' Bits of iVKKInit(6): 4 parity on, 8 odd instead of even, 1 seven data bits, 2
                ' two stop bits. For example, 6 gives even parity, 8 data bits and 2 stop bits.
                If (iVKKInit(6) And 4) > 0 Then
                    If (iVKKInit(6) And 8) > 0 Then
                        SerialPort.Settings.Parity = CType(Parity.Odd, OpenNETCF.IO.Serial.Parity)
                    Else
                        SerialPort.Settings.Parity = CType(Parity.Even, OpenNETCF.IO.Serial.Parity)
                    End If
                Else
                    SerialPort.Settings.Parity = CType(Parity.None, OpenNETCF.IO.Serial.Parity)
                End If

                If (iVKKInit(6) And 1) > 0 Then
                    SerialPort.Settings.ByteSize = 7
                Else
                    SerialPort.Settings.ByteSize = 8
                End If

                If (iVKKInit(6) And 2) > 0 Then
                    SerialPort.Settings.StopBits = CType(StopBits.Two, OpenNETCF.IO.Serial.StopBits)
                Else
                    SerialPort.Settings.StopBits = CType(StopBits.One, OpenNETCF.IO.Serial.StopBits)
                End If

                SerialPort.DetailedSettings.RTSControl = RTSControlFlows.Enable
                ' InputLen 0 lets Input return every buffered byte at once, which DatenEmpfangen
                ' depends on. RThreshold 1 raises DataReceived as soon as one byte is waiting.
                SerialPort.InputLen = 0
                SerialPort.DetailedSettings.DiscardNulls = False
                SerialPort.RThreshold = 1
                SerialPort.SThreshold = 0


                ' The result left in iVKKInit(9) is 1007 when the port opened and 0 when it did
                ' not.
                iVKKInit(9) = 0

                ' Seriellen Port öffnen 
                If SerialPort.Open() = True Then
                    iVKKInit(9) = 1007
                End If


            End If


            If Not m_Modus Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SAIA INIT SERIEL", -2, MyArray)
            Else
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "SAIA INIT TCP", -2, MyArray)

            End If

        Catch ex As Exception
            ' ErrorNumber tells which step failed. The exception is only shown, not passed on, and
            ' DRANETRA_INIT returns normally.
            If sr IsNot Nothing Then sr.Close()
            MsgBox("Error DRANETRA_INIT " & ErrorNumber.ToString & vbCrLf & ex.ToString)
        End Try


    End Sub


    ''' <summary>
    ''' Reads these iVKKDat entries: 1 job type (2 read, 3 write), 13 GR, 14 PV, 15 VarTyp, 22
    ''' station, 23 Datenbereich, 24 Offset, 25 Anzahl, 29 debug bit. The static bFrei makes a call
    ''' that arrives during a running job return at once, with no job run and nothing reported.
    ''' </summary>
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Static bFrei As Boolean


        If bFrei Then
            Exit Sub
        End If

        bFrei = True
        If Ergebnis = "" Then

            m_AuftragNR = AuftragNR

            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23)
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)


            If gAuftrag.Station <> 0 Then
                gAuftrag.sbus_adress = SK_SBUS_Adresse(gAuftrag.Station)
            End If


            gAuftrag.Auftragstyp = iVKKDat(1)

            ' For reads only the header 0 to 29 is copied. For writes the whole iVKKDat is copied,
            ' so its entries from 30 on become the values Write_SER sends.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    For z1 As Integer = 0 To 29
                        MyArray(z1) = iVKKDat(z1)
                    Next
                Case 3
                    For z1 As Integer = 0 To UBound(iVKKDat)
                        MyArray(z1) = iVKKDat(z1)
                    Next
            End Select

            ' Bit 0 of iVKKDat(29) sets DebugMode for each job and overrides the value set in
            ' DRANETRA_INIT.
            If (iVKKDat(29) And 1) > 0 Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            gAuftrag.ServerName = ""
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = ""
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName

            ' Runs synchronously: the call returns only after a reply, a timeout or an error
            ' report.
            If m_Modus Then
                GoForGold_TCP()
            Else
                GoForGold_Seriell()
            End If

        End If

        ' Cleared on every path, including a call skipped because Ergebnis was not empty.
        bFrei = False
    End Sub


    Sub DRANETRA_Beenden(ByRef iVKKInit() As Int16) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            If m_Modus Then
                ' Offene Sockets schließen 
                For ik As Int16 = 0 To 255
                    ' Only sockets whose SK_Status is non-zero are closed. Errors are swallowed so
                    ' that shutdown always returns.
                    If SK_Status(ik) Then SK(ik).Close()
                Next ik

            Else
                ' In serial mode only the port is closed, and any exception is ignored.
                If SerialPort.IsOpen Then SerialPort.Close()

            End If
        Catch

        End Try

    End Sub


    ''' <summary>
    ''' The static HB blocks re-entry. Each attempt sends the job's frame and then polls for up to
    ''' about two seconds until SerbAnzahl reaches AnzahlErwartetSer. It then decodes the reply into
    ''' MyArray and calls DRANETRA_AuftragFertig, or, once the attempts run out, reports error
    ''' 10005.
    ''' </summary>
    Sub GoForGold_Seriell()
        Static HB As Boolean
        Dim Versuch As Integer
        Dim Abbruch As Boolean


        If HB Then
            Exit Sub
        End If

        HB = True

        Try


            Dim z2, LST As Integer
            Dim outb As Byte()
            Dim hs As String

            Dim i, x, u As Int32

            Dim ErrCode As Int16


            Do
                SerbAnzahl = 0
                LeereBuffer()

                ' The port is reopened if it has been closed since DRANETRA_INIT.
                If Not SerialPort.IsOpen Then
                    SerialPort.Open()
                End If

                Select Case gAuftrag.Auftragstyp
                    Case 2

                        outb = Read_SER(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)

                        If DebugMode Then
                            hs = ""
                            For i = 0 To outb.Length - 1
                                hs = hs & Hex$(outb(i)) & ","
                            Next
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "S-R->" & hs, -2, MyArray)
                        End If

                        ' Output sends the whole frame array. The local reference is then dropped,
                        ' because the next attempt builds a new frame.
                        SerialPort.Output = outb
                        ReDim outb(0)
                        outb = Nothing

                    Case 3

                        outb = Write_SER(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)


                        If DebugMode Then
                            hs = ""
                            For i = 0 To outb.Length - 1
                                hs = hs & Hex$(outb(i)) & ","
                            Next
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "S-W->" & hs, -2, MyArray)
                        End If

                        SerialPort.Output = outb
                        ReDim outb(0)
                        outb = Nothing
                End Select


                ' u counts changes of DateTime.Now.Second, so the wait lasts between about one and
                ' two seconds. Starting at 10.9 s, the changes at 11.0 s and 12.0 s end it after
                ' about 1.1 s.
                LST = 2

                x = System.DateTime.Now.Second
                u = 0

                Do While u < LST And Not Abbruch
                    If System.DateTime.Now.Second <> x Then
                        x = System.DateTime.Now.Second
                        u += 1
                    End If

                    ' Polls the port directly as well as through the DataReceived event.
                    ' DatenEmpfangen locks SERBuffer, so the two never append at the same time.
                    DatenEmpfangen()

                    If SerbAnzahl >= AnzahlErwartetSer Then

                        ' For writes the reply completes the job in any case. MyArray(25) is set
                        ' to the count only when the second reply byte is 2.
                        If gAuftrag.Auftragstyp = 3 Then
                            If Me.SERBuffer(1) = 2 Then

                                MyArray(25) = gAuftrag.Anzahl

                            End If

                        Else

                            ' Reply values start at SERBuffer(2), and B2I takes its first argument
                            ' as the high byte. For areas below 10001, each four-byte group gives
                            ' two values, low word first: bytes 00 01 00 02 give MyArray(30) = 2
                            ' and MyArray(31) = 1. With SerbAnzahl 12, i takes the values 2 and 6,
                            ' so four values are read.
                            z2 = 0
                            If gAuftrag.Datenbereich < 10001 Then
                                For i = 2 To SerbAnzahl - 3 Step 4
                                    MyArray(30 + z2) = B2I(SERBuffer(i + 2), SERBuffer(i + 3))
                                    MyArray(31 + z2) = B2I(SERBuffer(i + 0), SERBuffer(i + 1))
                                    z2 = z2 + 2
                                Next
                            Else
                                ' Here each byte pair gives one value, second byte high: bytes 05
                                ' 01 give 261. With SerbAnzahl 12, i runs 2, 4, 6, 8, giving four
                                ' values.
                                For i = 2 To SerbAnzahl - 3 Step 2
                                    MyArray(30 + z2) = B2I(SERBuffer(i + 1), SERBuffer(i))
                                    z2 = z2 + 1
                                Next
                            End If
                            ' Stores the number of values plus one, so both examples above leave 5
                            ' in MyArray(25).
                            MyArray(25) = CType(z2 + 1, Int16)
                        End If

                        ' GR and PV are written back so that the host can match the result to its
                        ' job.
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        ' HB and Ergebnis have to be back to False and empty before every exit.
                        ' Otherwise each later call returns at once, and DRANETRA_Auftrag drops every
                        ' following job.
                        HB = False
                        Ergebnis = ""
                        If DebugMode Then
                            Zeit3 = Environment.TickCount
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit2) / 1000).ToString, 0, MyArray)

                        End If
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        SK_FehlerZähler(gAuftrag.Station) = 0

                        Exit Sub

                    Else
                        Thread.Sleep(1)
                    End If

                Loop

                ' Versuch counts from 0 up to Fehlertoleranz, which gives Fehlertoleranz+1
                ' attempts before the timeout report.
                If Versuch >= Fehlertoleranz Then Exit Do
                Versuch = Versuch + 1

            Loop

            HB = False
            Ergebnis = ""


            ErrCode = 5

            ' After the last attempt the host gets error 10005 through DRANETRA_Fehler, and no
            ' DRANETRA_AuftragFertig is sent for this job.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "TIMEOUT SPS ", 10000 + ErrCode, MyArray)

        Catch ex As Exception

            ' Ergebnis is emptied again so that DRANETRA_Auftrag keeps accepting jobs after an
            ' exception.
            Ergebnis = ex.Message
            HB = False

            Ergebnis = ""

            Dim ErrCode As Int16


            ErrCode = 9
            ' Reports error 10009 with the field z1 and the exception text. The loop variables
            ' named z1 elsewhere are locals and do not change this field.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + ErrCode, MyArray)

        End Try


    End Sub

    ''' <summary>
    ''' Reads one datagram for the current job's station when bytes are waiting and appends it to
    ''' TCPBuffer. Receive overwrites the endpoint with the sender. Any exception, for example no
    ''' socket for that station, is ignored, and the buffer stays as it was.
    ''' </summary>
    Public Sub GetUDPBuffer()

        Dim vAnzahl As Int32
        Dim vGetBuffer As IPEndPoint
        Dim x() As Byte
        Dim i As Integer

        Try

            ' Anzahl der gepufferten Zeichen auslesen.

            vAnzahl = SK(gAuftrag.Station).Client.Available

            If vAnzahl > 0 Then
                vGetBuffer = New IPEndPoint(System.Net.IPAddress.Parse(Adresse), 5050)

                ' Empfangen der gepufferten Daten
                x = SK(gAuftrag.Station).Receive(vGetBuffer)

                ' Einlesen der empfangenen Zeichen in TCP-Buffer 
                If x.Length > 0 Then
                    ' Appends only what fits. With ReturnbytesTCP at 1020 and 10 bytes received,
                    ' nTCP is Min(10, 1025-1020) = 5, and the other five bytes are lost.
                    Dim nTCP As Integer = Max(0, Min(x.Length, TCPBuffer.Length - ReturnbytesTCP))
                    For i = 0 To nTCP - 1
                        TCPBuffer(ReturnbytesTCP + i) = (x(i))
                    Next

                    ReturnbytesTCP = ReturnbytesTCP + nTCP
                End If

                vGetBuffer = Nothing
                ReDim x(0)
                x = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns Byte1*256+Byte2 read as signed. B2I(&amp;H12, &amp;H34) is 4660 and B2I(&amp;HFF,
    ''' &amp;HFE) is -2 on a little-endian machine, since BitConverter follows machine byte order.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16

        Dim tb(2) As Byte

        tb(0) = Byte2
        tb(1) = Byte1
        Return BitConverter.ToInt16(tb, 0)

    End Function

    ''' <summary>
    ''' Splits the value into low byte (bWert1) and high byte (bWert2) on a little-endian machine.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)

        Dim tb(2) As Byte

        tb = BitConverter.GetBytes(iWert)
        bWert1 = tb(0)
        bWert2 = tb(1)
    End Sub

    ''' <summary>
    ''' Reinterprets the bits instead of converting the value, so &amp;HFFFF becomes -1 and
    ''' &amp;H8000 becomes -32768. A plain conversion of a CRC above 32767 to Int16 would overflow
    ''' before HiByte and LoByte could split it.
    ''' </summary>
    Private Function U2S_INT16(ByVal iwert As UInt16) As Int16

        Dim tb(2) As Byte
        tb = BitConverter.GetBytes(iwert)
        Return BitConverter.ToInt16(tb, 0)

    End Function

    ''' <summary>
    ''' Builds a network write frame: byte 3 total length, 6 and 7 the LC counter, 9 the address, 10
    ''' the command, 11 the length field, then address or offset, the data, and a CRC over
    ''' everything before it. Exceptions, including Integer values above 255 stored into a byte,
    ''' show a message box and return Nothing.
    ''' </summary>
    Public Function Write_TCP(ByVal Station As Integer, ByVal SBUS_ADRESS As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Byte()

        Dim LL As Integer
        Dim Help() As Byte
        Dim tmp As Int16
        Dim i As Integer
        Dim ml, mh As Integer
        Dim hb, lb As Byte
        Dim L1, L2 As Integer

        Try

            If DBNR < 10001 Then
                ' Values in these areas are packed in pairs (MyArray(i) and MyArray(i+1)), so a
                ' count of 1 becomes 2 with a zero second value.
                If Anzahl = 1 Then
                    Anzahl = 2
                    MyArray(31) = 0
                End If
            End If
            ' Data block, count 1: the count becomes 2 and L1 = 18+4 = 22. The header ends at 15,
            ' the data fills 16 to 19 and the CRC goes into 20 and 21.
            L1 = 16 + Anzahl * 2
            If DBNR < 10000 Then
                L1 = 18 + Anzahl * 2
            End If


            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L1 = 17 + Anzahl * 2
            End If

            ReDim Help(L1 - 1)
            LC = LC + 1
            If LC = 10000 Then LC = 0

            Help(0) = 0
            Help(1) = 0
            Help(2) = 0
            Help(3) = L1
            Help(4) = 0
            Help(5) = 0
            Help(6) = HiByte(LC)
            Help(7) = LoByte(LC)
            Help(8) = 0
            Help(9) = SBUS_ADRESS


            Select Case DBNR
                Case 10000
                    Help(10) = 14
                    AnzahlErwartetTCP = 13
                Case 10001
                    Help(10) = WriteFlags
                    AnzahlErwartetTCP = 13
                Case 10002
                    Help(10) = WriteFlags
                    ml = Anzahl \ 8
                    If ml <> (Anzahl / 8) Then ml = ml + 1
                    AnzahlErwartetTCP = 13
                Case 10003
                    Help(10) = WriteOutputs
                    mh = Anzahl \ 8
                    If mh <> (Anzahl / 8) Then mh = mh + 1
                    AnzahlErwartetTCP = 13

                Case 10004
                    Help(10) = 8
                Case 10005
                    Help(10) = 12
                Case 10006
                    Help(10) = 15
                Case Else
                    Help(10) = WriteDB
                    AnzahlErwartetTCP = 13
            End Select


            ' Length field for data blocks: with Anzahl 2 this is 2*2+1+2 = 7. Areas 10001 to
            ' 10003 use 2+Anzahl*2 instead.
            L2 = Anzahl * 2 + 1
            If DBNR < 10000 Then
                L2 = L2 + 2
            End If


            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L2 = 2 + Anzahl * 2
            End If

            Help(11) = L2

            LL = 14
            If DBNR >= 10000 Then
                Help(12) = HiByte(Offset)
                Help(13) = LoByte(Offset)
            Else
                Help(12) = HiByte(DBNR)
                Help(13) = LoByte(DBNR)
                Help(14) = HiByte(Offset)
                Help(15) = LoByte(Offset)

                LL = 16
            End If

            Dim A1, A2 As Byte
            If DBNR < 10001 Then
                ' Each pair is sent second value first, high byte before low: MyArray(30) = 2 and
                ' MyArray(31) = 1 give 00 01 00 02, the same order the read decode in
                ' GoForGold_Seriell takes apart.
                For i = 30 To 29 + Anzahl Step 2
                    A1 = HiByte(MyArray(i))
                    A2 = LoByte(MyArray(i))

                    hb = HiByte(MyArray(i + 1))
                    lb = LoByte(MyArray(i + 1))
                    Help(LL) = hb
                    LL = LL + 1
                    Help(LL) = lb
                    LL = LL + 1
                    Help(LL) = A1
                    LL = LL + 1
                    Help(LL) = A2
                    LL = LL + 1
                Next
            Else
                ' Areas 10001 and above carry a count byte of Anzahl*16-1 (15 for one value)
                ' before the values, each sent low byte first.
                Help(LL) = CByte(Anzahl * 16 - 1)
                LL = LL + 1
                For i = 30 To 29 + Anzahl
                    Help(LL) = LoByte(MyArray(i))
                    LL = LL + 1
                    Help(LL) = HiByte(MyArray(i))
                    LL = LL + 1
                Next
            End If

            ' The CRC covers bytes 0 to LL-1 and is appended high byte first, which fills the
            ' frame exactly.
            tmp = U2S_INT16(CRC(Help, LL))
            Help(LL) = HiByte(tmp)
            Help(LL + 1) = LoByte(tmp)
            Return Help

        Catch ex As Exception
            Dim msg As String
            msg = ex.ToString
            msg = msg
            MsgBox(msg)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds a network read request of 16 bytes, or 18 for a data block, which also carries the
    ''' block number. The CRC covers the first 14 or 16 bytes, and exceptions return Nothing.
    ''' </summary>
    Public Function Read_TCP(ByVal Station As Integer, ByVal SBUS_ADRESS As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Byte()


        Try

            Dim L1 As Integer

            Dim Help() As Byte
            ReDim Help(15)


            LC = LC + 1
            If LC = 10000 Then LC = 0

            Help(0) = 0
            Help(1) = 0
            Help(2) = 0

            Help(3) = 16

            Help(4) = 0
            Help(5) = 0
            Help(6) = HiByte(LC)
            Help(7) = LoByte(LC)
            Help(8) = 0
            Help(9) = SBUS_ADRESS


            ' Datenbereich
            Select Case DBNR
                Case 10000
                    Help(10) = 6
                    ' The expected reply is 11+Anzahl*2 bytes. Areas 10004 to 10006 leave
                    ' AnzahlErwartetTCP at its earlier value.
                    AnzahlErwartetTCP = 11 + Anzahl * 2
                Case 10001
                    Help(10) = 2
                    AnzahlErwartetTCP = 11 + Anzahl * 2
                Case 10002
                    Help(10) = 3
                    AnzahlErwartetTCP = 11 + Anzahl * 2
                Case 10003
                    Help(10) = 5
                    AnzahlErwartetTCP = 11 + Anzahl * 2
                Case 10004
                    Help(10) = 0
                Case 10005
                    Help(10) = 4
                Case 10006
                    Help(10) = 7
                Case Else
                    ReDim Preserve Help(17)
                    Help(3) = 18
                    Help(10) = 150

                    AnzahlErwartetTCP = 11 + Anzahl * 2


            End Select


            ' The length field is Anzahl\2-1 and never below 0, or Anzahl*16-1 for 10001 to 10003.
            ' Anzahl 4 gives 1, Anzahl 1 gives 0, and 2 flags give 31.
            L1 = Anzahl \ 2
            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L1 = Anzahl * 16
            End If

            If L1 > 0 Then
                L1 = L1 - 1
            End If

            Help(11) = L1

            If DBNR >= 10000 Then
                Help(12) = HiByte(Offset)
                Help(13) = LoByte(Offset)
                Dim tmp As Int16
                tmp = U2S_INT16(CRC(Help, 14))
                Help(14) = HiByte(tmp)
                Help(15) = LoByte(tmp)
            Else
                Help(12) = HiByte(DBNR)
                Help(13) = LoByte(DBNR)

                Help(14) = HiByte(Offset)
                Help(15) = LoByte(Offset)

                Dim tmp As Int16

                tmp = U2S_INT16(CRC(Help, 16))
                Help(16) = HiByte(tmp)
                Help(17) = LoByte(tmp)
            End If

            Return Help


        Catch ex As Exception
            Dim msg As String
            msg = ex.ToString
            msg = msg
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Serial write frame: &amp;HB5, 0, station, command, length field, address at 5 and 6 (block
    ''' number, then offset at 7 and 8 for data blocks), data, CRC. Block 100 with two values gives
    ''' 00 64 in bytes 5 and 6, data in 9 to 12, the CRC in 13 and 14, for 15 bytes = 11+2*2.
    ''' </summary>
    Public Function Write_SER(ByVal Station As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Byte()

        Dim LL As Integer
        Dim Help() As Byte
        Dim tmp As Int16
        Dim i As Integer
        Dim ml, mh As Integer
        Dim hb, lb As Byte
        Dim L1, L2 As Integer


        Try

            If DBNR < 10001 Then
                If Anzahl = 1 Then
                    Anzahl = 2
                    MyArray(31) = 0
                End If
            End If
            L1 = 9 + Anzahl * 2
            If DBNR < 10000 Then
                L1 = 11 + Anzahl * 2
            End If


            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L1 = 10 + Anzahl * 2
            End If

            ReDim Help(L1 - 1)

            Help(0) = &HB5
            Help(1) = &H0
            Help(2) = Station


            Select Case DBNR
                Case 10000
                    Help(3) = 14
                    ' Every serial write waits for a 6-byte reply, whatever the area.
                    AnzahlErwartetSer = 6
                Case 10001
                    Help(3) = WriteFlags
                    AnzahlErwartetSer = 6
                Case 10002
                    Help(3) = WriteFlags
                    ml = Anzahl \ 8
                    If ml <> (Anzahl / 8) Then ml = ml + 1
                    AnzahlErwartetSer = 6
                Case 10003
                    Help(3) = WriteOutputs
                    mh = Anzahl \ 8
                    If mh <> (Anzahl / 8) Then mh = mh + 1
                    AnzahlErwartetSer = 6
                Case Else
                    Help(3) = WriteDB
                    AnzahlErwartetSer = 6
            End Select


            L2 = Anzahl * 2 + 1
            If DBNR < 10000 Then
                L2 = L2 + 2
            End If


            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L2 = 2 + Anzahl * 2
            End If

            Help(4) = L2

            LL = 7
            If DBNR >= 10000 Then
                Help(5) = HiByte(Offset)
                Help(6) = LoByte(Offset)
            Else
                Help(5) = HiByte(DBNR)
                Help(6) = LoByte(DBNR)

                Help(7) = HiByte(Offset)
                Help(8) = LoByte(Offset)

                LL = 9
            End If

            Dim A1, A2 As Byte
            If DBNR < 10001 Then
                ' Same pairing and byte order as in Write_TCP, only starting at offset 7 or 9
                ' instead of 14 or 16.
                For i = 30 To 29 + Anzahl Step 2
                    A1 = HiByte(MyArray(i))
                    A2 = LoByte(MyArray(i))

                    hb = HiByte(MyArray(i + 1))
                    lb = LoByte(MyArray(i + 1))
                    Help(LL) = hb
                    LL = LL + 1
                    Help(LL) = lb
                    LL = LL + 1

                    Help(LL) = A1
                    LL = LL + 1
                    Help(LL) = A2
                    LL = LL + 1
                Next
            Else
                Help(LL) = CByte(Anzahl * 16 - 1)
                LL = LL + 1
                For i = 30 To 29 + Anzahl
                    Help(LL) = LoByte(MyArray(i))
                    LL = LL + 1
                    Help(LL) = HiByte(MyArray(i))
                    LL = LL + 1
                Next
            End If

            tmp = U2S_INT16(CRC(Help, LL))
            Help(LL) = HiByte(tmp)
            Help(LL + 1) = LoByte(tmp)

            Return Help
        Catch ex As Exception
            Dim msg As String
            msg = ex.ToString
            msg = msg
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Serial read request of 9 bytes (areas 10000 and above: header, length field, offset, CRC),
    ''' or 11 for a data block, which also carries the block number. For example, 4 registers at
    ''' offset 10 give B5 00 station 06 01 00 0A followed by two CRC bytes.
    ''' </summary>
    Public Function Read_SER(ByVal Station As Integer, ByVal DBNR As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer) As Byte()


        Try

            Dim L1 As Integer

            Dim Help() As Byte
            ReDim Help(8)

            LC = LC + 1
            If LC = 10000 Then LC = 0

            Help(0) = &HB5
            Help(1) = &H0
            Help(2) = Station

            ' Datenbereich
            Select Case DBNR
                Case 10000
                    Help(3) = 6
                    ' The reply is Anzahl*2+4 bytes, 12 for four words. This is the length
                    ' GoForGold_Seriell waits for before decoding from SERBuffer(2). Areas 10004
                    ' to 10006 leave AnzahlErwartetSer unchanged.
                    AnzahlErwartetSer = Anzahl * 2 + 4
                Case 10001
                    Help(3) = 2
                    AnzahlErwartetSer = Anzahl * 2 + 4
                Case 10002
                    Help(3) = 3
                    AnzahlErwartetSer = Anzahl * 2 + 4

                Case 10003
                    Help(3) = 5
                    AnzahlErwartetSer = Anzahl * 2 + 4

                Case 10004
                    Help(3) = 0

                Case 10005
                    Help(3) = 4

                Case 10006
                    Help(3) = 7

                Case Else
                    ReDim Preserve Help(10)
                    Help(3) = 150

                    AnzahlErwartetSer = Anzahl * 2 + 4


            End Select


            ' Same length field rule as in Read_TCP: Anzahl\2-1, not below 0, or Anzahl*16-1 for
            ' 10001 to 10003.
            L1 = Anzahl \ 2
            If DBNR = 10001 Or DBNR = 10002 Or DBNR = 10003 Then
                L1 = Anzahl * 16
            End If

            If L1 > 0 Then
                L1 = L1 - 1
            End If

            Help(4) = L1

            If DBNR >= 10000 Then
                Help(5) = HiByte(Offset)
                Help(6) = LoByte(Offset)
                Dim tmp As Int16
                tmp = U2S_INT16(CRC(Help, 7))
                Help(7) = HiByte(tmp)
                Help(8) = LoByte(tmp)
            Else
                Help(5) = HiByte(DBNR)
                Help(6) = LoByte(DBNR)

                Help(7) = HiByte(Offset)
                Help(8) = LoByte(Offset)
                Dim tmp As Int16

                tmp = U2S_INT16(CRC(Help, 9))
                Help(9) = HiByte(tmp)
                Help(10) = LoByte(tmp)
            End If

            Return Help


        Catch ex As Exception

            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Called both by the DataReceived handler and by the polling loop of GoForGold_Seriell. The
    ''' lock on SERBuffer keeps the two from interleaving appends to SerbAnzahl, and Exit Sub inside
    ''' SyncLock still releases the lock.
    ''' </summary>
    Public Sub DatenEmpfangen()

        SyncLock SERBuffer
        If Not SerialPort.IsOpen Then
            Exit Sub
        End If

        Dim LeseLaengeSer As Integer


        LeseLaengeSer = SerialPort.InBufferCount
        If LeseLaengeSer <= 0 Then
            Exit Sub
        End If
        Dim x() As Byte
        Dim i As Integer

        ReDim x(LeseLaengeSer - 1)
        x = SerialPort.Input

        If x IsNot Nothing AndAlso x.Length > 0 Then
            ' Copies only what fits behind SerbAnzahl. Any overflow beyond the 1025-byte buffer is
            ' dropped rather than raising an exception.
            Dim nSer As Integer = Max(0, Min(x.Length, Me.SERBuffer.Length - Me.SerbAnzahl))
            For i = 0 To nSer - 1
                Me.SERBuffer(Me.SerbAnzahl + i) = (x(i))
            Next

            Me.SerbAnzahl += nSer
        End If

        ReDim x(0)
        x = Nothing
        End SyncLock
    End Sub
    ''' <summary>
    ''' Runs on the port's event thread whenever data arrives, with RThreshold 1 set in
    ''' DRANETRA_INIT.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        DatenEmpfangen()

    End Sub

    'Rückmeldung von Fehlern
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        ' Port errors are reported only in debug mode. The 50 ms pause happens in every case.
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        Sleep(50)
    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub

    Public Sub Doevents()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Zeroes the first 1024 entries. The count SerbAnzahl is reset separately by the caller.
    ''' </summary>
    Public Sub LeereBuffer()
        Array.Clear(Me.SERBuffer, 0, 1024)
    End Sub


    ''' <summary>
    ''' Table-driven 16-bit checksum that starts at 0 and covers the first cbData bytes. If cbData
    ''' is 0 the result is 0, and an exception such as an index past the array returns 0 as well.
    ''' </summary>
    Public Function CRC(ByRef bData() As Byte, ByVal cbData As Integer) As UInt16

        Try


            Dim a, x, wCRC As UInt16

            '  init
            wCRC = 0

            For i As Integer = 0 To cbData - 1       'Höchstes Bit abschneiden

                ' x becomes the low byte of wCRC moved up into the high byte: bits 0 to 6 by
                ' multiplying, bit 7 through the Or with &H8000.
                x = CUShort((wCRC And &H7F) * CUShort(&H100))

                If (wCRC And &H80) <> Nothing Then
                    x = CUShort(x Or &H8000)         'High-Byte vertauschen

                End If
                ' a becomes the high byte of wCRC shifted down: bits 8 to 14 by division, bit 15
                ' through the Or with &H80, so a stays within 0 to 255.
                a = CUShort((wCRC And &H7FFE) \ &H100) 'Highbyte Right-Shift


                If wCRC And &H8000 Then
                    a = CUShort(a Or &H80)           'altes Highbit als 7. Bit dazu

                End If
                ' The new wCRC is the shifted low byte XORed with the table entry picked by the
                ' old high byte XORed with the data byte.
                wCRC = CUShort((x And &HFF00) Xor CRCTbl(a Xor bData(i)))

            Next i
            Return wCRC

        Catch ex As Exception
            Dim msg As String
            msg = ex.ToString

        End Try
    End Function
    ''' <summary>
    ''' 256 entries, indexed by a Xor bData(i), which always lies between 0 and 255.
    ''' </summary>
    Private CRCTbl() As UInt16 = New UInt16() {&H0, &H1021, &H2042, &H3063, &H4084, &H50A5, _
    &H60C6, &H70E7, &H8108, &H9129, &HA14A, &HB16B, &HC18C, &HD1AD, &HE1CE, &HF1EF, _
    &H1231, &H210, &H3273, &H2252, &H52B5, &H4294, &H72F7, &H62D6, _
    &H9339, &H8318, &HB37B, &HA35A, &HD3BD, &HC39C, &HF3FF, &HE3DE, _
    &H2462, &H3443, &H420, &H1401, &H64E6, &H74C7, &H44A4, &H5485, _
    &HA56A, &HB54B, &H8528, &H9509, &HE5EE, &HF5CF, &HC5AC, &HD58D, _
    &H3653, &H2672, &H1611, &H630, &H76D7, &H66F6, &H5695, &H46B4, _
    &HB75B, &HA77A, &H9719, &H8738, &HF7DF, &HE7FE, &HD79D, &HC7BC, _
    &H48C4, &H58E5, &H6886, &H78A7, &H840, &H1861, &H2802, &H3823, _
    &HC9CC, &HD9ED, &HE98E, &HF9AF, &H8948, &H9969, &HA90A, &HB92B, _
    &H5AF5, &H4AD4, &H7AB7, &H6A96, &H1A71, &HA50, &H3A33, &H2A12, _
    &HDBFD, &HCBDC, &HFBBF, &HEB9E, &H9B79, &H8B58, &HBB3B, &HAB1A, _
    &H6CA6, &H7C87, &H4CE4, &H5CC5, &H2C22, &H3C03, &HC60, &H1C41, _
    &HEDAE, &HFD8F, &HCDEC, &HDDCD, &HAD2A, &HBD0B, &H8D68, &H9D49, _
    &H7E97, &H6EB6, &H5ED5, &H4EF4, &H3E13, &H2E32, &H1E51, &HE70, _
    &HFF9F, &HEFBE, &HDFDD, &HCFFC, &HBF1B, &HAF3A, &H9F59, &H8F78, _
    &H9188, &H81A9, &HB1CA, &HA1EB, &HD10C, &HC12D, &HF14E, &HE16F, _
    &H1080, &HA1, &H30C2, &H20E3, &H5004, &H4025, &H7046, &H6067, _
    &H83B9, &H9398, &HA3FB, &HB3DA, &HC33D, &HD31C, &HE37F, &HF35E, _
    &H2B1, &H1290, &H22F3, &H32D2, &H4235, &H5214, &H6277, &H7256, _
    &HB5EA, &HA5CB, &H95A8, &H8589, &HF56E, &HE54F, &HD52C, &HC50D, _
    &H34E2, &H24C3, &H14A0, &H481, &H7466, &H6447, &H5424, &H4405, _
    &HA7DB, &HB7FA, &H8799, &H97B8, &HE75F, &HF77E, &HC71D, &HD73C, _
    &H26D3, &H36F2, &H691, &H16B0, &H6657, &H7676, &H4615, &H5634, _
    &HD94C, &HC96D, &HF90E, &HE92F, &H99C8, &H89E9, &HB98A, &HA9AB, _
    &H5844, &H4865, &H7806, &H6827, &H18C0, &H8E1, &H3882, &H28A3, _
    &HCB7D, &HDB5C, &HEB3F, &HFB1E, &H8BF9, &H9BD8, &HABBB, &HBB9A, _
    &H4A75, &H5A54, &H6A37, &H7A16, &HAF1, &H1AD0, &H2AB3, &H3A92, _
    &HFD2E, &HED0F, &HDD6C, &HCD4D, &HBDAA, &HAD8B, &H9DE8, &H8DC9, _
    &H7C26, &H6C07, &H5C64, &H4C45, &H3CA2, &H2C83, &H1CE0, &HCC1, _
    &HEF1F, &HFF3E, &HCF5D, &HDF7C, &HAF9B, &HBFBA, &H8FD9, &H9FF8, _
    &H6E17, &H7E36, &H4E55, &H5E74, &H2E93, &H3EB2, &HED1, &H1EF0 _
}

    ''' <summary>
    ''' Widening to Integer keeps the sign, so HiByte(-2) is 255. HiByte(1000) is 3.
    ''' </summary>
    Public Function HiByte(ByVal wParam As Int16) As Byte
        Return CByte(((wParam And &HFF00) \ &H100))


    End Function

    ''' <summary>
    ''' LoByte(1000) is 232 and LoByte(-2) is 254.
    ''' </summary>
    Public Function LoByte(ByVal wParam As Int16) As Byte


        Return CByte((wParam And &HFF&))


    End Function

End Class
