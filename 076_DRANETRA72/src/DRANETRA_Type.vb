' Exchanges word data with a controller station over a serial line through OpenNETCF's Port class.
' The host calls DRANETRA_INIT to configure and open the port, then passes jobs to
' DRANETRA_Auftrag, which copies the job words into MyArray and runs GoForGold before returning.
' GoForGold splits a job into chunks of up to 110 words for reads or 100 for writes, calls
' Leseauftrag or SchreibAuftrag for each chunk, and retries until the error budget set in
' DRANETRA_INIT runs out. Each transfer sends a long request frame, waits for a one-byte
' acknowledge, then polls with a short frame whose control byte Nachfrage alternates, gathering
' the reply into bBuffer through DatenEmpfangen. Outcomes return through the HostCallBack object,
' while BinNochDran, IsRunning and Ergebnis keep a new job from starting during a running one.
Option Explicit On 
Imports OpenNETCF.IO.Serial

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Created on COM1; DRANETRA_INIT replaces the name and the settings before opening it. Its
    ''' DataReceived and OnError events are handled further down.
    ''' </summary>
    Public WithEvents SerialPort As New Port("COM1")
    ''' <summary>
    ''' Receive buffer of 1025 bytes (indexes 0 to 1024). DatenEmpfangen appends at bAnzahl and
    ''' drops bytes past the end; senders reset bAnzahl before each exchange so bBuffer(0) can be
    ''' tested as the first byte of the current reply.
    ''' </summary>
    Public bBuffer(1024) As Byte
    ''' <summary>
    ''' Bytes gathered in bBuffer for the current exchange, capped at 1025.
    ''' </summary>
    Public bAnzahl As Integer
    ''' <summary>
    ''' Control byte placed at position 3 of each short poll frame. It switches between &amp;H5C and
    ''' &amp;H7C after each E5 received while polling, and when Leseauftrag gets an unexpected first
    ''' byte.
    ''' </summary>
    Private Nachfrage As Byte = &H5C 'Backslash
    ''' <summary>
    ''' Its Tick handler, wired in New, runs GoForGold. GoForGold disables it first, and
    ''' DRANETRA_Auftrag accepts no job while it is enabled.
    ''' </summary>
    Private Timer1 As New System.Windows.Forms.Timer
    Private z1 As Int32
    Private Ergebnis As String
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    ''' <summary>
    ''' Current job, filled by DRANETRA_Auftrag and read by GoForGold and by the error messages.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short
    Private DebugMode As Boolean
    Private SPB As Short ' Stopbits
    ''' <summary>
    ''' Word 4 of the init array plus one. GoForGold abandons a job once the failures over all its
    ''' chunks reach this value plus one.
    ''' </summary>
    Private Fehlertoleranz As Short
    Private Baudrate As String
    ''' <summary>
    ''' Re-entry guard for GoForGold, cleared before each outcome is reported.
    ''' </summary>
    Private IsRunning As Boolean
    ''' <summary>
    ''' Re-entry guard for DRANETRA_Auftrag: a call that arrives before a previous call has returned
    ''' is dropped without a report.
    ''' </summary>
    Private BinNochDran As Boolean
    ''' <summary>
    ''' Environment.TickCount values in milliseconds. TT0 marks the job start and TT3 the report
    ''' time, so (TT3 - TT0) / 1000 gives seconds; for example 1500 ms shows as 1.5 sec.
    ''' </summary>
    Private TT0, TT1, TT2, TT3 As Long
    Private SOH As String = Chr(1) ' strart of header
    Private STX As String = Chr(2) ' start of text
    Private ETX As String = Chr(3) ' End of text
    Private DLE As String = Chr(16) ' Data link escape
    Private NAK As String = Chr(21) ' NAK Not acknowledge
    Private SYNC As String = Chr(22) ' SYNC Synchro Idle
    Private sNULL As String = vbNullChar
    ''' <summary>
    ''' Job word array shared with the host. DRANETRA_Auftrag copies the job words into it, read
    ''' chunks store words from index 30 on, write chunks take their data from the same place, and
    ''' each callback passes it back.
    ''' </summary>
    Private MyArray(300) As Short
    Private m_AuftragNR As Short
    ''' <summary>
    ''' Set through HostCallBack. GoForGold reports finished jobs through it outside any Try, so it
    ''' has to be assigned before the first DRANETRA_Auftrag.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Private m_KanalNR As Short
    ''' <summary>
    ''' Returned by DRANETRA_Version.
    ''' </summary>
    Private Const Version As String = "Siemens S7 PPI V1.15 "

    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Configures and opens the port from the init array and reports in word 9: 0 on success, 1000
    ''' for a port number outside 1 to 99 (the port is then left untouched), and 1007 when the port
    ''' does not open or a step throws.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 0 of word 19 switches debug output on. DRANETRA_Auftrag sets it again from bit 0 of
            ' iVKKDat(29) for every job.
            If iVKKInit(19) And 1 Then DebugMode = True

            ' Word 9 starts at 0 and is overwritten only by the error codes below.
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            '############################################
            '#     Comport initialisieren und öffnen    #
            '############################################

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, MyArray)
            If iVKKInit(1) < 1 Or iVKKInit(1) > 99 Then iVKKInit(9) = 1000 : Exit Sub
            ' Word 1 gives the port number; for example 3 becomes "COM3:".
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
            ' Closed first so that UpdateSettings applies the settings below before the next Open.
            If SerialPort.IsOpen Then SerialPort.Close()

            ' Word 5 holds the baud rate divided by ten; for example 1920 selects 19200. The value
            ' 11 selects 110, and any value not listed falls back to 9600.
            Select Case iVKKInit(5)
                Case 11
                    SerialPort.Settings.BaudRate = BaudRates.CBR_110
                Case 30
                    SerialPort.Settings.BaudRate = BaudRates.CBR_300
                Case 60
                    SerialPort.Settings.BaudRate = BaudRates.CBR_600
                Case 120
                    SerialPort.Settings.BaudRate = BaudRates.CBR_1200
                Case 240
                    SerialPort.Settings.BaudRate = BaudRates.CBR_2400
                Case 960
                    SerialPort.Settings.BaudRate = BaudRates.CBR_9600
                Case 1440
                    SerialPort.Settings.BaudRate = BaudRates.CBR_14400
                Case 1920
                    SerialPort.Settings.BaudRate = BaudRates.CBR_19200
                Case 3840
                    SerialPort.Settings.BaudRate = BaudRates.CBR_38400
                Case Else
                    SerialPort.Settings.BaudRate = BaudRates.CBR_9600
            End Select

            ' Word 6 is a bit set: bit 2 turns parity on and bit 3 then chooses odd, bit 0 selects
            ' 7 data bits, and bit 1 selects two stop bits.
            If (iVKKInit(6) And 4) Then ' Parity

                If (iVKKInit(6) And 8) Then
                    SerialPort.Settings.Parity = Parity.odd ' "ODD"
                Else
                    SerialPort.Settings.Parity = Parity.even '"EVEN"
                End If
            Else
                SerialPort.Settings.Parity = Parity.none ' "NONE"
            End If

            If (iVKKInit(6) And 1) Then '0
                SerialPort.Settings.ByteSize = 7
            Else
                SerialPort.Settings.ByteSize = 8
            End If

            If (iVKKInit(6) And 2) Then
                SerialPort.Settings.StopBits = StopBits.two '"2"
            Else
                SerialPort.Settings.StopBits = StopBits.one '"1"
            End If

            ' These assignments replace the values taken from word 6, so the port is set to 8 data
            ' bits, even parity and one stop bit whatever word 6 holds.
            SerialPort.Settings.StopBits = StopBits.one '"1"
            SerialPort.Settings.ByteSize = 8
            SerialPort.Settings.Parity = Parity.even '"EVEN"

            SerialPort.InputLen = 512
            SerialPort.DetailedSettings.DiscardNulls = False

            SerialPort.RThreshold = 0
            SerialPort.SThreshold = 0
            SerialPort.DetailedSettings.RTSControl = RTSControlFlows.disable
            SerialPort.DetailedSettings.DTRControl = DTRControlFlows.disable

            SerialPort.DetailedSettings.EOFChar = Chr(26)
            SerialPort.DetailedSettings.ErrorChar = "?"c
            SerialPort.DetailedSettings.ReplaceErrorChar = False


            SerialPort.UpdateSettings()
            SerialPort.Open()

            If SerialPort.IsOpen = False Then
                iVKKInit(9) = 1007
            End If

            '####################################################
            '#      und nun die globalen Variablen füllen       #
            '####################################################

            Fehlertoleranz = iVKKInit(4) + 1
            If SerialPort.IsOpen Then iVKKInit(9) = 0

        Catch ex As Exception
            ' Any exception shows a modal message box before returning 1007, and this blocks the
            ' calling thread until the box is dismissed.
            MsgBox("beim init gabs was " & vbCrLf & ex.ToString)
            iVKKInit(9) = 1007

        End Try

    End Sub
    ''' <summary>
    ''' Accepts a job only when none is running (timer off and Ergebnis empty) and runs it to the
    ''' end before returning; a job offered while busy is dropped without a report. Word 1 selects
    ''' the job type: 2 for read, 3 for write.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag


        If BinNochDran Then Exit Sub
        BinNochDran = True
        If iVKKDat(29) And 1 Then
            DebugMode = True
        Else
            DebugMode = False
        End If
        If Not Timer1.Enabled And Ergebnis = "" Then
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

            ' Copies the whole job array, so iVKKDat may hold at most 301 words to fit MyArray.
            ' The host receives this copy with each callback.
            For i As Short = 0 To UBound(iVKKDat)
                MyArray(i) = iVKKDat(i)
            Next


            ' Start time for the seconds shown in the completion and error messages.
            TT0 = Environment.TickCount()

            ' Runs synchronously, so BinNochDran is cleared only after the whole job, retries
            ' included, has finished.
            GoForGold
        End If
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Closes the port and ignores any exception that Close raises.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            SerialPort.Close()
        Catch
        End Try
    End Sub

    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        GoForGold()
    End Sub

    ''' <summary>
    ''' Runs the job in gAuftrag chunk by chunk and reports once. It calls DRANETRA_AuftragFertig
    ''' when every chunk succeeded, reports error 10080 when the failure budget ran out or the job
    ''' type is neither 2 nor 3, and reports 10009 when a transfer throws.
    ''' </summary>
    Public Sub GoForGold()
        Static Aufrufzaehler As Integer

        Aufrufzaehler = Aufrufzaehler + 1
        If Aufrufzaehler > 32000 Then Aufrufzaehler = 0
        Timer1.Enabled = False
        TT1 = Environment.TickCount()

        If IsRunning = True Then Exit Sub
        IsRunning = True
        ' A non-empty Ergebnis marks a job in progress, and DRANETRA_Auftrag accepts no new job until
        ' it is cleared again.
        Ergebnis = "1"

        Dim Fehler As Short
        Dim ErrorNr As Short
        Dim MyRecall As Int32
        ' Chunk size in words: 110 per read chunk, 100 per write chunk.
        Dim LesePointer As Int32 = 110
        If gAuftrag.Auftragstyp = 3 Then LesePointer = 100
        ' Bestimmen der Anzahl von Recalls
        Dim Recalls As Int32, Restmenge As Int32
        ' Example: reading 250 words gives 250 \ 110 = 2 full chunks and Restmenge 30, so Recalls
        ' becomes 3, with chunks of 110, 110 and 30 words. A job of at most one chunk runs once
        ' with all its words.
        If gAuftrag.Anzahl > LesePointer Then
            Recalls = gAuftrag.Anzahl \ LesePointer
            Restmenge = gAuftrag.Anzahl - Recalls * LesePointer
            If Restmenge > 0 Then Recalls += 1
        Else
            Recalls = 1
            Restmenge = gAuftrag.Anzahl
        End If

        Dim WriteMenge As Int32, ReadMenge As Int32, ArrayOffset As Int32
        Dim OK As Int32 = 0, NOK As Int32 = 0
        For MyRecall = 1 To Recalls
            ' ArrayOffset moves the MyArray target by whole chunks, and ReadMenge moves the device
            ' offset by two per word. For example, with Offset 10 the second read chunk has
            ' ArrayOffset 110 and ReadMenge 10 + 110 * 2 = 230.
            ArrayOffset = (MyRecall - 1) * LesePointer
            If (MyRecall < Recalls) Then
                WriteMenge = LesePointer : ReadMenge = gAuftrag.Offset + (MyRecall - 1) * LesePointer * 2
            Else
                WriteMenge = Restmenge : ReadMenge = gAuftrag.Offset + (MyRecall - 1) * LesePointer * 2
            End If
            Dim Fertig = False
            ' Repeats the same chunk until it succeeds, discarding stale input before each
            ' attempt. A failure jumps to TryAgain and so skips Fertig = True.
            Do Until Fertig
                ' Buffel löschen
                LeereBuffer()
                Try
                    Select Case gAuftrag.Auftragstyp

                        Case 2
                            '    leseauftrag(STATION As Integer, DB As INTEGER, OFFSET As LONG, ANZAHL As Integer, ArrayOffset As long)
                            If Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, ReadMenge, WriteMenge, ArrayOffset) = True Then
                                ' mache hier weiter
                                NOK = 0
                                OK = OK + 1
                            Else
                                ' ErrorNr counts failures over all chunks of the job, not per
                                ' chunk.
                                ErrorNr += 1
                                If DebugMode = True Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "recall " & gAuftrag.Anzahl.ToString & "/" & ((TT3 - TT0) / 1000).ToString & " sec", 0, MyArray)
                                End If
                                ' Example: with word 4 of the init array at 0, Fehlertoleranz is
                                ' 1, so the job gives up on the second failure. NOK then stays
                                ' non-zero, and the check after the loop reports 10080.
                                If ErrorNr >= Fehlertoleranz + 1 Then
                                    NOK = 2 : Exit For
                                End If
                                ' Leseauftrag may already have reported 10081 or 10082 itself; the
                                ' chunk is still retried here.
                                GoTo TryAgain
                            End If
                        Case 3
                            If SchreibAuftrag(gAuftrag.Station, gAuftrag.Datenbereich, ReadMenge, WriteMenge, ArrayOffset) = True Then
                                ' mache hier weiter
                                NOK = 0
                                OK = OK + 1
                            Else
                                ErrorNr += 1
                                If DebugMode = True Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "recall " & gAuftrag.Anzahl.ToString & "/" & ((TT3 - TT0) / 1000).ToString & " sec", 0, MyArray)
                                End If
                                ' Writes use the same job-wide budget, and SchreibAuftrag may
                                ' already have reported 10081 or 10082 for this attempt.
                                If ErrorNr >= Fehlertoleranz + 1 Then
                                    NOK = 3 : Exit For
                                End If
                                GoTo TryAgain
                            End If
                    End Select
                    Fertig = True
                Catch ex As Exception
                    ' An exception abandons the whole job. Error 10009 is reported and
                    ' DRANETRA_AuftragFertig is not called.
                    Ergebnis = ex.Message
                    IsRunning = False
                    Fehler = 9
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + Fehler, MyArray)
                    Ergebnis = ""
                    Exit Sub
                End Try
