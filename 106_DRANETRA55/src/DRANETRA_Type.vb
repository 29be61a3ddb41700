' Drives a serial-line device protocol for a host that implements iDRANETRA_Status. DRANETRA_INIT
' configures and opens the port; each DRANETRA_Auftrag then copies an order from iVKKDat into
' gAuftrag and MyArray and runs GoForGold synchronously. GoForGold frames a read or write request
' with EOT, STX, ETX or ENQ and usually a BCC checksum, writes it, and polls bBuffer.
' SerialPort_DataReceived1 fills bBuffer on the port's event thread, and polling continues until a
' reply of a recognised length arrives or a timeout triggers a retry, capped per order by
' Fehlertoleranz. Results and messages go back through HostCallBack, so it and DRANETRA_INIT must
' be set up before the first order.
Option Explicit On
Imports System.Threading
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports System.timers
Imports System.Delegate
Imports System.BitConverter

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    Dim m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    Public Function DRANETRA_Beginn(ByVal KanalNR As Short, ByVal InitCom As Short, ByVal RecOwner As System.Windows.Forms.Control, ByVal RecDM As Schnittstellen.iDataManager) As Boolean


    End Function

    ''' <summary>
    ''' Must be set before the first DRANETRA_Auftrag; every result and message goes through it.
    ''' </summary>
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)

            m_DRANETRA_Status = Value
        End Set
    End Property

    Dim m_AuftragNR As Short ' Referenz zum Aufrufenden (wird zurückgegeben)
    Dim m_KanalNR As Short

    ''' <summary>
    ''' Order buffer shared with the host. Indices 0-29 hold the order header copied from iVKKDat,
    ''' and 13, 14 and 25 are rewritten with GR, PV and the finished count on every completion.
    ''' Indices 30 upward carry the data words read or to be written. With 301 slots, the
    ''' per-address paths stay in range only for Anzahl up to 271.
    ''' </summary>
    Dim MyArray(300) As Short

    Private Const Version As String = "KEB DIN660019II 1.4"

    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Opened by DRANETRA_INIT or reopened by GoForGold; its DataReceived and ErrorReceived events
    ''' are handled in this class through WithEvents and Handles clauses.
    ''' </summary>
    Public WithEvents SerialPort As New System.IO.Ports.SerialPort()
    ''' <summary>
    ''' Receive buffer. SerialPort_DataReceived1 appends to it on the port's event thread, while
    ''' GoForGold and StationDa poll it. bAnzahl is the number of bytes received since the last
    ''' LeereBuffer, and replies are recognised by that exact count.
    ''' </summary>
    Public bBuffer(1024) As Byte
    Public bAnzahl As Integer
    Dim SK_Status(255) As Short
    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer
    ''' <summary>
    ''' Empty while idle. It holds an exception message after GoForGold fails, and DRANETRA_Auftrag
    ''' accepts no new order while it is non-empty.
    ''' </summary>
    Dim Ergebnis As String
    ''' <summary>
    ''' Total sends allowed per order, iVKKInit(4) + 1. The failure counter z in GoForGold is not
    ''' reset between addresses, so this budget covers the whole order rather than each address.
    ''' </summary>
    Dim Fehlertoleranz As Integer

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim gAuftrag As Auftrag_Structure

    Dim RefNR As Short
    Dim GlbAnzahl As Short
    ''' <summary>
    ''' When True, GoForGold logs every sent and received frame through DRANETRA_Fehler with code
    ''' -2, and serial port errors are reported.
    ''' </summary>
    Dim DebugMode As Boolean

    Dim AnzahlErwarte As Short

    ''' <summary>
    ''' ASCII control codes used to frame requests and to classify replies.
    ''' </summary>
    Const STX As Byte = 2
    Const ETX As Byte = 3


    Const EOT As Byte = 4
    Const ENQ As Byte = 5
    Const ACK As Byte = 6
    Const NAK As Byte = 21

    ''' <summary>
    ''' Writes the outcome to iVKKInit(9): 0 when the port opened, 1000 for a port number outside
    ''' 1-99, 10012 for an unsupported baud code, and 1007 when opening fails or throws. iVKKInit(4)
    ''' sets the retry budget and bit 0 of iVKKInit(19) the debug flag.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        Try
            m_KanalNR = KanalNR
            ' Only bit 0 is tested: values 1 or 3 switch debug mode on, while 0 or 2 leave
            ' DebugMode as it was.
            If iVKKInit(19) And 1 Then
                DebugMode = True
            End If

            ' Fehlertoleranz belegen
            Fehlertoleranz = iVKKInit(4) + 1

            ' Example: iVKKInit(1) = 3 gives PortName "COM3". A value of 0 or 100 returns 1000
            ' before the port is touched.
            If (iVKKInit(1) < 1) Or (iVKKInit(1) > 99) Then
                iVKKInit(9) = 1000
                Exit Sub
            Else
                SerialPort.PortName = "COM" + iVKKInit(1).ToString
                ' Closing first means the baud rate and framing below are applied by a fresh Open.
                If SerialPort.IsOpen Then
                    SerialPort.Close()
                End If

                ' The code is the baud rate divided by ten, e.g. 960 selects 9600 and 11520
                ' selects 115200. Any other code sets iVKKInit(0) to 0 (CShort(False)) and
                ' iVKKInit(9) to 10012, and returns with the port closed.
                Select Case iVKKInit(5)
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
                        iVKKInit(0) = CShort(False)
                        iVKKInit(9) = 10012 ' Ungültige Baudrate
                        Exit Sub
                End Select

                ' Framing is fixed at 7 data bits, even parity and one stop bit, whatever iVKKInit
                ' holds.
                SerialPort.Parity = IO.Ports.Parity.Even
                SerialPort.DataBits = 7
                SerialPort.StopBits = IO.Ports.StopBits.One
                SerialPort.ReadBufferSize = 0
                ' Set to 0 before Open. An Open that throws or returns without opening gives 1007.
                iVKKInit(9) = 0
                SerialPort.Open()
                If Not SerialPort.IsOpen Then
                    iVKKInit(9) = 1007
                End If
            End If

        Catch ex As Exception
            iVKKInit(9) = 1007
        End Try


    End Sub

    ''' <summary>
    ''' Runs one order to completion on the caller's thread. GoForGold blocks, sleeping in 10 ms
    ''' steps, until a reply, timeout or error, so results reach the host callback before this
    ''' method returns. A call made while another is running, while Timer1 is enabled, or while
    ''' Ergebnis is non-empty is dropped without any callback.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' Per-instance re-entry guard: it is set before the acceptance checks and cleared after
        ' GoForGold returns.
        Static z As Boolean
        If z Then
            Exit Sub
        End If
        Dim typeparam As Short
        z = True
        ' Ergebnis starts as Nothing, which the VB = operator treats as equal to "", so the first
        ' order passes this check.
        If Not Timer1.Enabled And Ergebnis = "" Then
            m_AuftragNR = AuftragNR

            ' GR and PV are only echoed back into MyArray(13) and (14) on completion. Station,
            ' Offset, Anzahl, VarTyp and Auftragstyp shape the request, and GlobalName selects the
            ' status and lasterror shortcuts.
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

            ' A read (2) copies only indices 0-29, so MyArray(30) upward keeps the previous
            ' order's data until replies overwrite it. A write (3) copies all of iVKKDat, whose
            ' entries from 30 on are the values to send, so iVKKDat may have at most 301 elements.
            ' Other types copy nothing.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    For typeparam = 0 To 29
                        MyArray(typeparam) = iVKKDat(typeparam)
                    Next
                Case 3
                    For typeparam = 0 To UBound(iVKKDat)
                        MyArray(typeparam) = iVKKDat(typeparam)
                    Next
            End Select

            ' The per-order debug flag overrides the one set in DRANETRA_INIT.
            If iVKKDat(29) And 1 Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            GoForGold()

        End If
        z = False
    End Sub

    ''' <summary>
    ''' Closes the port and swallows any error from Close; iVKKInit is left unchanged.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            If SerialPort.IsOpen Then SerialPort.Close()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim byte0 As Byte
        Dim i As Integer
    End Sub

    ''' <summary>
    ''' Executes gAuftrag against the device. Type 2 reads either one value split over MyArray(31)
    ''' and (30) (VarTyp 4 or 5) or Anzahl words at consecutive addresses into MyArray from index
    ''' 30; type 3 writes the same layouts back. Each exchange clears bBuffer, writes the frame and
    ''' polls every 10 ms, with z counting failed attempts for the whole order. Timeouts, and NAKs
    ''' once retries are spent, end with DRANETRA_AuftragFertig reporting the finished count in
    ''' MyArray(25).
    ''' </summary>
    Sub GoForGold()
        Dim hex1 As String
        Dim hex2 As String
        Dim SendString As String
        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim z As Integer = 0
        Dim i3 As Integer
        Dim bEnde As Boolean
        Dim sHex As String
        Dim typeparam As Integer
        Dim rc2 As Integer
        Dim j As Integer
        Dim byte0 As Byte
        Dim s As String
        Dim index As Integer
        Dim l As Integer
        Dim byte1 As Byte
        Dim hex_value As String
        Dim l1 As Integer
        Dim hex_value1 As String
        Dim i21 As Byte
        Dim hex_value3 As String
        Dim l2 As Integer
        Dim Durchlauf As Integer
        ' Re-entry guard for GoForGold. It is cleared before each Exit Sub and in the Catch so
        ' that the next order can run.
        Static z2 As Boolean


        Dim Zeit2 As Date

        Timer1.Enabled = False


        If z2 Then
            Exit Sub
        End If
        z2 = True

        Try
            ' DRANETRA_Beenden may have closed the port; reopening uses the settings from DRANETRA_INIT.
            If Not SerialPort.IsOpen Then SerialPort.Open()

            Select Case gAuftrag.Auftragstyp
                Case 2
                    Select Case gAuftrag.GlobalName

                        ' Asks StationDa whether the station answers, stores 1 or 0 in
                        ' MyArray(30), and completes at once without a register read, echoing
                        ' Anzahl, GR and PV as every completion here does.
                        Case "status"
                            If Not StationDa(gAuftrag.Station) Then
                                MyArray(30) = 0
                            Else
                                MyArray(30) = 1
                            End If
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV

                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            z2 = False
                            Exit Sub
                        ' Completes immediately and hands back MyArray as copied from the order,
                        ' apart from the echoed fields.
                        Case "lasterror"
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            z2 = False
                            Exit Sub
                        ' statustime has no branch of its own, so it falls through to the register
                        ' read.
                        Case "statustime"
                    End Select

                    ' VarTyp 4 and 5 read one value at Offset, whose two halves land in
                    ' MyArray(31) and MyArray(30). Every other VarTyp goes straight to the
                    ' per-address loop after this Select.
                    Select Case gAuftrag.VarTyp
                        Case 5, 4
                            ' Only the last two hex digits of the station and four of the address
                            ' are kept. Example: Station 1 and Offset 0x200 give "01" and "0200",
                            ' so the frame is EOT, "01", "G1020001", ENQ and then the BCC of
                            ' "G1020001"+ENQ, which is 0x70 ('p').
                            index = gAuftrag.Offset
                            ' Aufbau des Sende-Strings
                            hex1 = Right("0" & Hex(gAuftrag.Station), 2)
                            hex2 = Right("0000" & Trim(Hex(index)), 4)


                            Dim protokoll As String
                            protokoll = ""
                            protokoll = "G1" & hex2 & "01" & Chr(ENQ)
                            SendString = Chr(EOT) & hex1 & protokoll
                            SendString = SendString & Chr(BCC(protokoll))

                            ' The debug echo skips the leading EOT and the trailing BCC. Bytes
                            ' below '0' (48) appear as their decimal code, so ENQ shows as [5].
                            If DebugMode Then
                                s = ""
                                For i = 2 To (SendString.Length - 1)
                                    If Asc(Mid(SendString, i, 1)) < 48 Then
                                        s = s & "[" & Asc(Mid(SendString, i, 1)) & "]"
                                    Else
                                        s = s & Mid(SendString, i, 1)
                                    End If
                                Next
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "sR-> " & s, -2, MyArray)
                            End If

