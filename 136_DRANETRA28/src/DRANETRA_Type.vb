' Drives a serial-line temperature controller for a host that hands over orders as Short arrays
' and gets results back through the iDRANETRA_Status callback. DRANETRA_INIT configures and opens
' the port from iVKKInit and sends two setup commands. Each DRANETRA_Auftrag copies the order into
' gAuftrag and MyArray and runs GoForGold synchronously. GoForGold adds a station prefix, builds
' the command with sAnfrage or sWrite, drains stale input, sends, then polls Buffer until a
' CRLF-terminated reply arrives or the wait times out; SerialPort_DataReceived fills Buffer under
' BufferLock. The reply is parsed into MyArray from index 30 on and reported with
' DRANETRA_AuftragFertig, or an error code goes to DRANETRA_Fehler.
Imports System.Threading

Imports OpenNETCF.IO.Serial


Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Host callback target set through HostCallBack. GoForGold, LeereBuffer and Seriell_Output
    ''' call it without a Nothing check, so it must be assigned before DRANETRA_INIT or any order.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status

    ''' <summary>
    ''' A 301-element exchange array passed with every callback. DRANETRA_Auftrag copies the whole
    ''' order array into it, indices 13, 14 and 25 are echoed back from gAuftrag, and read results
    ''' land from index 30 on.
    ''' </summary>
    Dim MyArray(300) As Short

    ''' <summary>
    ''' Declared WithEvents because the Handles clauses below attach SerialPort_DataReceived and
    ''' SerialPort_OnError to its events.
    ''' </summary>
    Public WithEvents SerialPort As New Port("COM1")


    ''' <summary>
    ''' Snapshot of the current order taken from iVKKDat. GoForGold chooses the command from
    ''' Station, Datenbereich and Auftragstyp, and echoes GR, PV and Anzahl back to the host.
    ''' </summary>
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

        '20080227
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure

    ''' <summary>
    ''' Order number, handed back unchanged with DRANETRA_AuftragFertig.
    ''' </summary>
    Dim m_AuftragNR As Short

    Const Version As String = "Hottinger V1.12 "
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every callback.
    ''' </summary>
    Private m_KanalNR As Short

    Dim SK_Status(255) As Short

    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Integer

    Private Ergebnis As String
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' Becomes True after a Datenbereich 256 order has been sent. From then on GoForGold stops
    ''' transmitting and only waits for data the device sends by itself; nothing in the class sets
    ''' it back to False.
    ''' </summary>
    Dim ModusEvent As Boolean


    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim DebugMode As Boolean

    Dim SPB As Short
    Dim Fehlertoleranz As Short

    Dim Baudrate As String
    ''' <summary>
    ''' IsRunning guards GoForGold and BinNochDran guards DRANETRA_Auftrag. A call that arrives
    ''' while either flag is set returns at once with no callback, so such orders are dropped rather
    ''' than queued.
    ''' </summary>
    Dim IsRunning As Boolean
    Dim BinNochDran As Boolean

    Dim TT0 As Long
    Dim TT1 As Long
    Dim TT2 As Long
    Dim TT3 As Long

    Dim DLE As String = Chr(&H10)
    Dim STX As String = Chr(&H2)
    Dim ETX As String = Chr(&H3)
    Dim NAK As String = Chr(&H15)

    Dim SollAnzahl As Integer
    Dim STACKBUFFER As String

    Const SocketTyp As Integer = 0
    Dim Verbindungshandle As Integer

    ''' <summary>
    ''' Receive text. SerialPort_DataReceived appends to it, and GoForGold cuts and trims it. Edits
    ''' made under BufferLock keep the event handler from appending in the middle of an edit.
    ''' </summary>
    Public Buffer As String 'Empfangsbuffer
    Private ReadOnly BufferLock As New Object

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try

            m_KanalNR = KanalNR

            ' Bit 0 of iVKKInit(19) turns debug messages on. Here it is only ever set, while
            ' DRANETRA_Auftrag sets or clears it per order from iVKKDat(29).
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If

            ' iVKKInit(9) is the result code: 0 on success, 1000 for a port number outside 1 to
            ' 99, and 1007 when opening fails or anything throws.
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, MyArray)

            'ComPortNR: >1 und <99? 
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then
                iVKKInit(9) = 1000
                Exit Sub
            End If

            ' Builds a name such as COM3: for iVKKInit(1) = 3. A port that is already open is
            ' closed so that the settings below take effect on the following Open.
            Me.SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
            If Me.SerialPort.IsOpen Then
                Me.SerialPort.Close()
            End If


            'Baudrate:
            Select Case iVKKInit(5)
                Case 11
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 1440
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_38400
                Case Else
                    Me.SerialPort.Settings.BaudRate = BaudRates.CBR_9600
            End Select

            'Parity:
            If iVKKInit(6) And 4 Then
                If iVKKInit(6) And 8 Then
                    Me.SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.odd
                Else
                    Me.SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.even
                End If
            Else
                Me.SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.none
            End If

            'Bytesize:
            If (iVKKInit(6) And 1) Then
                Me.SerialPort.Settings.ByteSize = 7
            Else
                Me.SerialPort.Settings.ByteSize = 8
            End If

            'Stoppbits:
            If iVKKInit(6) And 2 Then
                Me.SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.two
            Else
                Me.SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.one
            End If

            ' InputLen 0 lets Input return every pending byte, and RThreshold 1 raises
            ' DataReceived as soon as a byte arrives; SerialPort_DataReceived depends on both to
            ' fill Buffer.
            Me.SerialPort.InputLen = 0
            Me.SerialPort.RThreshold = 1
            Me.SerialPort.SThreshold = 0
            Me.SerialPort.DetailedSettings.RTSControl = RTSControlFlows.enable

            Me.SerialPort.Open()

            ' A failed open sets 1007 but does not return. Seriell_Output below then finds the
            ' port closed and reports this through the callback.
            If Not Me.SerialPort.IsOpen Then
                iVKKInit(9) = 1007
            End If

            Fehlertoleranz = iVKKInit(4) + 1

            Buffer = ""

            'Initialisierung der Temperaturreglers
            Seriell_Output("TEX172;")
            System.Threading.Thread.Sleep(100)
            Seriell_Output("ACL0;")
            System.Threading.Thread.Sleep(100)

            ' Resets the code to 0 only when the port is open, so a 1007 set above is kept.
            If Me.SerialPort.IsOpen Then iVKKInit(9) = 0

        Catch
            iVKKInit(9) = 1007
        End Try

    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        If BinNochDran Then
            Exit Sub
        End If

        BinNochDran = True

        If (iVKKDat(29) And 1) Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        ' A new order is taken only when Timer1 is off and the class-level Ergebnis is empty.
        ' GoForGold turns the timer off and clears Ergebnis when it leaves normally or through its
        ' Catch.
        If Not Timer1.Enabled And Ergebnis = "" Then

            m_AuftragNR = AuftragNR

            ' Order array layout: 1 order type, 13 GR, 14 PV, 15 variable type, 22 station, 23
            ' data area, 24 offset, 25 count. Write data at 30 and 31 reaches sWrite through
            ' MyArray.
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

            Dim i As Short
            ' Copies every element, so UBound(iVKKDat) must not exceed 300, the upper bound of
            ' MyArray.
            For i = 0 To UBound(iVKKDat)
                MyArray(i) = iVKKDat(i)
            Next
            ' Runs synchronously, so the order has finished or failed, and its callback has been
            ' sent, before this call returns.
            GoForGold()
            TT0 = Environment.TickCount
        End If

        BinNochDran = False
    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            SerialPort.Close()
        Catch
        End Try

    End Sub

    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub GoForGold()
        Static CNT As Integer

        CNT = CNT + 1
        If CNT > 32000 Then CNT = 0 '>Counter darf nicht zu lahg werden 

        Timer1.Enabled = False
        TT1 = Environment.TickCount

        If IsRunning Then
            Exit Sub
        Else
            IsRunning = True
        End If

        Dim Bytes(10240) As Byte

        Dim HostString As String
        Dim SendenString As String
        Dim z As Integer = 1 'Zeiger auf gARows 
        Dim IntResult As Integer

        Dim sFuehrendeNull As String

        Try
            Dim Ergebnis As String

            '00_SK;
            sFuehrendeNull = Right("00" & gAuftrag.Station.ToString, 2)
            HostString = "S" & sFuehrendeNull & ";"

            ' Only order types 2 (read) and 3 (write) build a command. For any other type
            ' SendenString stays Nothing and only the station prefix is sent.
            Select Case gAuftrag.Auftragstyp
                Case 2
                    SendenString = sAnfrage(gAuftrag.Datenbereich)

                Case 3
                    ' Write data comes from MyArray(30) and MyArray(31), copied from iVKKDat by
                    ' DRANETRA_Auftrag.
                    SendenString = sWrite(gAuftrag.Datenbereich, MyArray(30), MyArray(31))

            End Select

            ' Discards bytes still left from earlier traffic, so the reply read below belongs to
            ' this command.
            LeereBuffer()

            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Sending..." & HostString & SendenString, 0, MyArray)
            End If


            ' Datenbereich 256 sends the MSV?(0) command. After that ModusEvent stays True, and
            ' later orders skip sending and only wait for data the device pushes.
            If Not ModusEvent Then
                Seriell_Output(HostString & SendenString)
                If gAuftrag.Datenbereich = 256 Then
                    'Ich setze den Event des comports...
                    ModusEvent = True
                End If
            End If

            ' Returns once Buffer ends in CRLF or after about two to three seconds. The outcome is
            ' judged only from what Buffer holds.
            WarteNachricht()

            ' A question mark anywhere in the reply counts as a device error and is reported as
            ' 10060 without parsing; this also covers error replies to write orders.
            If InStr(1, Buffer, "?") > 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10060, MyArray)
                IsRunning = False   'Versendung einzite Fehlermeldung
                Exit Sub
            End If

            If Len(Buffer) > 0 Then
                ' Data area 0 expects two reply lines, and the text up to the first CR is dropped.
                ' For example, 12 CR LF 34 CR LF has CR at position 3, so Right keeps 8 - 3 = 5
                ' characters (LF 34 CR LF); the Trim further down removes the leading LF.
                If gAuftrag.Datenbereich = 0 Then
                    SyncLock BufferLock
                        If InStr(1, Buffer, vbCrLf) > 0 Then
                            Buffer = Right(Buffer, Len(Buffer) - InStr(1, Buffer, vbCrLf))
                        End If
                    End SyncLock

                    If Not ModusEvent Then  'Wenn Ich im Host-modus arbeite, dann Event benutzen
                        WarteNachricht()  'weil ja ein zweiter Wert kommt (Hostadresse)
                    End If

                End If

                SyncLock BufferLock
                    ' Keeps only the first line, so any later or partial lines are ignored.
                    If InStr(1, Buffer, vbCrLf) > 0 Then  '20080207
                        Buffer = Left(Buffer, InStr(1, Buffer, vbCrLf) - 1)
                    End If
                End SyncLock

                Select Case gAuftrag.Auftragstyp

                    Case 2
                        If Buffer.Length > 0 Then

                            TT2 = Environment.TickCount

                            ' Echoes count, GR and PV from the order so the host can match the
                            ' result to it.
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV

                            SyncLock BufferLock
                                Buffer = Buffer.Trim

                                ' Trim also removes the LF left by the data area 0 step. A reply
                                ' of only blanks becomes 0, so CLng does not fail on it.
                                If Buffer.Length = 0 Then Buffer = "0"
                            End SyncLock

                            Select Case gAuftrag.Datenbereich
                                Case 0, 5, 10       'Komplette SK-Kofi
                                    ' Parses the reply as a number and, on a little-endian
                                    ' platform, splits it into the low word MyArray(30) and the
                                    ' high word MyArray(31). For example, 70000 = &H11170 gives
                                    ' 4464 and 1. Non-numeric text, or a value outside the Int32
                                    ' range, throws and is reported as 10009 by the Catch.
                                    Int32ToInt16(CLng(Buffer), MyArray(30), MyArray(31))

                                Case 1, 2, 3, 6, 7, 9, 11, 12, 13, 255        'Werte Longwert speichern

                                    Int32ToInt16(CLng(Buffer), MyArray(30), MyArray(31))

                                Case 254

                                    SyncLock BufferLock
                                        ' Pads with spaces, or cuts, to exactly two characters per
                                        ' requested word.
                                        Buffer = Left(Buffer & Space(gAuftrag.Anzahl * 2), gAuftrag.Anzahl * 2)
                                    End SyncLock

                                    Dim s As Integer
                                    Dim sa(Buffer.Length) As Char
                                    Dim b(Buffer.Length) As Byte

                                    sa = Buffer.ToCharArray
                                    ' ASCII encoding turns any non-ASCII character into a
                                    ' question-mark byte, so every byte is at most &H7F.
                                    b = System.Text.Encoding.ASCII.GetBytes(sa)

                                    For s = 0 To gAuftrag.Anzahl - 1
                                        ' Packs two characters into one word, the first in the
                                        ' high byte: AB gives &H4142 = 16706.
                                        MyArray(30 + s) = Val("&H" & Right("00" & Hex(b(s * 2)), 2) & Right("00" & Hex(b(s * 2 + 1)), 2))
                                    Next

                            End Select

                        Else
                            ' Buffer was empty after the cut at the first CRLF, as with a reply
                            ' that starts with CRLF; this is reported as 10080.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10080, MyArray)
                            IsRunning = False   'Versendung einzite Fehlermeldung

                            Exit Sub

                        End If


                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        IsRunning = False
                        TT3 = Environment.TickCount
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, gAuftrag.Anzahl.ToString & "/" & ((TT3 - TT0) / 1000).ToString & " sec", 0, MyArray)

                        Buffer = ""
                        Exit Sub

                    ' A write order counts as done on any reply without a question mark; the reply
                    ' text is not checked further.
                    Case 3  'Write
                        '20081129 wenn der Returinstring etwa lautet: ?14, dann ist es ein Fehler   
                        '     Das sollte abgedeckt sein.
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        IsRunning = False
                        Exit Sub

                        'Test bei 17.02.2007
                    Case Else

                End Select

            Else
                ' Nothing arrived before WarteNachricht gave up, so this is reported as 10070.
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Ergebnis, 10070, MyArray)
                IsRunning = False   'Versendung einzite Fehlermeldung
                Exit Sub

            End If

        Catch ex As Exception

            Ergebnis = ex.Message
            IsRunning = False   'Versendung einzite Fehlermeldung
            Ergebnis = ""

            Dim Fehlercode As Short = 9

            ' Every exception in sending, parsing or callbacks ends here as 10009 (10000 plus
            ' Fehlercode). z1 is never assigned in this class, so the message starts with 0.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + Fehlercode, MyArray)

            Exit Sub

        End Try

        ' Reached for order types other than 2 and 3 that got a non-empty reply; no callback is
        ' made in that case.
        IsRunning = False   'Versendung einzite Fehlermeldung
        Ergebnis = ""
    End Sub

    ''' <summary>
    ''' Joins two bytes with Byte1 as the high byte on a little-endian platform: B2I(&amp;H12,
    ''' &amp;H34) = &amp;H1234 = 4660.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short

        Dim ByteArray(2) As Byte
        Dim ret As Short

        ByteArray(0) = Byte2
        ByteArray(1) = Byte1
        ret = BitConverter.ToInt16(ByteArray, 0)

        Return ret

    End Function

    ''' <summary>
    ''' Reverses B2I's byte order: on a little-endian platform bWert1 gets the low byte and bWert2
    ''' the high byte.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim ByteArray(2) As Byte
        ByteArray = BitConverter.GetBytes(iWert)

        bWert1 = ByteArray(0)
        bWert2 = ByteArray(1)
    End Sub


    ''' <summary>
    ''' Any exception is swallowed, which leaves w1 and w2 unchanged.
    ''' </summary>
    Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim b(3) As Byte
            b = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(b, 0)
            w2 = BitConverter.ToInt16(b, 2)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads everything the port currently holds and throws it away by clearing Buffer, all under
    ''' BufferLock so DataReceived cannot append in between. A closed port is reported as 10000.
    ''' </summary>
    Sub LeereBuffer()
        Buffer = ""
        If Not SerialPort.IsOpen Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "comport not open", 10000, MyArray)
            Exit Sub
        Else
            SyncLock BufferLock
                Dim x() As Byte
                ReDim x(Me.SerialPort.InBufferCount - 1)

                x = Me.SerialPort.Input

                If x.Length > 0 Then Buffer = Buffer & System.Text.Encoding.Default.GetString(x, 0, x.Length)
                Buffer = ""
            End SyncLock
        End If
    End Sub


    ''' <summary>
    ''' Polls Buffer every 10 ms and returns as soon as it ends in CRLF. The function result is
    ''' never assigned, so callers read Buffer instead.
    ''' </summary>
    Function WarteNachricht() As String

        ' Keeps any runtime error inside this wait from reaching GoForGold.
        On Error Resume Next

        Dim cntTemp As Integer
        Dim LastSekunde As Integer
        Dim Zaehler As Integer

        LastSekunde = DateTime.Now.Second

Wiederholung:
        System.Threading.Thread.Sleep(10)

        If Len(Buffer) > 0 Then
            If Right(Buffer, 2) = vbCrLf Then
                Exit Function
            End If
            If InStr(1, Buffer, "?") Then
            End If
        End If

        cntTemp = DateTime.Now.Second

        ' The timeout counts changes of the wall-clock second rather than elapsed milliseconds.
        ' Starting at 12.9 s, the changes at 13, 14 and 15 s end the wait after about 2.1 s; the
        ' longest wait is just under three seconds.
        If cntTemp <> LastSekunde Then
            LastSekunde = cntTemp
            Zaehler = Zaehler + 1
        End If
        If Zaehler < 3 Then GoTo Wiederholung

        Exit Function

    End Function



    'ersetzt alle Mid(variable ,n,m) - Aufrufe
    Private Function String2Array(ByVal Instring As String) As Byte()

        ' Converts each character with Asc into one byte, the first character at index 0. An empty
        ' string gives an empty array.
        Dim ret(Instring.Length - 1) As Byte
        Dim i As Integer

        For i = 1 To Instring.Length
            ret(i - 1) = Asc(Mid(Instring, i, 1))
        Next
        Return ret
    End Function

''' <summary>
''' Sends one byte per character, converted with Asc. If the port is closed, nothing is sent and
''' 10000 is reported.
''' </summary>
Public Sub Seriell_Output(ByRef Instring As String)
     If Not SerialPort.IsOpen Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "comport not open", 10000, MyArray)
            Exit Sub
        End If

        Dim b(Len(Instring) - 1) As Byte
        Dim n As Integer

        For n = 1 To Len(Instring)
            b(n - 1) = Asc(Mid(Instring, n, 1))
        Next

        SerialPort.Output = b

    End Sub


    Public Sub New()
        MyBase.New()

        ' Timer1's Tick goes to an empty handler, so a tick has no effect.
        AddHandler Me.Timer1.Tick, AddressOf Timer1_Event
    End Sub

    ''' <summary>
    ''' Runs on the port's receive event. It appends every pending byte, decoded with the system
    ''' default code page, to Buffer under BufferLock, and WarteNachricht watches Buffer for the
    ''' closing CRLF.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        If Not SerialPort.IsOpen Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "comport not open", 10000, MyArray)
            Exit Sub
        End If

        SyncLock BufferLock
            Dim b() As Byte
            ReDim b(Me.SerialPort.InBufferCount - 1)

            b = Me.SerialPort.Input

            If b.Length > 0 Then Buffer = Buffer & System.Text.Encoding.Default.GetString(b, 0, b.Length)
        End SyncLock

    End Sub

    ''' <summary>
    ''' Maps a data area to the query command sent after the station prefix. Any number without a
    ''' supported query, whether listed or not, jumps to Fehler and returns 0, and that 0 is then
    ''' sent as the command.
    ''' </summary>
    Public Function sAnfrage(ByVal Parameter As Integer) As String

        On Error GoTo Fehler

        Select Case Parameter

            Case 0 'SK-Konfigurationsstring
                ' GoForGold expects two reply lines for data area 0 and keeps only the second.
                sAnfrage = "COF1;MSV?;"

            Case 1 'Sollwert anfordern
                sAnfrage = "ASS?;"

            Case 2
                sAnfrage = "ASF?;"

            Case 3
                sAnfrage = "ICR?;"

            Case 4 'Multiplex (Kanal-Daten)
                GoTo Fehler

            Case 5 'Input Temperature Offset: TAV<n>
                sAnfrage = "TAV?;"

            Case 6 'Alarm Setpoint: TAS<n>
                sAnfrage = "TAS?;"

            Case 7 'Autotuning Mode: ACL<n>
                sAnfrage = "ACL?;"

            Case 8 'Autotuning: 01.03.2008
                GoTo Fehler

            Case 9 'Device Address:
                sAnfrage = "ADR?;"

            Case 10 'BaudRate:
                sAnfrage = "BDR?;"

            Case 11 'Control Input Mode:
                sAnfrage = "COF?;"

            Case 12 'Delta T Correction (Group) : GRU<n>
                sAnfrage = "GRU?;"

            Case 13 'TEX ;-)
                sAnfrage = "TEX?;"

            Case 14 'Internal Power Supply in Percent 
                GoTo Fehler

            Case 15     'Proportional Band in Percent ...
                GoTo Fehler

            Case 16 'I-Anteil: ICR?;
                GoTo Fehler

            Case 17 'Cycle Time: TAL?; TAS?;
                GoTo Fehler

            Case 18 'Derivative Time:
                GoTo Fehler

            Case 19 'Set Alarm Response:
                GoTo Fehler

            Case 253 'Must be New
                GoTo Fehler

            Case 254 'Hostnummer
                sAnfrage = "IDN?;"

            Case 255 'Fehlercode:
                sAnfrage = "ESR?;"

            Case 256

                'Hier Callback einstellen:
                sAnfrage = "COF1;MSV?(0);"  'Callback einstellen..

            Case Else
                GoTo Fehler

        End Select

        Exit Function
Fehler:
        sAnfrage = "0"

    End Function

    ''' <summary>
    ''' Builds the write command for a data area. data1 is written in decimal; Str puts a leading
    ''' space before non-negative values and Trim removes it, so data1 = 250 in area 1 gives
    ''' ASS250;. Any unsupported area returns 0.
    ''' </summary>
    Public Function sWrite(ByVal Parameter As Integer, ByVal data1 As Integer, ByVal data2 As Integer) As String

        On Error GoTo Fehler
        Dim l As Long
        Dim ls1, ls2 As String

        Select Case Parameter

            Case 1 '
                sWrite = "ASS" & Trim(Str(data1)) & ";"   'Sollwert

            Case 2 '
                sWrite = "ASF" & Trim(Str(data1)) & ";"   'Sollwert

            Case 3 '
                sWrite = "ICR" & Trim(Str(data1)) & ";"    'I-Anteil

            Case 4 'Autotuning: TAR;  
                sWrite = "TAR;"

            Case 5 'Input Temperature Offset: TAV<n>
                ' Joins data2 as the high word and data1 as the low word into one hex string.
                ' Taking the low four bytes of the converted Long on a little-endian platform
                ' reads it as a signed Int32: data2 = -1 and data1 = -10 give &hFFFFFFF6, so l =
                ' -10 and the command is TAV-10;.
                ls1 = Right("0000" & Hex(data1), 4)
                ls2 = Right("0000" & Hex(data2), 4)
                sWrite = "&h" & ls2 & ls1
                l = BitConverter.ToInt32(BitConverter.GetBytes(CType(sWrite, Long)), 0)

                sWrite = "TAV" & Trim(Str(l)) & ";"    'Input Temperature Offset: TAV<n>

            Case 6 'Alarm Setpoint: TAS<n>
                '01.03.2008
                sWrite = "TAS" & Trim(Str(data1)) & ";"    'Alarm Setpoint: TAS<n>

            Case 7 'Autotuning Mode: ACL<n>
                sWrite = "ACL" & Trim(Str(data1)) & ";"    'Autotuning Mode: ACL<n>

            Case 8 'Autotuning: CAL;  01.03.2008
                sWrite = "CAL;"    '

            Case 9 'Device Address: ADR?  01.03.2008
                sWrite = "ADR?" & ";"    '

            Case 12 'Delta T Correction (Group) : GRU<n>
                sWrite = "GRU" & Trim(Str(data1)) & ";"  'Delta T Correction (Group): GRU<n>

            Case 14 'Internal Power Supply in Percent: WR13+WR14
                GoTo Fehler

            Case 15     'Proportional Band in Percent ...
                GoTo Fehler

            Case 16     'I-Anteil: ICR 
                GoTo Fehler

            Case 17     'Cycle Time: TAL & TAS
                GoTo Fehler

            Case 18     'Derivative Time (Rate) in Percent
                GoTo Fehler

            Case 19     'Set Alarm Response
                GoTo Fehler

            Case 252   'Time Distance Delay
                sWrite = "TDD" & Trim(Str(data1)) & ";"

            Case 253   'Reset
                sWrite = "RES" & ";"
            Case Else
                GoTo Fehler

        End Select

        Exit Function
Fehler:
        sWrite = "0"
    End Function


    ''' <summary>
    ''' The device error text reaches the host only in debug mode. The 50 ms pause delays the
    ''' handler's return every time it runs.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        End If

        System.Threading.Thread.Sleep(50)
    End Sub
End Class