TryAgain:
            Loop
            ' Short pause between chunks.
            Sleep(10)
        Next
        ' An unknown job type leaves OK at 0 while Recalls is at least 1, so such a job ends in
        ' the 10080 branch.
        If OK = Recalls And NOK = 0 Then
            ' Hands back the job's word count, GR and PV in the same positions where the job
            ' supplied them.
            MyArray(25) = gAuftrag.Anzahl
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Ergebnis = ""
            IsRunning = False
            If DebugMode = True Then
                TT3 = Environment.TickCount()
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") dt=" & ((TT3 - TT0) / 1000).ToString & " sec", 0, MyArray)
            End If

        Else
            IsRunning = False
            Ergebnis = ""
            TT3 = Environment.TickCount()
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, gAuftrag.Anzahl.ToString & "/" & ((TT3 - TT0) / 1000).ToString & " sec", 10080, MyArray)
        End If

    End Sub

    '############################################
    '# Sub B2I -  Convertiert zwei 8 Bit-Bytes  #
    '#            in Integer aufsteigend        #
    '############################################

    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        ' On a little-endian platform this builds a big-endian 16-bit value, with Byte1 high and
        ' Byte2 low. For example &H01 and &H02 give 258, and a high byte of &H80 or more gives a
        ' negative result.
        Dim WW(2) As Byte
        WW(0) = Byte2 : WW(1) = Byte1
        B2I = BitConverter.ToInt16(WW, 0)
    End Function
    ''' <summary>
    ''' Splits a 16-bit value into bytes in machine order. On a little-endian platform bWert1 gets
    ''' the low byte, the opposite of B2I's argument order; for example 258 gives 2 and 1.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim WW(2) As Byte
        WW = BitConverter.GetBytes(iWert)
        bWert1 = WW(0)
        bWert2 = WW(1)
    End Sub

    ''' <summary>
    ''' Splits a 32-bit value into 16-bit halves in machine order. On a little-endian platform 70000
    ''' (&amp;H11170) gives w1 = 4464 (&amp;H1170) and w2 = 1.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Int32, ByRef w1 As Int16, ByRef w2 As Int16)
        Try
            Dim WW(3) As Byte
            WW = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(WW, 0)
            w2 = BitConverter.ToInt16(WW, 2)
        Catch
        End Try
    End Sub
    '############################################
    '# Sub LeereBuffer: Buffer der COM-Prots     #
    '#        und Arbeitsbuffer <bBuffer> leeren#
    '############################################
    Public Sub LeereBuffer()
        ' Reads and discards all pending input and resets bAnzahl. bBuffer keeps its old bytes, so
        ' callers that test bBuffer(0) zero it themselves.
        If SerialPort.IsOpen = False Then Exit Sub
        Dim WW(SerialPort.InBufferCount - 1) As Byte
        WW = SerialPort.Input
        bAnzahl = 0
    End Sub
    '############################################
    '# Function String2Array                    #
    '#        Wandelt                           #
    '############################################
    Private Function String2Array(ByVal Instring As String) As Byte()
        Dim MyArray(Instring.Length - 1) As Byte
        For i As Int32 = 1 To Instring.Length
            MyArray(i - 1) = Asc(Mid(Instring, i, 1))
        Next

    End Function

    ''' <summary>
    ''' Sends each character as the byte Asc returns for it. When the port is closed, nothing is
    ''' sent and a message box appears.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)
        If SerialPort.IsOpen = False Then
            MsgBox("port not open")
            Exit Sub
        End If

        Dim WW(Len(Instring) - 1) As Byte
        For i As Int32 = 1 To Len(Instring)
            WW(i - 1) = Asc(Mid(Instring, i, 1))
        Next
        SerialPort.Output = WW
    End Sub

    ''' <summary>
    ''' Wires the Tick event so that an enabled Timer1 restarts GoForGold.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub

    '############################################
    '# Sub DatenEmpfangen : Wenn Zeichen da     #
    '#        dann diese einsammeln und in      #
    '#        <bBufffer> ablegen                #
    '#        <bAnzahl> hat die ganze Zeit einen#
    '#        Aktuellen Zählstand               #
    '############################################
    Public Sub DatenEmpfangen()
        ' Called by the DataReceived event and by the polling loops of the transfer routines; it
        ' appends whatever input is pending to bBuffer at bAnzahl.
        If SerialPort.IsOpen = False Then Exit Sub


        Dim WW(SerialPort.InBufferCount - 1) As Byte
        WW = SerialPort.Input
        If WW.Length > 0 Then

            If WW.Length > 1 Then
                bAnzahl = bAnzahl
            End If
            For i As Int32 = 0 To WW.Length - 1
                Try

                    Dim b As Byte = WW(i)
                    ' Bytes beyond index 1024 are dropped, while bAnzahl below still counts them
                    ' up to 1025.
                    If bAnzahl + i <= UBound(bBuffer) Then bBuffer(bAnzahl + i) = b
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Next
            bAnzahl = Math.Min(bAnzahl + WW.Length, bBuffer.Length)
            ' In debug mode each received batch is reported as hex bytes separated by semicolons.
            If DebugMode = True Then
                Dim SS As New System.Text.StringBuilder
                For i As Int32 = 0 To WW.Length - 1
                    SS.Append(Hex(WW(i)) & ";")
                Next
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "IN > " & SS.ToString, 0, MyArray)
            End If

        End If

    End Sub
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived
        DatenEmpfangen()
    End Sub

    ''' <summary>
    ''' Reports port errors only in debug mode, then pauses the calling thread for 50 ms.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If DebugMode = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, MyArray)
        Sleep(50)
    End Sub

    '############################################
    '# Sub: Verzögerungsroutine                 #
    '# übernimmt die millisekunden als input    #
    '############################################
    Public Sub Sleep(ByVal ms As Integer)
        ' Blocks the calling thread; the transfer routines use it inside their busy-wait loops.
        System.Threading.Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    '############################################
    '# Function MakeChecksum : Checksumroutine  #
    '#       Summe aller Stellen davon die letzten 2 Stellen
    '############################################

    Public Function MakeChecksum(ByVal instring As String) As Byte
        ' Sums the character codes and keeps the last two hex digits, which is the sum modulo 256.
        ' For example "AB" gives 65 + 66 = 131, and a sum of 300 (&H12C) gives &H2C = 44.
        Dim b5 As Byte
        Dim zs As Long
        For i As Int32 = 1 To Len(instring)
            b5 = Asc(Mid(instring, i, 1))
            zs = zs + b5
        Next
        ' EX: "A0" = &Hxx_Val führt Val(&Hxx) aus
        b5 = Val("&H" & Right("0000" & Hex(zs), 2))
        Return b5
    End Function
    '############################################
    '# Function MakeChecksum : Checksumroutine  #
    '#       Summe aller Stellen davon die letzten 2 Stellen
    '############################################

    Public Function bMakeChecksum(ByRef BA() As Byte, ByVal Offset As Int32, ByVal Offset2 As Int32) As Byte
        ' Same modulo-256 sum over BA from Offset to Offset2 inclusive. The "0000" prefix keeps at
        ' least two hex digits, so a sum of 5 gives "05".
        Dim zs As Long
        For i As Int32 = Offset To Offset2
            zs = zs + BA(i)
        Next
        ' EX: "A0" = &Hxx_Val führt Val(&Hxx) aus
        bMakeChecksum = Val("&H" & Right("0000" & Hex(zs), 2))
    End Function

    '############################################
    '# package<ResetProtocoll> 
    '#        Wartet 1 Sekunde auf Start Protocoll der Steuerung
    '#        und sendet nach dem Start Protocoll eine aufforderung zu senden 
    '#        hat eine verzögerung von ungefähr 0,5 sec
    '############################################
    Private Function ResetProtocoll(ByVal PPI_Adress As Integer, ByVal zaehler As Byte) As Boolean
        ' Sends a fixed 33-byte request carrying zaehler and waits up to 1 s for an E5 reply. It
        ' then sends a short poll frame and waits up to 1.5 s more, returning True for a reply
        ' that starts with E5 or has &H68 at positions 0 and 3, and False otherwise.
        Dim Timer As Single
        Dim RESETSEQUENCE(32) As Byte
        RESETSEQUENCE(0) = &H68
        RESETSEQUENCE(1) = &HEC
        RESETSEQUENCE(2) = &HEC
        RESETSEQUENCE(3) = &H68
        RESETSEQUENCE(4) = PPI_Adress 'SPS Adress
        RESETSEQUENCE(5) = 0
        RESETSEQUENCE(6) = &H7C
        RESETSEQUENCE(7) = &H32
        RESETSEQUENCE(8) = &H1 '01 Dialog initiation
        RESETSEQUENCE(9) = 0
        RESETSEQUENCE(10) = 0
        RESETSEQUENCE(11) = 0 ' 0 bis 255
        RESETSEQUENCE(12) = zaehler
        RESETSEQUENCE(13) = 0 '00=NULL
        RESETSEQUENCE(14) = &HE 'Länge
        RESETSEQUENCE(15) = 0
        RESETSEQUENCE(16) = 0
        RESETSEQUENCE(17) = &H4
        RESETSEQUENCE(18) = &H1
        RESETSEQUENCE(19) = &H12 'UD
        RESETSEQUENCE(20) = &HA 'UD
        RESETSEQUENCE(21) = &H10 'Read Service
        RESETSEQUENCE(22) = 2 '2 = Byte
        RESETSEQUENCE(23) = 0 'hat mal NUL ersetzt, dies ist nur eine Annahme
        RESETSEQUENCE(24) = &H14 'Datenbereich Ex Input
        RESETSEQUENCE(25) = 0 'Adress 0000
        RESETSEQUENCE(26) = 0
        RESETSEQUENCE(27) = 3
        RESETSEQUENCE(28) = 0
        RESETSEQUENCE(29) = 0
        RESETSEQUENCE(30) = 0
        ' The checksum covers bytes 4 through 30, between the header and the end byte.
        RESETSEQUENCE(31) = bMakeChecksum(RESETSEQUENCE, 4, 30)
        RESETSEQUENCE(32) = &H16 'SYN


        ' Zeroed so that the first byte received lands in bBuffer(0).
        bAnzahl = 0
        SerialPort.Output = RESETSEQUENCE
        Timer = Microsoft.VisualBasic.DateAndTime.Timer
        ' Timer counts seconds since midnight. Adding 86400 and taking Mod 86400 keeps the elapsed
        ' time correct across midnight; for example a start of 86399.5 and a current value of 0.3
        ' give 0.8.
        Do While (Microsoft.VisualBasic.DateAndTime.Timer - Timer + 86400) Mod 86400 < 1
            DatenEmpfangen()
            If bAnzahl >= 1 Then
                If bBuffer(0) = &HE5 Then
                    Sleep(50)

                    Dim RESETSEQUENCE2(5) As Byte
                    RESETSEQUENCE2(0) = &H10
                    RESETSEQUENCE2(1) = PPI_Adress 'SPS Adress
                    RESETSEQUENCE2(2) = 0
                    RESETSEQUENCE2(3) = Nachfrage
                    RESETSEQUENCE2(4) = bMakeChecksum(RESETSEQUENCE2, 1, 3)
                    RESETSEQUENCE2(5) = &H16 'SYN
                    bAnzahl = 0
                    ' Clearing bBuffer(0) keeps the earlier E5 from being taken as the answer to
                    ' this poll.
                    bBuffer(0) = 0
                    Sleep(5)
                    SerialPort.Output = RESETSEQUENCE2
                    Timer = Microsoft.VisualBasic.DateAndTime.Timer

                    Do While (Microsoft.VisualBasic.DateAndTime.Timer - Timer + 86400) Mod 86400 < 1.5
                        DatenEmpfangen()
                        If bBuffer(0) = &H68 And bBuffer(3) = &H68 Then
                            ResetProtocoll = True
                            Exit Function
                        ElseIf bBuffer(0) = &HE5 Then
                            ResetProtocoll = True
                            Exit Function
                        End If
                    Loop
                End If
            End If


        Loop
        ResetProtocoll = False

    End Function
    ''' <summary>
    ''' Reads Anzahl words at byte offset Offset from station PPI_Adress into MyArray, starting at
    ''' index 30 + mArrayOffset. It returns True only after a full reply with the matching frame
    ''' counter has been decoded; other outcomes return False, some after reporting 10081 or 10082
    ''' itself.
    ''' </summary>
    Private Function Leseauftrag(ByVal PPI_Adress As Integer, ByVal DB As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal mArrayOffset As Int32) As Boolean
        ' Frame counter kept across calls, cycling from 1 to 200 and also advanced before each
        ' protocol reset. Byte 11 of the reply must echo it.
        Static AA As Byte
        Dim Nachfrage2 As Int32
        Dim LeseDaten(32) As Byte
        Dim LongDBOffset As Long
        ' &H1B = 27, the number of bytes from position 4 to 30 that the checksum covers.
        Dim BytePointer As Byte = &H1B
GetBack:
        ' Station 0 is sent as 2.
        If PPI_Adress = 0 Then PPI_Adress = 2
        Dim Offset2 As Byte = 0
        LeseDaten(0) = &H68
        LeseDaten(1) = BytePointer
        LeseDaten(2) = BytePointer
        LeseDaten(3) = &H68
        LeseDaten(4) = PPI_Adress 'SPS Adress
        LeseDaten(5) = Offset2

        LeseDaten(6) = &H7C
        LeseDaten(7) = &H32
        LeseDaten(8) = &H1 '01 Dialog initiation
        LeseDaten(9) = 0
        LeseDaten(10) = 0

        AA = AA + 1
        If AA > 200 Then AA = 1
        LeseDaten(11) = AA

        LeseDaten(12) = 0 '00=NULL
        LeseDaten(13) = 0
        LeseDaten(14) = &HE 'Länge
        LeseDaten(15) = 0
        LeseDaten(16) = 0
        LeseDaten(17) = 4
        LeseDaten(18) = 1
        LeseDaten(19) = &H12 'UD
        LeseDaten(20) = &HA 'UD
        LeseDaten(21) = &H10 'Read Service
        LeseDaten(22) = 4 '4 = Wort  
        ' Word count as a big-endian 16-bit pair; for example 110 gives "006E", which yields the
        ' bytes 00 and &H6E.
        Dim WW As String = Right("0000" & Hex(Anzahl), 4)
        LeseDaten(23) = Val("&H" & Mid(WW, 1, 2)) 'Ex Input
        LeseDaten(24) = Val("&H" & Mid(WW, 3, 2)) 'Ex Input

        Dim DB_Bereich As Byte
        Dim Bereich As Int32 = 0
        ' The values 30000, 30001 and 30002 select fixed area codes. Any other value selects area
        ' &H84 with 1 in bytes 25 and 26, so the value itself is not sent.
        Select Case DB
            Case 30000 ' Ex Input
                DB_Bereich = &H83
            Case 30001 ' Ausgang
                DB_Bereich = &H82
            Case 30002 ' Merker
                DB_Bereich = &H81

            Case Else
                DB_Bereich = &H84
                Bereich = 1
        End Select
        WW = Right("0000" & Hex(Bereich), 4)
        LeseDaten(25) = Val("&H" & Mid(WW, 1, 2)) 'Ex Input
        LeseDaten(26) = Val("&H" & Mid(WW, 3, 2)) 'Ex Input
        LeseDaten(27) = DB_Bereich

        ' Durch 8 weil der Speicher in Bits und nicht in Bytes geht
        LongDBOffset = Offset * 8
        ' Three-byte big-endian bit address; for example a byte offset of 230 gives 1840 =
        ' &H000730, which yields the bytes 00, 07 and &H30.
        WW = Right("000000" & Hex(LongDBOffset), 6)
        LeseDaten(28) = Val("&H" & Mid(WW, 1, 2))
        LeseDaten(29) = Val("&H" & Mid(WW, 3, 2)) 'Bufferangabe
        LeseDaten(30) = Val("&H" & Mid(WW, 5, 2)) 'Bufferangabe Adress x 8
        LeseDaten(31) = bMakeChecksum(LeseDaten, 4, 30)
        LeseDaten(32) = &H16 'SYN
        If DebugMode = True Then
            Dim SS As New System.Text.StringBuilder
            For i As Int32 = 0 To 32
                SS.Append(Hex(LeseDaten(i)) & ";")
            Next
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Out > " & SS.ToString, 0, MyArray)
        End If

        Dim ka As Boolean
        ' Reset so the reply starts at bBuffer(0); a closed port is reopened before sending.
        bAnzahl = 0
        If SerialPort.IsOpen = False Then SerialPort.Open()

        SerialPort.Output = LeseDaten
        ' Das Tom TOM für die Antwortzeit
        Dim Sekunden2 As Int32 = Date.Now.Second
        ' Counts changes of the wall-clock second, so the wait ends at the third change, between 2
        ' and 3 seconds.
        Dim ZaehlerPointer As Int32 = 0
        Do Until (ZaehlerPointer >= 3) Or ka = True
            If Date.Now.Second <> Sekunden2 Then

                ZaehlerPointer += 1
                Sekunden2 = Date.Now.Second

            End If
            DatenEmpfangen()
            If bAnzahl >= 1 Then
                Select Case bBuffer(0)
                    Case 229  ' = genau &HE5 ser antwort von der SPS
                        ka = True
                        Sleep(1)
                    Case 104  ' &H68 
                        ' A full frame arrived instead of an acknowledge. The counter is advanced
                        ' and the protocol reset, and the attempt fails, so GoForGold retries with
                        ' a new counter.
                        If bBuffer(0) = &H68 And bBuffer(3) = &H68 Then
                            Sleep(10)
                            AA += 1 ' <<<<=== Ändert sich die Frame Nummer
                            If DebugMode = True Then
                                Dim SS2 As New System.Text.StringBuilder
                                For i As Int32 = 0 To Math.Min(bAnzahl, UBound(bBuffer))
                                    SS2.Append(Hex(bBuffer(i)) & ";")
                                Next
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "wrong in > " & SS2.ToString, 0, MyArray)
                            End If
                            ResetProtocoll(PPI_Adress, AA)

                            Leseauftrag = False
                            Exit Function
                        End If
                    ' &H10 is also accepted as an acknowledge.
                    Case &H10
                        ka = True
                    Case Else
                        ' Any other first byte flips Nachfrage, and the wait continues.
                        If Nachfrage = &H5C Then : Nachfrage = &H7C : Else : Nachfrage = &H5C
                        End If

                End Select
            Else
                Sleep(1)
            End If

        Loop
        If ka Then
NochmalSenden:

            ' Short poll frame: start &H10, station, 0, Nachfrage, a checksum over bytes 1 to 3,
            ' and end &H16.
            Dim AuftragAntworten(5) As Byte
            AuftragAntworten(0) = &H10
            AuftragAntworten(1) = PPI_Adress 'SPS Adress
            AuftragAntworten(2) = 0
            AuftragAntworten(3) = Nachfrage
            AuftragAntworten(4) = bMakeChecksum(AuftragAntworten, 1, 3)
            AuftragAntworten(5) = &H16 'SYN
            bAnzahl = 0
            ' für leichtere handhabung wird alles gelöscht
            Dim T3 As Int32 = 27 + Anzahl * 2
            ' T3 = 27 + Anzahl * 2 is the expected reply length; for example 3 words give 33
            ' bytes. The bytes up to it are zeroed so that only new data is tested.
            For T As Int32 = 0 To T3
                bBuffer(T) = 0
            Next

            Sleep(5)
            SerialPort.Output = AuftragAntworten

            ka = False
            Sekunden2 = Date.Now.Second
            ZaehlerPointer = 0
            Do Until (ZaehlerPointer >= 3) Or ka = True
                If Date.Now.Second <> Sekunden2 Then
                    ZaehlerPointer += 1
                    Sekunden2 = Date.Now.Second
                End If

                DatenEmpfangen()
                ' E5 means no data yet. Nachfrage flips and the poll is resent up to nine times,
                ' 50 ms apart. The tenth E5 triggers a protocol reset, and if the reset succeeds
                ' the request is rebuilt from GetBack without resetting Nachfrage2.
                If bBuffer(0) = &HE5 Then
                    If Nachfrage = &H5C Then : Nachfrage = &H7C : Else : Nachfrage = &H5C
                    End If
                    Nachfrage2 = Nachfrage2 + 1
                    If Nachfrage2 < 10 Then
                        Sleep(50)
                        GoTo NochmalSenden
                    Else
                        If Nachfrage2 = 10 Then
                            AA += 1
                            If ResetProtocoll(PPI_Adress, AA) = True Then Sleep(100) : GoTo GetBack
                        End If
                    End If
                    ' Reached when the reset fails or the rebuilt request again gets only E5. The port is reopened and error 10082 reported.
                    SerialPort.Close()

                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") kein zeichen", 10082, MyArray)
                    IsRunning = False
                    Ergebnis = ""
                    Sleep(100)
                    SerialPort.Open()
                    Leseauftrag = False
                    Exit Function
                ElseIf bAnzahl = 27 Then
                    If bBuffer(21) <> 255 Then
                        IsRunning = False
                        Ergebnis = ""

                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Abgelehnt", 10081, MyArray)
                        Leseauftrag = False
                        Exit Function
                    End If
                End If
                ' The reply is accepted only at exactly T3 bytes, with &H68 at positions 0 and 3,
                ' the length byte plus 6 equal to the count, and the echoed counter at byte 11.
                ' For example, 3 words give 33 bytes and a length byte of 27.
                If bAnzahl = T3 Then
                    If bBuffer(0) = &H68 And bBuffer(3) = &H68 Then
                        If bAnzahl = bBuffer(1) + 4 + 2 Then
                            If bBuffer(11) = AA Then

                                ' Word US comes from bytes 23 + 2*US and 24 + 2*US, high byte
                                ' first; for example the first word comes from bytes 25 and 26 and
                                ' goes into MyArray(30 + mArrayOffset).
                                For US As Int32 = 1 To Anzahl
                                    MyArray(29 + US + mArrayOffset) = B2I(bBuffer(24 + US * 2 - 1), bBuffer(24 + US * 2))
                                Next
                                ka = True

                                Exit Do
                            End If
                        End If
                    End If

                Else
                    Sleep(1)
                End If

            Loop
        End If

        ' On timeout a last poll is sent with its reply discarded, and the port is closed and
        ' reopened before False is returned.
        If ka Then
            Leseauftrag = True
        Else
            AnforderungSchicken(PPI_Adress)
            SerialPort.Close()
            Sleep(10)
            SerialPort.Open()
            Leseauftrag = False
        End If

    End Function
    ''' <summary>
    ''' Sends one short poll frame with the current Nachfrage and discards any input that arrives
    ''' within the next 100 ms.
    ''' </summary>
    Public Sub AnforderungSchicken(ByVal PPI_Adress As Int32)
        If SerialPort.IsOpen = False Then Exit Sub
        Dim AuftragAntworten(5) As Byte
        AuftragAntworten(0) = &H10
        AuftragAntworten(1) = PPI_Adress 'SPS Adress
        AuftragAntworten(2) = 0
        AuftragAntworten(3) = Nachfrage
        AuftragAntworten(4) = bMakeChecksum(AuftragAntworten, 1, 3)
        AuftragAntworten(5) = &H16 'SYN
        Sleep(10)
        LeereBuffer()
        SerialPort.Output = AuftragAntworten
        Sleep(100)
        LeereBuffer()

    End Sub
    ''' <summary>
    ''' Writes Anzahl words from MyArray, starting at index 30 + mArrayOffset, to byte offset Offset
    ''' at station PPI_Adress. It returns True when the poll reply has at least 22 bytes with 255 at
    ''' byte 21. A missing acknowledge, a refusal, ten E5 replies or a poll timeout return False,
    ''' and only the refusal and the E5 case report an error.
    ''' </summary>
    Private Function SchreibAuftrag(ByVal PPI_Adress As Integer, ByVal DB As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal mArrayOffset As Int32) As Boolean
        ' Frame counter kept across calls, cycling from 1 to 199.
        Static BB As Byte

        Dim Nachfrage2 As Int32
        Dim ka As Boolean
        If PPI_Adress = 0 Then PPI_Adress = 2 ' Da x86 adressen immer einen offset von 2 hatten (die 24 adresse ist in wirklichkeit die 22')
        Dim SchreibDaten() As Byte
        Dim LongDBOffset, Datenlaenge, Datenbytes As Long
        Dim Datenlaenge2 As String
        Dim LangeDaten As Byte
        Dim Offset2 As Byte = 0
        ' Count of bytes covered by the checksum, positions 4 through 34 + 2*Anzahl; for example
        ' 100 words give 231, which still fits a Byte.
        LangeDaten = 31 + Anzahl * 2
        ' The whole frame is 37 + 2*Anzahl bytes, with the checksum and &H16 in the last two
        ' positions.
        ReDim SchreibDaten(36 + Anzahl * 2)
        SchreibDaten(0) = &H68
        SchreibDaten(1) = LangeDaten
        SchreibDaten(2) = LangeDaten
        SchreibDaten(3) = &H68
        SchreibDaten(4) = PPI_Adress 'SPS Adress
        SchreibDaten(5) = Offset2
        SchreibDaten(6) = &H7C
        SchreibDaten(7) = &H32
        SchreibDaten(8) = &H1 '01 Dialog initiation
        SchreibDaten(9) = 0
        SchreibDaten(10) = 0

        BB += 1
        If BB = 200 Then BB = 1
        SchreibDaten(11) = BB

        SchreibDaten(12) = 0 '00=NULL
        SchreibDaten(13) = 0
        SchreibDaten(14) = &HE 'Länge
        ' Bytes 15 and 16 carry 4 + 2*Anzahl as a big-endian pair.
        Datenlaenge = 4 + Anzahl * 2
        Datenlaenge2 = Right("0000" & Hex(Datenlaenge), 4)
        SchreibDaten(15) = Val("&H" & Mid(Datenlaenge2, 1, 2))
        SchreibDaten(16) = Val("&H" & Mid(Datenlaenge2, 3, 2))
        SchreibDaten(17) = 5
        SchreibDaten(18) = 1
        SchreibDaten(19) = &H12 'UD
        SchreibDaten(20) = &HA 'UD
        SchreibDaten(21) = &H10 'Write Service
        SchreibDaten(22) = 4 '4 = Wort  
        Datenlaenge2 = Right("0000" & Hex(Anzahl), 4)
        SchreibDaten(23) = Val("&H" & Mid(Datenlaenge2, 1, 2)) 'Ex Input Len
        SchreibDaten(24) = Val("&H" & Mid(Datenlaenge2, 3, 2)) 'Ex Input Len

        Dim DB_Bereich As Byte
        Dim Bereich As Int32 = 0
        Select Case DB
            Case 30000 ' Ex Input
                DB_Bereich = &H83
            Case 30001 ' Ausgang
                DB_Bereich = &H82
            Case 30002 ' Merker
                DB_Bereich = &H81
            Case Else
                DB_Bereich = &H84
                Bereich = 1
        End Select
        Datenlaenge2 = Right("0000" & Hex(Bereich), 4)
        SchreibDaten(25) = Val("&H" & Mid(Datenlaenge2, 1, 2)) 'Ex Input DataArea  
        SchreibDaten(26) = Val("&H" & Mid(Datenlaenge2, 3, 2)) 'Ex Input DataArea
        SchreibDaten(27) = DB_Bereich
        LongDBOffset = Offset * 8
        Datenlaenge2 = Right("000000" & Hex(LongDBOffset), 6)
        SchreibDaten(28) = Val("&H" & Mid(Datenlaenge2, 1, 2)) 'OffsetBoost
        SchreibDaten(29) = Val("&H" & Mid(Datenlaenge2, 3, 2)) 'Bufferangabe
        SchreibDaten(30) = Val("&H" & Mid(Datenlaenge2, 5, 2)) 'Bufferangabe Adress x 8
        SchreibDaten(31) = 0
        SchreibDaten(32) = 4
        ' Data length in bits, words times 16; for example 3 words give 48 = &H0030.
        Datenbytes = Anzahl * 16
        Datenlaenge2 = Right("0000" & Hex(Datenbytes), 4)
        SchreibDaten(33) = Val("&H" & Mid(Datenlaenge2, 1, 2))
        SchreibDaten(34) = Val("&H" & Mid(Datenlaenge2, 3, 2))

        ' Each word is sent high byte first. On a little-endian platform BitConverter.GetBytes
        ' returns the low byte first, so the two bytes are swapped.
        Dim GG As Int32 = 35
        Dim SchreibenArray(2) As Byte
        For Super As Int32 = 1 To Anzahl
            SchreibenArray = BitConverter.GetBytes(MyArray(29 + Super + mArrayOffset))
            SchreibDaten(GG) = SchreibenArray(1)
            GG += 1
            SchreibDaten(GG) = SchreibenArray(0)
            GG += 1
        Next
        ' The checksum covers positions 4 to GG - 1, the same span that LangeDaten counts.
        SchreibDaten(GG) = bMakeChecksum(SchreibDaten, 4, GG - 1)
        SchreibDaten(GG + 1) = &H16 'SYN
        bAnzahl = 0
        Sleep(10)
        SerialPort.Output = SchreibDaten
        Dim Sekunden2 As Int32 = Date.Now.Second
        Dim ZaehlerPointer As Int32 = 0
        ' Waits 2 to 3 seconds for an E5 acknowledge; any other first byte is ignored.
        Do Until (ZaehlerPointer >= 3) Or ka = True
            If Date.Now.Second <> Sekunden2 Then
                ZaehlerPointer += 1
                Sekunden2 = Date.Now.Second
            End If

            DatenEmpfangen()

            If bAnzahl >= 1 Then
                If bBuffer(0) = &HE5 Then
                    ka = True
                End If
            Else
                Sleep(1)
            End If
        Loop
        ' Without the acknowledge, ka stays False and the function returns False without a report.
        If ka Then
NochmalSenden:
            Dim AuftragAntworten(5) As Byte
            AuftragAntworten(0) = &H10
            AuftragAntworten(1) = PPI_Adress 'SPS Adress
            AuftragAntworten(2) = 0
            AuftragAntworten(3) = Nachfrage
            AuftragAntworten(4) = bMakeChecksum(AuftragAntworten, 1, 3)
            AuftragAntworten(5) = &H16 'SYN
            bAnzahl = 0
            ' für leichtere handhabung wird alles gelöscht
            For T As Int32 = 0 To 37
                bBuffer(T) = 0
            Next

            Sleep(20)
            SerialPort.Output = AuftragAntworten
            ka = False


            Sekunden2 = Date.Now.Second
            ZaehlerPointer = 0

            ' This poll wait ends at the second change of the wall-clock second, between 1 and 2
            ' seconds.
            Do Until (ZaehlerPointer >= 2) Or ka = True
                If Date.Now.Second <> Sekunden2 Then
                    ZaehlerPointer += 1
                    Sekunden2 = Date.Now.Second
                End If

                DatenEmpfangen()

                ' E5 flips Nachfrage and resends at once, up to nine times; the tenth E5 is
                ' reported as 10082.
                If bBuffer(0) = &HE5 Then
                    If Nachfrage = &H5C Then : Nachfrage = &H7C : Else : Nachfrage = &H5C : End If

                    Nachfrage2 = Nachfrage2 + 1
                    If Nachfrage2 < 10 Then
                        GoTo NochmalSenden
                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") kein zeichen", 10082, MyArray)
                        IsRunning = False
                        Ergebnis = ""
                        SchreibAuftrag = False
                        Exit Do
                    End If

                ElseIf bAnzahl >= 22 Then
                    If bBuffer(21) <> 255 Then
                        IsRunning = False
                        Ergebnis = ""
                        ka = True

                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Abgelehnt", 10081, MyArray)
                        SchreibAuftrag = False
                        Exit Do


                    End If
                    ka = True
                    SchreibAuftrag = True

                    Exit Do
                Else
                    Sleep(1)
                End If
            Loop
        End If


    End Function
    ''' <summary>
    ''' Job data copied from the job word array by DRANETRA_Auftrag: word 1 is the job type (2 read,
    ''' 3 write), 13 GR, 14 PV, 15 VarTyp, 22 station, 23 area, 24 offset and 25 word count. Offset
    ''' is used as a byte offset, two bytes per word.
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