asdf:
                            ' Retries jump back here, so every send starts with an empty buffer
                            ' and a fresh timeout.
                            LeereBuffer()

                            bEnde = False
                            Zeit2 = DateTime.Now

                            i = Zeit2.Second
                            i2 = i
                            i1 = 0
                            SerialPort.Write(SendString)
                            ' The timeout counts changes of the wall-clock second rather than
                            ' elapsed time, so two changes mean between just over one and two
                            ' seconds. Example: a send at 10.95 s and a send at 10.00 s both time
                            ' out at 12.0 s.
                            Do While bEnde = False

                                Zeit2 = DateTime.Now
                                i2 = Zeit2.Second
                                Sleep(10)
                                If i <> i2 Then

                                    i = i2
                                    i1 = i1 + 1

                                    If i1 >= 2 Then

                                        bEnde = True

                                        z = z + 1
                                        ' Example: with Fehlertoleranz 3 the request is sent three
                                        ' times, and the third timeout reports 10080 and completes
                                        ' with count 0.
                                        If z < Fehlertoleranz Then
                                            GoTo asdf
                                        Else
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR TIMEOUT " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " OFF=" & Hex(index), 10080, MyArray)
                                            bEnde = True ' Schleife abbrechen
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            MyArray(25) = 0 ' Anzahl Fertig
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub

                                        End If
                                    End If

                                End If

                                If bAnzahl > 0 Then

                                    ' A lone NAK ends the order at once with count 0 and is not
                                    ' retried.
                                    If bAnzahl = 1 Then
                                        If bBuffer(0) = NAK Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR NAK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, 10080, MyArray)
                                            bEnde = True ' Schleife abbrechen
                                            MyArray(25) = 0 ' Anzahl Fertig
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub
                                        End If
                                    End If

                                    ' A two-byte reply ending in EOT carries a status character.
                                    ' '1' or '5' resends while the budget allows; '2' or 'D'
                                    ' zeroes both result words and reports the address as not
                                    ' valid.
                                    If bAnzahl = 2 Then
                                        If bBuffer(1) = EOT Then
                                            byte0 = bBuffer(0)
                                            Select Case Chr(byte0).ToString
                                                Case "1", "5"
                                                    ' nochmal
                                                    z = z + 1
                                                    If z < Fehlertoleranz Then
                                                        GoTo asdf
                                                    Else
                                                        bEnde = True
                                                    End If
                                                Case "2", "D"
                                                    bEnde = True ' Schleife abbrechen
                                                    MyArray(30) = 0
                                                    MyArray(31) = 0
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Adress 0x" & Hex(index) & " not valid", -2, MyArray)
                                            End Select
                                        End If
                                    End If

                                    ' Logs a received frame once per distinct content, shown
                                    ' without its first byte and its last two (ETX and the byte
                                    ' after it). The Static variable keeps the last text across
                                    ' calls.
                                    If DebugMode Then
                                        If bAnzahl > 1 Then
                                            If bBuffer(bAnzahl - 2) = ETX Then

                                                Dim mem As String

                                                mem = ""
                                                Static LetzteMeldung1 As String = ""
                                                For l = 1 To (bAnzahl - 3)
                                                    If bBuffer(l) < 48 Then
                                                        mem = mem & "[" & bBuffer(l) & "]"
                                                    Else
                                                        mem = mem & Chr(bBuffer(l))
                                                    End If
                                                Next
                                                If LetzteMeldung1 <> mem Then
                                                    LetzteMeldung1 = mem
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R<- " & mem, -2, MyArray)
                                                End If
                                            End If
                                        End If
                                    End If


                                    ' A 13-byte reply holds eight hex digits at bytes 3-10: the
                                    ' first four go to MyArray(31) and the next four to
                                    ' MyArray(30). Example: "0000" and "001A" give 0 and 26.
                                    If bAnzahl = 13 Then
                                        bEnde = True

                                        Dim mem As String
                                        mem = ""

                                        mem = Chr(bBuffer(3)) & Chr(bBuffer(4)) & Chr(bBuffer(5)) & Chr(bBuffer(6))

                                        MyArray(31) = Convert.ToInt16(CInt(Val("&h" & mem)))

                                        mem = Chr(bBuffer(7)) & Chr(bBuffer(8)) & Chr(bBuffer(9)) & Chr(bBuffer(10))
                                        MyArray(30) = Convert.ToInt16(CInt(Val("&H" & mem)))

                                        MyArray(25) = gAuftrag.Anzahl

                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        Ergebnis = ""
                                        z2 = False
                                        Exit Sub
                                    End If
                                End If
                            Loop

                            ' Exit Select leaves only the VarTyp Select. When the loop ends
                            ' without Exit Sub ('2'/'D', or spent '1'/'5' retries), control goes
                            ' on into the per-address loop.
                            Exit Select
                    End Select


                    ' Reads Anzahl consecutive addresses with one short request each, storing
                    ' address Offset+i3 in MyArray(30+i3). Example: Offset 0x10 and Anzahl 3 read
                    ' 0010, 0011 and 0012 into MyArray(30), (31) and (32). An Anzahl of 0 sends
                    ' nothing.
                    For i3 = 0 To gAuftrag.Anzahl - 1
                        rc2 = gAuftrag.Offset + (i3)
                        ' Aufbau des Sende-Strings
                        hex1 = Right("0" & Hex(gAuftrag.Station), 2)
                        hex2 = Right("0000" & Trim(Hex(rc2)), 4)
                        ' The short read request has no BCC: it is EOT, station, address and ENQ.
                        SendString = Chr(EOT) & hex1 & hex2 & Chr(ENQ)

                        If DebugMode Then
                            sHex = ""

                            For typeparam = 2 To (SendString.Length - 1)
                                If Asc(Mid(SendString, typeparam, 1)) < 48 Then
                                    sHex = sHex & "[" & Asc(Mid(SendString, typeparam, 1)) & "]"
                                Else
                                    sHex = sHex & Mid(SendString, typeparam, 1)
                                End If
                            Next

                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R-> " & sHex, -2, MyArray)
                        End If

fgh:
                        LeereBuffer()

                        bEnde = False
                        Zeit2 = DateTime.Now

                        i = Zeit2.Second
                        i2 = i
                        i1 = 0
                        SerialPort.Write(SendString)
                        Do While bEnde = False

                            Zeit2 = DateTime.Now
                            i2 = Zeit2.Second
                            Sleep(10)
                            If i <> i2 Then

                                i = i2
                                i1 = i1 + 1

                                If i1 >= 2 Then

                                    bEnde = True

                                    z = z + 1
                                    If z < Fehlertoleranz Then
                                        GoTo fgh
                                    Else
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR TIMEOUT " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " OFF=" & Hex(rc2), 10080, MyArray)
                                        bEnde = True ' Schleife abbrechen
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        ' On a timeout the host learns how many addresses were
                                        ' already read; MyArray(30+i3) onward keep their old
                                        ' values.
                                        If i3 > 0 Then
                                            MyArray(25) = CShort(i3)
                                        Else
                                            MyArray(25) = 0 ' Anzahl Fertig
                                        End If
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        Ergebnis = ""
                                        z2 = False
                                        Exit Sub

                                    End If
                                End If

                            End If

                            If bAnzahl > 0 Then

                                ' A NAK completes with count 0 even when earlier addresses were
                                ' already read.
                                If bAnzahl = 1 Then
                                    If bBuffer(0) = NAK Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR NAK " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString, 10080, MyArray)
                                        bEnde = True ' Schleife abbrechen
                                        MyArray(25) = 0 ' Anzahl Fertig
                                        MyArray(13) = gAuftrag.GR
                                        MyArray(14) = gAuftrag.PV
                                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                        Ergebnis = ""
                                        z2 = False
                                        Exit Sub
                                    End If
                                End If

                                If bAnzahl = 2 Then
                                    If bBuffer(1) = EOT Then
                                        byte1 = bBuffer(0)
                                        Select Case Chr(byte1).ToString
                                            Case "1", "5"
                                                ' nochmal
                                                z = z + 1
                                                If z < Fehlertoleranz Then
                                                    GoTo fgh
                                                Else
                                                    bEnde = True
                                                End If
                                            ' Only the current slot is zeroed and the loop moves
                                            ' on to the next address; the order still reports the
                                            ' full Anzahl at the end.
                                            Case "2", "D"
                                                bEnde = True ' Schleife abbrechen
                                                MyArray(30 + i3) = 0
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Adress 0x" & Hex(rc2) & " not valid", -2, MyArray)
                                        End Select
                                    End If
                                End If

                                If DebugMode Then
                                    If bAnzahl > 1 Then
                                        If bBuffer(bAnzahl - 2) = ETX Then

                                            Dim mem As String

                                            mem = ""
                                            Static LetzteMeldung2 As String = ""
                                            For l1 = 1 To (bAnzahl - 3)
                                                If bBuffer(l1) < 48 Then
                                                    mem = mem & "[" & bBuffer(l1) & "]"
                                                Else
                                                    mem = mem & Chr(bBuffer(l1))
                                                End If
                                            Next

                                            If LetzteMeldung2 <> mem Then
                                                LetzteMeldung2 = mem
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R<- " & mem, -2, MyArray)
                                            End If

                                        End If
                                    End If
                                End If


                                ' An 11-byte reply carries the word as four hex digits at bytes
                                ' 5-8, so "00FF" stores 255 in MyArray(30+i3).
                                If bAnzahl = 11 Then
                                    bEnde = True

                                    Dim mem As String
                                    mem = ""
                                    mem = Chr(bBuffer(5)) & Chr(bBuffer(6)) & Chr(bBuffer(7)) & Chr(bBuffer(8))
                                    MyArray(30 + i3) = CShort("&H" & mem)
                                End If

                            End If

                        Loop
                    Next

                    ' Success is reported with the full Anzahl even if some addresses were marked
                    ' invalid or ran out of '1'/'5' retries.
                    MyArray(25) = gAuftrag.Anzahl ' Anzahl Fertig
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV

                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Ergebnis = ""
                    z2 = False
                    Exit Sub

                ' Writes. The status-type names complete at once without touching the device.
                Case 3
                    Select Case gAuftrag.GlobalName
                        Case "status", "lasterror", "statustime"
                            MyArray(25) = gAuftrag.Anzahl ' Anzahl Fertig
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            z2 = False
                            Exit Sub
                        Case Else
                    End Select

                    Select Case gAuftrag.VarTyp
                        Case 5, 4

                            ' The value is MyArray(31) followed by MyArray(30), four hex digits
                            ' each. Example: 1 and 0x2000 give "00012000", and a negative word
                            ' such as -1 becomes "FFFF".
                            index = gAuftrag.Offset

                            ' Aufbau des Sende-Strings
                            hex1 = Right("0" & Hex(gAuftrag.Station), 2)
                            hex2 = Right("0000" & Trim(Hex(index)), 4)
                            ' Dritter Auftrag muss neu konditioniert werden (Umwandeln in Hex-
                            ' konvertieren nach ASCII) 
                            hex_value = Right("0000" & Trim(Hex(MyArray(31))), 4) & Right("0000" & Trim(Hex(MyArray(30))), 4)


                            ' Aufbau des Sende-Strings
                            Dim protokoll As String
                            ' The frame is EOT, station, STX, "G2", address, value, "01", ETX,
                            ' BCC. The BCC covers the text from "G2" through ETX only.
                            protokoll = "G2" & hex2 & hex_value & "01" & Chr(ETX)
                            SendString = Chr(EOT) & hex1 & Chr(STX) & protokoll
                            SendString = SendString & Chr(BCC(protokoll))

                            ' Durchlauf numbers the sends in the debug log and advances only when
                            ' DebugMode is on.
                            Durchlauf = 0

adasdf:
                            LeereBuffer()

                            If DebugMode Then
                                sHex = ""
                                For typeparam = 1 To (SendString.Length)
                                    If Asc(Mid(SendString, typeparam, 1)) < 48 Then
                                        sHex = sHex & "[" & Asc(Mid(SendString, typeparam, 1)) & "]"
                                    Else
                                        sHex = sHex & Mid(SendString, typeparam, 1)
                                    End If
                                Next
                                Durchlauf = Durchlauf + 1
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Durchlauf.ToString & "dW-> " & sHex, -2, MyArray)
                            End If

                            bEnde = False
                            Zeit2 = DateTime.Now

                            i = Zeit2.Second
                            i2 = i
                            i1 = 0
                            SerialPort.Write(SendString)
                            ' Writes wait for three second-changes (two to three seconds), and
                            ' each timeout is reported with code 10180 before the retry check.
                            Do While bEnde = False

                                Zeit2 = DateTime.Now
                                i2 = Zeit2.Second
                                Sleep(10)
                                If i <> i2 Then

                                    i = i2
                                    i1 = i1 + 1

                                    If i1 >= 3 Then

                                        bEnde = True

                                        z = z + 1
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write ERROR TIMEOUT ", 10180, MyArray)

                                        If z < Fehlertoleranz Then
                                            GoTo adasdf
                                        Else
                                            bEnde = True ' Schleife abbrechen
                                            MyArray(25) = 0 ' Anzahl Fertig
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub
                                        End If
                                    End If

                                End If

                                If bAnzahl >= 1 Then

                                    ' EOT with '4' only logs write protection; the wait goes on
                                    ' until more bytes arrive or the timeout hits. An ACK as the
                                    ' second of two bytes is success.
                                    If bAnzahl = 2 Then
                                        If bBuffer(1) = EOT Then
                                            byte0 = bBuffer(0)
                                            Select Case Chr(byte0).ToString
                                                Case "4"
                                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Adress 0x" & Hex(index) & " Write protected", -2, MyArray)
                                            End Select
                                        End If
                                        If bBuffer(1) = ACK Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write OK", 0, MyArray)
                                            MyArray(25) = gAuftrag.Anzahl ' Anzahl Fertig
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub
                                        End If
                                    End If
                                    ' Any three-byte reply completes with count 0. A NAK as the
                                    ' third byte also logs the middle byte's value.
                                    If bAnzahl = 3 Then
                                        If bBuffer(2) = NAK Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR NAK [" & bBuffer(1).ToString & "]", 10080, MyArray)

                                            MyArray(25) = 0 ' Anzahl Fertig
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub
                                        Else
                                            MyArray(25) = 0 ' Anzahl Fertig
                                            MyArray(13) = gAuftrag.GR
                                            MyArray(14) = gAuftrag.PV
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                            Ergebnis = ""
                                            z2 = False
                                            Exit Sub
                                        End If
                                    End If

                                End If

                            Loop

                            MyArray(25) = gAuftrag.Anzahl ' Anzahl Fertig
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            z2 = False

                        ' Other VarTyp values write Anzahl words with one frame per address: EOT,
                        ' station, STX, four-digit address, four-digit value, ETX, and a BCC over
                        ' address, value and ETX. Example: Offset 0x20 with MyArray(30) = 5 sends
                        ' address "0020" and value "0005".
                        Case Else


                            ' Anzahl wenn Mehrstelligkeit
                            For i3 = 0 To gAuftrag.Anzahl - 1
                                rc2 = gAuftrag.Offset + (i3)

                                hex1 = Right("0" & Hex(gAuftrag.Station), 2)
                                hex2 = Right("0000" & Trim(Hex(rc2)), 4)
                                ' Each word is written as its own four hex digits, so a negative
                                ' short such as -2 becomes "FFFE".
                                hex_value3 = Right("0000" & Trim(Hex(MyArray(30 + i3))), 4)

                                ' Aufbau des Sende-Strings
                                ' s.h. KEB Protokoll Seite 19 Ausnahme: steht hier unterschiedlich
                                ' immer gleicher Wert

                                i21 = BCC(hex2 & hex_value3 & Chr(ETX))

                                ' je Parameter können immer mehrere Subparameter für R/W möglich
                                SendString = Chr(EOT) & hex1 & Chr(STX) & hex2 & hex_value3 & Chr(ETX) & Chr(i21)


afsf:
                                LeereBuffer()

                                bEnde = False
                                Zeit2 = DateTime.Now

                                i = Zeit2.Second
                                i2 = i
                                i1 = 0

                                If DebugMode Then
                                    sHex = ""
                                    For l2 = 2 To SendString.Length - 1
                                        If Asc(Mid(SendString, l2, 1)) < 48 Then
                                            sHex = sHex & "[" & Asc(Mid(SendString, l2, 1)) & "]"
                                        Else
                                            sHex = sHex & Mid(SendString, l2, 1)
                                        End If
                                    Next

                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W-> " & sHex, -2, MyArray)
                                End If

                                SerialPort.Write(SendString)
                                Do While bEnde = False

                                    Zeit2 = DateTime.Now
                                    i2 = Zeit2.Second
                                    Sleep(10)
                                    If i <> i2 Then

                                        i = i2
                                        i1 = i1 + 1

                                        If i1 >= 3 Then

                                            bEnde = True

                                            z = z + 1
                                            If z < Fehlertoleranz Then
                                                GoTo afsf 'Bitte nochmal senden
                                            Else

                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write ERROR TIMEOUT ", 10180, MyArray)
                                                bEnde = True ' Schleife abbrechen
                                                MyArray(25) = 0 ' Anzahl Fertig
                                                MyArray(13) = gAuftrag.GR
                                                MyArray(14) = gAuftrag.PV
                                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                Ergebnis = ""
                                                z2 = False
                                                Exit Sub
                                            End If
                                        End If

                                    End If

                                    ' Any received byte ends the wait at the first poll that sees
                                    ' it, so the reply is judged on whatever has arrived by then.
                                    ' Only ACK as the first byte counts as success. Anything else,
                                    ' including the write-protect EOT pair, is reported as NAK and
                                    ' resent against the shared budget.
                                    If bAnzahl >= 1 Then

                                        If bAnzahl = 2 Then
                                            If bBuffer(1) = EOT Then
                                                byte1 = bBuffer(0)
                                                Select Case Chr(byte1).ToString
                                                    Case "4"
                                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Adress 0x" & Hex(rc2) & " Write protected", -2, MyArray)
                                                End Select
                                            End If
                                        End If

                                        bEnde = True

                                        If bBuffer(0) = ACK Then
                                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write OK", 0, MyArray)
                                        Else
                                            If bAnzahl = 3 Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR NAK [" & bBuffer(1).ToString & "]", 10080, MyArray)
                                            Else
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "ERROR NAK ", 10080, MyArray)
                                            End If
                                            z = z + 1
                                            If z < Fehlertoleranz Then
                                                GoTo afsf 'Bitte nochmal senden
                                            Else

                                                MyArray(25) = 0 ' Anzahl Fertig
                                                MyArray(13) = gAuftrag.GR
                                                MyArray(14) = gAuftrag.PV
                                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                                Ergebnis = ""
                                                z2 = False
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                Loop
                            Next

                            ' Reached only after each address was acknowledged, so the full Anzahl
                            ' is reported.
                            MyArray(25) = gAuftrag.Anzahl ' Anzahl Fertig
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Ergebnis = ""
                            z2 = False

                    End Select
                ' Unknown order types end without any callback to the host.
                Case Else
                    z2 = False
                    Exit Sub
            End Select

        Catch ex As Exception
            ' The host gets only DRANETRA_Fehler with code 10009 and no DRANETRA_AuftragFertig. The text
            ' kept in Ergebnis blocks later orders in DRANETRA_Auftrag.
            Ergebnis = ex.Message
            z2 = False

            Dim a As Short
            a = CShort(9)
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, CShort(10000 + a), MyArray)
            Exit Sub
        End Try

        z2 = False
        Ergebnis = ""
    End Sub


    ''' <summary>
    ''' Combines Byte1 as the high byte and Byte2 as the low byte on a little-endian host, e.g.
    ''' B2I(&amp;H12, &amp;H34) = &amp;H1234 = 4660. cTmp has three elements, of which ToInt16 reads
    ''' the first two.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim cTmp(2) As Byte
        Dim iTmp As Short
        cTmp(0) = Byte2
        cTmp(1) = Byte1
        iTmp = BitConverter.ToInt16(cTmp, 0)
        Return iTmp
    End Function
    ''' <summary>
    ''' Splits iWert into the bytes BitConverter.GetBytes returns, replacing the ReDim array. On a
    ''' little-endian host bWert1 is the low byte, so &amp;H1234 gives bWert1 = &amp;H34 and bWert2
    ''' = &amp;H12, the reverse of B2I's argument order.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim cTmp() As Byte
        ReDim cTmp(2)
        cTmp = BitConverter.GetBytes(iWert)
        bWert1 = cTmp(0)
        bWert2 = cTmp(1)

    End Sub
    ''' <summary>
    ''' XORs the character codes of Instring and lifts results below 32 by 32, so the checksum is
    ''' never a control byte such as STX, ETX, EOT, ENQ, ACK or NAK. Example: "AB" gives &amp;H41
    ''' Xor &amp;H42 = 3, which is sent as 35 ('#'). Callers pass only the text after the station or
    ''' STX, never the leading EOT.
    ''' </summary>
    Public Function BCC(ByVal Instring As String) As Byte
        Dim Bytex As Byte
        Dim strpos As Integer
        ' Lokale Definitionen

        On Error Resume Next
        Bytex = 0
        For strpos = 1 To Len(Instring)
            Bytex = Bytex Xor CByte(Asc(Mid(Instring, strpos, 1)))
        Next
        If CInt(Bytex) < 32 Then
            Bytex = Bytex + CByte(32)
        End If

        Return Bytex
    End Function

    ''' <summary>
    ''' Pads to at least two hex digits but never truncates: 5 gives "05" and 300 gives "12C".
    ''' </summary>
    Public Function ByteToHex(ByVal b As Integer) As String
        Dim s As String
        ' Lokale Definitionen

        On Error Resume Next
        s = Hex(b)
        If Len(s) < 2 Then
            s = "0" & s
        End If
        Return s
    End Function
    ''' <summary>
    ''' Blocks the calling thread. GoForGold's polling relies on the receive handler filling bBuffer
    ''' from the port's own event thread in the meantime.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)

        Threading.Thread.Sleep(ms)


    End Sub

    Public Sub Doevents()

        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Clears indices 0-1023 and resets the count. This must precede each send because replies are
    ''' recognised by their exact byte count.
    ''' </summary>
    Public Sub LeereBuffer()
        System.Array.Clear(bBuffer, 0, 1024)

        bAnzahl = 0
    End Sub

    ''' <summary>
    ''' Hooks Timer1.Tick with AddHandler; the SerialPort events are wired through their Handles
    ''' clauses instead.
    ''' </summary>
    Public Sub New()
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub

    ''' <summary>
    ''' Sends EOT, the two-digit station and ENQ (station 10 gives "0A"), then busy-waits without
    ''' sleeping until any byte arrives or two second-changes pass. Returns True only when the first
    ''' byte is ACK. No reply or an exception returns False, and a non-ACK reply reaches the end of
    ''' the function, whose default result is False.
    ''' </summary>
    Public Function StationDa(ByVal StationNR As Integer) As Boolean
        ' Abfrage, ob Station am Bus verfügbar
        Dim s As String
        Dim z As Integer
        Dim i As Integer

        Dim i1 As Integer
        Dim i2 As Integer

        Dim Zeit2 As Date
        Dim bEnde As Boolean

        Try
            s = Chr(4) & Right("0" & Hex(StationNR), 2) & Chr(5)

            LeereBuffer()
            SerialPort.Write(s)

            Zeit2 = DateTime.Now

            i = Zeit2.Second
            i2 = i
            i1 = 0
            bEnde = False
            Do While bEnde = False

                Zeit2 = DateTime.Now
                i2 = Zeit2.Second

                If i <> i2 Then

                    i = i2
                    i1 = i1 + 1

                    If i1 >= 2 Then

                        bEnde = True
                    End If

                End If

                If bAnzahl > 0 Then
                    bEnde = True
                End If

            Loop

            If bAnzahl > 0 Then

                If bBuffer(0) = ACK Then
                    Return True
                End If

            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Appends every available byte to bBuffer at the current bAnzahl, then raises bAnzahl by the
    ''' number of bytes. A reply split across several events is therefore joined here, and the count
    ''' grows only after the bytes are copied.
    ''' </summary>
    Private Sub SerialPort_DataReceived1(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        Dim bAnzahl1 As Integer

        Dim Bytes(), Datum As Byte
        Dim i As Integer
        If SerialPort.IsOpen = False Then Exit Sub

        Dim anzahl As Integer

        anzahl = SerialPort.BytesToRead
        Bytes = New Byte(anzahl - 1) {}

        If anzahl = 0 Then
            GoTo raus
        Else

            bAnzahl1 = SerialPort.Read(Bytes, 0, anzahl)
            If bAnzahl1 > 0 Then

                If Bytes.Length > 1 Then
                    bAnzahl = bAnzahl
                End If


                For i = 0 To (Bytes.Length - 1)
                    Try
                        Datum = CByte(Bytes(i))
                        bBuffer(bAnzahl + i) = Datum
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next

                bAnzahl = bAnzahl + Bytes.Length
            End If

        End If
raus:
    End Sub

    ''' <summary>
    ''' Port errors are reported only in debug mode, with code 0 and the event type appended
    ''' directly to "Serial Port". The handler then pauses its event thread for 50 ms.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & e.EventType.ToString, 0, MyArray)
        Sleep(50)
    End Sub


    ''' <summary>
    ''' Fields mirror the iVKKDat indices read in DRANETRA_Auftrag; Auftragstyp 2 reads, 3 writes.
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

End Class
