' Drives one serial port that talks to addressed stations with short ASCII commands, and passes
' each reply back as 16-bit words. DRANETRA_INIT sets up and opens the port from the init words.
' DRANETRA_Auftrag copies a job into gAuftrag and iCalrozoAuftrPuffer, then calls GoForGold.
' GoForGold builds the command text, and Auswertung sends it and polls the shared Buffer, which
' SerialPort_DataReceived fills under BufferLock. GoForGold then decodes the reply into words from
' 30 on. Every result or error goes out through the HostCallBack object, so it has to be set
' before DRANETRA_INIT, which reports through it unconditionally.
Option Explicit On 

Imports Schnittstellen
Imports System
Imports System.Text
Imports OpenNETCF.IO.Serial


''' <summary>
''' One instance drives one serial channel. Each job from DRANETRA_Auftrag runs synchronously: one ASCII
''' command is built, sent and answered with a CR-terminated reply, and the outcome goes back
''' through HostCallBack.
''' </summary>
Public Class DRANETRA_Type
    Implements iDRANETRA_Type
    ''' <summary>
    ''' Host callback set through HostCallBack; INIT, Auswertung, GoForGold and the serial error
    ''' handler call it without a null check.
    ''' </summary>
    Dim m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Job words are copied in by DRANETRA_Auftrag, and results are written from word 30 on. The whole
    ''' array goes to the host with every DRANETRA_Fehler and DRANETRA_AuftragFertig call.
    ''' </summary>
    Private iCalrozoAuftrPuffer(300) As Int16
    Dim m_AuftragNR As Int16
    ''' <summary>
    ''' Returned unchanged by DRANETRA_Version.
    ''' </summary>
    Const Version As String = "ADAM 4/5k V1.6.4 "
    Dim m_KanalNR As Int16

    Dim DLE As String = Chr(16)
    Dim STX As String = Chr(2)
    Dim ETX As String = Chr(3)
    Dim NAK As String = Chr(21)

    Dim SollAnzahl As Integer
    Dim STACKBUFFER As String
    Const SocketTyp As Integer = 0
    Dim Verbindungshandle As Integer

    ''' <summary>
    ''' Text received so far, decoded as ASCII. SerialPort_DataReceived appends to it. LeereBuffer
    ''' clears it. Auswertung strips the echo from it and waits for a trailing CR, and GoForGold
    ''' then parses the reply left in it.
    ''' </summary>
    Dim Buffer As String = String.Empty
    ''' <summary>
    ''' Guards the append in SerialPort_DataReceived against the clear and echo-strip done on the
    ''' calling thread.
    ''' </summary>
    Private ReadOnly BufferLock As New Object
    ''' <summary>
    ''' Opened on "COM1" by default; DRANETRA_INIT replaces the port name before opening.
    ''' </summary>
    Public WithEvents SerialPort As New OpenNETCF.IO.Serial.Port("COM1")

    Dim SK_Status(255) As Int16
    ''' <summary>
    ''' Reply to the "M" query for each station number 0..255, used as a device identity. An empty
    ''' or Nothing entry means not yet identified, so GoForGold queries it again. The ROM read
    ''' branches on the value "4051".
    ''' </summary>
    Dim Endgerät(255) As String

    ''' <summary>
    ''' DRANETRA_Auftrag only starts a job while this timer is disabled, and GoForGold disables it
    ''' at the start of each job.
    ''' </summary>
    Dim Timer1 As New System.Windows.Forms.Timer
    Dim z1 As Int32
    ''' <summary>
    ''' Must be empty for DRANETRA_Auftrag to accept a job; GoForGold's exception path sets it to
    ''' the message and then clears it again at once.
    ''' </summary>
    Dim Ergebnis As String
    Dim Daten As String
    Dim m_Status As Int16
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim ModusEvent As Boolean

    ''' <summary>
    ''' Parameters of the current job, filled by DRANETRA_Auftrag and read by GoForGold, Auswertung
    ''' (debug text) and VDFZuordnen.
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure
    Structure Auftrag_Structure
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
    End Structure


    Dim RefNR As Int16
    Dim DebugMode As Boolean
    Dim SPB As Int16
    ''' <summary>
    ''' Number of resends Auswertung allows after a timeout, taken as init word 4 plus 1.
    ''' </summary>
    Dim Fehlertoleranz As Int16
    Dim Baudrate As String

    Dim vWert As Double
    Dim NOP As String
    Dim NOP1 As String
    Dim NOP2 As String
    Dim Int1 As Int16
    Dim Int2 As Int16
    Dim RetSingle As Single
    Dim RetLong As Int32
    Dim RetString As String



    ''' <summary>
    ''' Public words; GoForGold sets word 13 to 0 and word 1 to 1 after each successful read or
    ''' write.
    ''' </summary>
    Public iDranetraInDat(19) As Int16
    Dim P As Int16
    Dim S As Int16
    Dim IsRunning As Boolean
    ''' <summary>
    ''' Re-entry guard for DRANETRA_Auftrag; it is True only while a call is being handled.
    ''' </summary>
    Dim BinNochDran As Boolean
    Dim TT0 As Long
    Dim TT1 As Long
    Dim TT2 As Long
    Dim TT3 As Long


#Region "Receive Event"

    ''' <summary>
    ''' Reads all bytes pending in the driver and appends them to Buffer as text. Any byte above 127
    ''' becomes "?" through the ASCII decoding.
    ''' </summary>
    Private Sub SerialPort_DataReceived() Handles SerialPort.DataReceived

        If (Not SerialPort.IsOpen) Then
            Return    ' not ready to receive - this should not happen
        End If

        Dim b(SerialPort.InBufferCount - 1) As Byte
        b = SerialPort.Input
        If (b.Length > 0) Then

            SyncLock BufferLock
                Buffer = Buffer & System.Text.Encoding.ASCII.GetString(b, 0, b.Length)
            End SyncLock

            If DebugMode = True Then
                If (InStr(1, Buffer, vbCr) <> 0) Then


                End If
            End If


        End If
    End Sub
#End Region

#Region "Fehler Event"
    ''' <summary>
    ''' Passes the driver's error text to the host only in debug mode (code 0), then pauses the
    ''' handler for 50 ms.
    ''' </summary>
    Private Sub SerialPort_OnError(ByVal Description As String) Handles SerialPort.OnError
        If (DebugMode = True) Then

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Serial Port" & Description, 0, iCalrozoAuftrPuffer)
        End If
        System.Threading.Thread.Sleep(50)
    End Sub
#End Region

#Region "Implements DRANETRA_HostCallBack"
    Public Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return (m_DRANETRA_Status)
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property
#End Region

#Region "Implements DRANETRA_VERSION"
    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property
#End Region

#Region "Implements DRANETRA_INIT"

    ''' <summary>
    ''' Init word layout as used here: word 1 is the COM number (1..99), word 4 the retry count,
    ''' word 5 the baud code, word 6 the framing bits and word 19 bit 0 debug. Word 9 returns the
    ''' status: 0 means open, 1000 a bad port number, 1007 a port that did not open.
    ''' </summary>
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        Try
            m_KanalNR = KanalNR
            ' Bit 0 of word 19 switches debug on here. DRANETRA_Auftrag sets it again from word 29 for
            ' every job.
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If

            ' Word 9 is cleared first, so every exit leaves either 0 or the error code set below
            ' it.
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            If (DebugMode = True) Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, iCalrozoAuftrPuffer)
            End If

            ' A port number such as 0 or 100 returns 1000 at once, and the port is not touched.
            If (iVKKInit(1) < 1) Or (iVKKInit(1) > 99) Then
                iVKKInit(9) = 1000   ' COMx
                Exit Sub
            End If
            ' For example, word 1 = 3 gives the name "COM3:". An already open port is closed
            ' before the new settings are applied.
            SerialPort.PortName = "COM" & iVKKInit(1).ToString & ":"
            If (SerialPort.IsOpen = True) Then SerialPort.Close()


            ' The code is the baud rate divided by 10, for example 960 for 9600 or 11520 for
            ' 115200; 11 stands for 110. Any other code, such as 480, falls back to 9600.
            Select Case iVKKInit(5)
                Case 11
                    SerialPort.Settings.BaudRate = CType((110), OpenNETCF.IO.Serial.BaudRates)
                Case 30
                    SerialPort.Settings.BaudRate = CType((300), OpenNETCF.IO.Serial.BaudRates)
                Case 60
                    SerialPort.Settings.BaudRate = CType((600), OpenNETCF.IO.Serial.BaudRates)
                Case 120
                    SerialPort.Settings.BaudRate = CType((1200), OpenNETCF.IO.Serial.BaudRates)
                Case 240
                    SerialPort.Settings.BaudRate = CType((2400), OpenNETCF.IO.Serial.BaudRates)
                Case 960
                    SerialPort.Settings.BaudRate = CType((9600), OpenNETCF.IO.Serial.BaudRates)
                Case 1440
                    SerialPort.Settings.BaudRate = CType((14400), OpenNETCF.IO.Serial.BaudRates)
                Case 1920
                    SerialPort.Settings.BaudRate = CType((19200), OpenNETCF.IO.Serial.BaudRates)
                Case 3840
                    SerialPort.Settings.BaudRate = CType((38400), OpenNETCF.IO.Serial.BaudRates)
                Case 11520
                    SerialPort.Settings.BaudRate = CType((115200), OpenNETCF.IO.Serial.BaudRates)
                Case Else
                    SerialPort.Settings.BaudRate = CType((9600), OpenNETCF.IO.Serial.BaudRates)
            End Select


            ' Word 6 bit 4 enables parity and bit 8 picks odd over even. For example, 12 gives
            ' odd, 4 gives even, and 8 on its own gives none.
            If (iVKKInit(6) And 4) Then
                If (iVKKInit(6) And 8) Then
                    SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.odd
                Else
                    SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.even
                End If

            Else
                SerialPort.Settings.Parity = OpenNETCF.IO.Serial.Parity.none
            End If


            ' Bit 1 selects 7 data bits and bit 2 two stop bits. For example, word 6 = 7 gives
            ' even parity, 7 data bits and 2 stop bits.
            If (iVKKInit(6) And 1) Then
                SerialPort.Settings.ByteSize = 7
            Else
                SerialPort.Settings.ByteSize = 8
            End If

            If (iVKKInit(6) And 2) Then
                SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.two
            Else
                SerialPort.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.one
            End If

            SerialPort.InputLen = 0
            SerialPort.RThreshold = 1      ' Number of bytes in input buffer before DataReceived gets triggered
            SerialPort.SThreshold = 0         'nicht auf Ausgabeleere warten
            SerialPort.DetailedSettings.RTSControl = OpenNETCF.IO.Serial.RTSControlFlows.enable

            ' If Open raises an exception, the Catch below sets 1007; if it returns with the port
            ' still closed, word 9 becomes 1007 here.
            SerialPort.Open()
            If (SerialPort.IsOpen <> True) Then
                iVKKInit(9) = 1007
            End If
            ' For example, word 4 = 1 makes Fehlertoleranz 2, so Auswertung sends a command up to
            ' three times.
            Fehlertoleranz = iVKKInit(4) + 1


            If (SerialPort.IsOpen = True) Then iVKKInit(9) = 0
            ' Reported with code 0 whether or not the port opened; word 9 carries the real
            ' outcome.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Init ok :)", 0, iCalrozoAuftrPuffer)
            ' Drops anything received during setup so the first job's reply starts clean.
            LeereBuffer()

        Catch
            ' An exception after a successful open leaves word 9 unchanged, for example when
            ' HostCallBack is still Nothing at the line above.
            If (SerialPort.IsOpen <> True) Then iVKKInit(9) = 1007
        End Try
    End Sub
#End Region


#Region "Implements DRANETRA_Auftrag"

    ''' <summary>
    ''' Job word layout: 1 is the type (2 read, 3 write), 13 GR, 14 PV, 15 VarTyp, 22 station, 23
    ''' area, 24 offset, 25 count, and 29 bit 0 debug. The whole job, including the host callback,
    ''' runs before this call returns. A job that arrives while one is running, or while the timer
    ''' or Ergebnis blocks it, is dropped with no callback.
    ''' </summary>
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Int16, ByRef iVKKDat() As Int16, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        If (BinNochDran = True) Then Exit Sub
        BinNochDran = True
        If (iVKKDat(29) And 1) Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        If (Timer1.Enabled = False) And (Ergebnis = "") Then
            m_AuftragNR = AuftragNR

            gAuftrag.Station = iVKKDat(22)
            gAuftrag.GR = iVKKDat(13)
            gAuftrag.PV = iVKKDat(14)
            gAuftrag.VarTyp = iVKKDat(15)
            gAuftrag.Station = iVKKDat(22)
            gAuftrag.Datenbereich = iVKKDat(23) ' 0  (RAM) 1 ROM 2 Befehl 10-19 Störplatz Rein 20-29 Störplatz raus 255=
            gAuftrag.Offset = iVKKDat(24)
            gAuftrag.Anzahl = iVKKDat(25)
            gAuftrag.ServerName = Trim(sServerName)
            gAuftrag.TopicName = sTopicName
            gAuftrag.GlobalName = sGlobalName
            gAuftrag.Auftragstyp = iVKKDat(1)

            ' Every word is copied into the 301-word result buffer, so iVKKDat may hold at most
            ' 301 entries.
            For i As Int16 = 0 To UBound(iVKKDat)

                iCalrozoAuftrPuffer(i) = iVKKDat(i)

            Next
            ' Runs synchronously; DRANETRA_AuftragFertig or DRANETRA_Fehler has already been
            ' called when this returns.
            GoForGold()

            TT0 = Environment.TickCount

        End If
        BinNochDran = False

    End Sub
#End Region

#Region "Implements DRANETRA_Beenden"
    ''' <summary>
    ''' Only closes the port; any close error is ignored and the init words are not changed.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden

        Try
            SerialPort.Close()
        Catch

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Two uppercase hex digits. For example, 10 gives "0A" and 255 gives "FF"; above 255 only the
    ''' last two digits remain, so 256 gives "00".
    ''' </summary>
    Public Function MakeStation(ByVal station As Integer) As String
        MakeStation = Right$("00" & Hex(station), 2)
    End Function

    ''' <summary>
    ''' Four characters, least significant byte first. For example, &amp;H01020304 gives Chr(4)
    ''' &amp; Chr(3) &amp; Chr(2) &amp; Chr(1).
    ''' </summary>
    Public Function LongToString(ByVal Inlong As Long) As String
        On Error Resume Next
        Dim strTemp As String
        strTemp = Right$("00000000" & Hex(Inlong), 8)
        LongToString = Chr(Val("&H" & Mid$(strTemp, 7, 2))) & _
            Chr(Val("&H" & Mid$(strTemp, 5, 2))) & _
            Chr(Val("&H" & Mid$(strTemp, 3, 2))) & _
            Chr(Val("&H" & Mid$(strTemp, 1, 2)))
    End Function

    ''' <summary>
    ''' Reverse of LongToString: the first character is the low byte, so Chr(4) &amp; Chr(3) &amp;
    ''' Chr(2) &amp; Chr(1) gives &amp;H01020304.
    ''' </summary>
    Function StringToLong(ByVal Instring) As Long
        On Error Resume Next
        Dim Temp As String
        Temp = Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 4, 1))), 2) & _
            Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 3, 1))), 2) & _
            Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 2, 1))), 2) & _
            Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 1, 1))), 2)
        StringToLong = CLng("&H" & Temp)
    End Function

    ''' <summary>
    ''' Two characters, low byte first. For example, &amp;H1234 gives Chr(&amp;H34) &amp;
    ''' Chr(&amp;H12); only the low 16 bits are kept.
    ''' </summary>
    Function IntToString(ByVal Inlong As Integer) As String
        On Error Resume Next
        Dim strTemp As String
        strTemp = Right$("0000" & Hex(Inlong), 4)
        IntToString = Chr(Val("&H" & Mid$(strTemp, 3, 2))) & _
                Chr(Val("&H" & Mid$(strTemp, 1, 2)))

    End Function

    ''' <summary>
    ''' Reverse of IntToString, giving a value from 0 to 65535; the first character is the low byte.
    ''' </summary>
    Function StringToInt(ByVal Instring) As Integer
        On Error Resume Next
        Dim Temp As String

        Temp = Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 2, 1))), 2) & _
            Microsoft.VisualBasic.Right$("00" & Hex(Asc(Mid$(Instring, 1, 1))), 2)
        StringToInt = CInt("&H" & Temp)

    End Function

    ''' <summary>
    ''' Replaces every comma with a period, for example "12,500" becomes "12.500". This keeps a
    ''' period in outgoing numbers whatever decimal separator Format used.
    ''' </summary>
    Function RemoveKomma(ByVal Instring As String) As String

        Dim i As Integer
        For i = 1 To Len(Instring)
            If (Mid(Instring, i, 1) = ",") Then
                Mid(Instring, i, 1) = "."
            End If
        Next
        RemoveKomma = Instring
    End Function

    ''' <summary>
    ''' Reinterprets the 32 bits as an IEEE single; for example, &amp;H3F800000 gives 1.0.
    ''' </summary>
    Sub IEEE_FestpInGleitp(ByVal loFestpDW As Integer, ByRef siGleitp As Single)
        Dim bytes() As Byte = BitConverter.GetBytes(loFestpDW)
        siGleitp = BitConverter.ToSingle(bytes, 0)
    End Sub

    ''' <summary>
    ''' Gives the IEEE bit pattern of the single; for example, 1.0 gives &amp;H3F800000. siGleitp is
    ''' read, not changed.
    ''' </summary>
    Sub IEEE_GleitpInFestp(ByRef siGleitp As Single, ByRef loFestpDW As Integer)
        Dim bytes() As Byte = BitConverter.GetBytes(siGleitp)
        loFestpDW = BitConverter.ToInt32(bytes, 0)
    End Sub


    ''' <summary>
    ''' Sends Daten plus CR and waits for a reply ending in CR. On True, Buffer holds that reply
    ''' with the CR still on it. Each attempt ends after Date.Now.Second has changed three times,
    ''' which is a bit over 2 to 3 seconds. After that it resends while the retry count Prz stays
    ''' within Fehlertoleranz, and each resend is reported with code 0. For example, with
    ''' Fehlertoleranz 1 it sends twice and then returns False.
    ''' </summary>
    Function Auswertung(ByVal Daten As String) As Boolean
        Dim SOK As String

        Dim z As Integer
        Dim Sekunde As Integer
        Dim Prz As Integer
        Prz = 0
        Sekunde = Date.Now.Second
wiederholung:
        If (DebugMode = True) Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " >" & gAuftrag.Station.ToString & "[" & Endgerät(gAuftrag.Station) & "]: " & Daten, 0, iCalrozoAuftrPuffer)
        End If
        SOK = Daten & vbCr
        ' Clears stale input before sending so earlier bytes cannot be mistaken for this reply.
        LeereBuffer()
        Me.Seriell_Output(Daten & vbCr)
        Do
            If Buffer.Length > 0 Then
                SyncLock BufferLock
                    ' If the device echoes the command, the echo plus CR is cut off the front.
                    ' Otherwise the CR at the end of the echo would count as the end of the reply.
                    If (Buffer.Length >= SOK.Length) AndAlso (Microsoft.VisualBasic.Left(Buffer, SOK.Length) = SOK) Then
                        If (Buffer.Length > SOK.Length) Then
                            Buffer = Microsoft.VisualBasic.Right(Buffer, Buffer.Length - SOK.Length)

                        Else
                            Buffer = ""
                        End If
                    End If
                End SyncLock

                If (Microsoft.VisualBasic.Right(Buffer, 1) = vbCr) Then
                    Auswertung = True
                    If (DebugMode = True) Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " <" & gAuftrag.Station.ToString & ":" & Microsoft.VisualBasic.Left(Buffer, Len(Buffer) - 1), 0, iCalrozoAuftrPuffer)
                    End If
                    Exit Function
                End If
            End If

            ' z counts second changes within one attempt, and the attempt times out on the third.
            If (Sekunde <> Date.Now.Second) Then
                Sekunde = Date.Now.Second
                z = z + 1
                If (z > 2) Then
                    Prz = Prz + 1
                    If Prz <= Fehlertoleranz Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Fehlerwiederholung:" & Prz.ToString, 0, iCalrozoAuftrPuffer)
                        z = 0
                        ' Goes back to log, clear and resend; z starts again at 0 for the new
                        ' attempt.
                        GoTo wiederholung
                    End If
                    Exit Do
                End If
            End If
        Loop
        Auswertung = False
    End Function

    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Runs the job in gAuftrag: Auftragstyp 2 reads and 3 writes. Other values only refresh the
    ''' station's Endgerät entry. Results go to DRANETRA_AuftragFertig, errors to DRANETRA_Fehler as 10000 +
    ''' code.
    ''' </summary>
    Public Sub GoForGold()

        ' Call counter kept across calls and reset to 0 after 32000.
        Static Durchlauf As Integer
        Dim Sekunde As Integer
        Durchlauf = Durchlauf + 1
        If Durchlauf > 32000 Then Durchlauf = 0
        Timer1.Enabled = False


        TT1 = Environment.TickCount
        Dim Dummy(10240) As Byte
        IsRunning = True

        Dim i, j As Integer
        Dim k As Integer = 1

        ' The first job for a station sends "$" + station + "M". On success the trailing CR is
        ' removed, and for a reply starting with "!" the first three characters are dropped. For
        ' example, "!0A4051" is stored as "4051". On failure the entry stays empty, so the next
        ' job asks again.
        If Endgerät(gAuftrag.Station) Is Nothing Then Endgerät(gAuftrag.Station) = ""

        If (Endgerät(gAuftrag.Station).Length = 0) Then
            Daten = "$" & MakeStation(gAuftrag.Station) & "M"
            Buffer = ""
            ' The Boolean result lands in an Integer: True becomes -1 and False 0. The comparisons
            ' with True below depend on this.
            Sekunde = Auswertung(Daten)
            If Sekunde = True Then
                If (Microsoft.VisualBasic.Right(Buffer, 1) = vbCr) Then
                    Buffer = Microsoft.VisualBasic.Left(Buffer, Len(Buffer) - 1)
                End If
                If (Microsoft.VisualBasic.Left(Buffer, 1) = "!") Then
                    Buffer = Microsoft.VisualBasic.Right(Buffer, Len(Buffer) - 3)
                End If
                Endgerät(gAuftrag.Station) = Buffer

            End If
            Buffer = ""

            Daten = ""

        End If
        Dim y1 As Integer

        Try
            Select Case gAuftrag.Auftragstyp
                Case 2
                    ' Clears result words 30..285 so that words not filled by this read return as
                    ' 0.
                    For i = 0 To 255
                        iCalrozoAuftrPuffer(30 + i) = 0
                    Next


                    ' 0  (RAM) 1 ROM 2 Befehl 10-19 Störplatz Rein 20-29 Störplatz raus 255=
                    Daten = ""
                    ' RAM read: offset 0 sends "#" + station, any other offset adds offset - 1 in
                    ' hex. For example, station 1 and offset 3 give "#012".
                    If gAuftrag.Datenbereich = 0 Then ' Ram Bereich
                        Select Case gAuftrag.Offset
                            Case 0
                                Daten = "#" & MakeStation(gAuftrag.Station)
                            Case Else
                                Daten = "#" & MakeStation(gAuftrag.Station) & Hex(gAuftrag.Offset - 1)
                        End Select

                    End If
                    ' Areas 1 and 2 send the same "$" + station + "6" query and differ only in how
                    ' the reply is decoded.
                    If gAuftrag.Datenbereich = 1 Then 'ROM Bereich
                        Daten = "$" & MakeStation(gAuftrag.Station) & "6"
                    End If
                    If gAuftrag.Datenbereich = 2 Then   'Befehle
                        Daten = "$" & MakeStation(gAuftrag.Station) & "6"
                    End If
                    ' Areas 10..19 send "S" plus (area - 10), and a non-zero offset adds "C" plus
                    ' (offset - 1) in decimal. For example, area 12 and offset 4 at station 1 give
                    ' "#01S2C3".
                    If gAuftrag.Datenbereich > 9 And gAuftrag.Datenbereich < 20 Then 'Störplatz rein

                        Daten = "#" & MakeStation(gAuftrag.Station) & "S" & gAuftrag.Datenbereich - 10
                        If gAuftrag.Offset = 0 Then GoTo DisCon
                        Daten = Daten & "C" & gAuftrag.Offset - 1
DisCon:
                    End If
                    ' For example, area 21 at station 1 gives "$01S16".
                    If gAuftrag.Datenbereich > 19 And gAuftrag.Datenbereich < 30 Then 'Störplatz raus

                        Daten = "$" & MakeStation(gAuftrag.Station) & "S" & gAuftrag.Datenbereich - 20 & "6"
                    End If

                    ' An area matching none of the cases above leaves Daten empty; then nothing is
                    ' sent and no callback is made for this read.
                    If Daten <> "" Then

                        Sekunde = Auswertung(Daten)
                        If Sekunde = True Then ' Wert aus Buffer an richtige Adresse innerhalb der Station
                            If DebugMode = True Then
                            End If

                            ' Removes the trailing CR, then one leading "!" and then one leading
                            ' ">", in that order.
                            If (Microsoft.VisualBasic.Right(Buffer, 1) = vbCr) Then
                                Buffer = Microsoft.VisualBasic.Left(Buffer, Len(Buffer) - 1)
                            End If
                            If (Microsoft.VisualBasic.Left(Buffer, 1) = "!") Then
                                Buffer = Microsoft.VisualBasic.Right(Buffer, Len(Buffer) - 1)
                            End If
                            If (Microsoft.VisualBasic.Left(Buffer, 1) = ">") Then
                                Buffer = Microsoft.VisualBasic.Right(Buffer, Len(Buffer) - 1)
                            End If
                            If gAuftrag.Datenbereich > 9 And gAuftrag.Datenbereich < 20 Then 'Störplatz rein
                                ' Offset 0 reads 7-character fields, each converted by MyCDbl.
                                ' VDFZuordnen advances j itself for two-word types, on top of the
                                ' j + 1 here. For example, with VarTyp 5 the first field fills
                                ' words 30 and 31 and the second starts at word 32.
                                If (gAuftrag.Offset = 0) Then
                                    j = 0
                                    For i = 1 To Len(Buffer) Step 7
                                        vWert = MyCDbl(Left$(Buffer, 7))
                                        Buffer = Right$(Buffer, Len(Buffer) - 7)

                                        Call VDFZuordnen(vWert, j)
                                        j = j + 1

                                    Next i
                                Else
                                    vWert = Val(Buffer)
                                    j = 0

                                    Call VDFZuordnen(vWert, j)
                                End If
                            End If
                            If gAuftrag.Datenbereich > 19 And gAuftrag.Datenbereich < 30 Then 'Störplatz raus
                                ' Drops two characters and reads the next four as hex; for
                                ' example, "0A00FF" gives "00FF", which is 255.
                                Buffer = Microsoft.VisualBasic.Right$(Buffer, Len(Buffer) - 2)
                                Buffer = Microsoft.VisualBasic.Left(Buffer, 4)
                                vWert = Val("&H" & Buffer)
                                j = 0
                                Call VDFZuordnen(vWert, j)
                            End If
                            If gAuftrag.Datenbereich = 0 Then ' RAM Bereich
                                ' VarTyp 0..3 and 7 with a count of 1 store the rounded value in
                                ' word 30; a value outside the Int16 range throws and is reported
                                ' as 10009. Larger counts read 7-character fields, count/2 of them
                                ' (at most 8), and store each as single bits: high half in word 31
                                ' + 2j, low half in word 30 + 2j. For example, "+01.500" gives
                                ' &H3FC00000, so word 31 = &H3FC0 and word 30 = 0.
                                Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                                    Case 0, 1, 2, 3, 7
                                        If gAuftrag.Anzahl = 1 Then
                                            vWert = Val(Buffer)
                                            iCalrozoAuftrPuffer(30) = Convert.ToInt16(vWert)
                                        Else
                                            Dim StringArray(16) As String
                                            Dim imax As Integer = Len(Buffer) / 7
                                            Dim ImaxF As Integer = gAuftrag.Anzahl / 2
                                            For i = 1 To Buffer.Length Step 7
                                                StringArray(y1) = Microsoft.VisualBasic.Mid(Buffer, i, 7)
                                                y1 = y1 + 1
                                            Next i
                                            For j = 0 To ImaxF - 1

                                                If (j < 8) Then

                                                    RetSingle = MyCDbl(StringArray(j))

                                                    IEEE_GleitpInFestp(RetSingle, RetLong)
                                                    NOP = Trim$(Hex$(RetLong))
                                                    If Len(NOP) < 8 Then NOP = StrDup(8 - Len(NOP), "0") & NOP
                                                    iCalrozoAuftrPuffer(31 + j * 2) = Val("&h" & Microsoft.VisualBasic.Left$(NOP, 4))
                                                    iCalrozoAuftrPuffer(30 + j * 2) = Val("&h" & Microsoft.VisualBasic.Right$(NOP, 4))

                                                End If
                                            Next j

                                        End If


                                    ' Stores a 32-bit integer as two words, high half in word 31.
                                    ' For example, 70000 is hex "00011170", so word 31 = 1 and
                                    ' word 30 = &H1170.
                                    Case 4
                                        vWert = Val(Buffer)
                                        NOP = Microsoft.VisualBasic.Right$(Trim$(Hex$(vWert)), 8)
                                        If Len(NOP) < 8 Then NOP = StrDup(8 - Len(NOP), "0") & NOP
                                        iCalrozoAuftrPuffer(31) = Val("&h" & Microsoft.VisualBasic.Left$(NOP, 4))
                                        iCalrozoAuftrPuffer(30) = Val("&h" & Microsoft.VisualBasic.Right$(NOP, 4))


                                    ' Stores the IEEE single bits of the value, high half in word
                                    ' 31 and low half in word 30.
                                    Case 5
                                        vWert = Val(Buffer)
                                        RetSingle = vWert
                                        IEEE_GleitpInFestp(RetSingle, RetLong)
                                        NOP = Trim$(Hex$(RetLong))
                                        If Len(NOP) < 8 Then NOP = StrDup(8 - Len(NOP), "0") & NOP

                                        iCalrozoAuftrPuffer(31) = Val("&h" & Microsoft.VisualBasic.Left$(NOP, 4))
                                        iCalrozoAuftrPuffer(30) = Val("&h" & Microsoft.VisualBasic.Right$(NOP, 4))

                                    ' Text: the reply is padded with Chr(0) and packed two
                                    ' characters per word, the first character in the high byte.
                                    ' For example, "AB" gives &H4142. P moves on twice per pass,
                                    ' so count words are filled from word 30 on.
                                    Case 6
                                        vWert = Val(Buffer)
                                        RetString = Buffer & StrDup(gAuftrag.Anzahl * 2, Chr(0))
                                        S = 0
                                        For P = 1 To gAuftrag.Anzahl * 2
                                            NOP1 = Mid(RetString, P, 1)
                                            NOP2 = Mid(RetString, P + 1, 1)
                                            Int1 = Asc(NOP1)
                                            Int2 = Asc(NOP2)
                                            iCalrozoAuftrPuffer(30 + S) = Int1 * 256 + Int2
                                            S = S + 1
                                            P = P + 1

                                        Next
                                End Select
                            End If
                            If gAuftrag.Datenbereich = 1 Then 'ROM Bereich
                                ' A station identified as "4051" gives the first four hex digits.
                                ' Other replies are left-padded to 8 digits, with the low four
                                ' going to word 30 and the high four to Int2. For example, "1234"
                                ' gives word 30 = &H1234 and Int2 = 0.
                                If Endgerät(gAuftrag.Station) = "4051" Then
                                    Int1 = CType(Val("&H" & Microsoft.VisualBasic.Mid(Buffer, 1, 4)), Int32)
                                Else
                                    Buffer = Microsoft.VisualBasic.Right$("00000000" & Buffer, 8)
                                    Int1 = CType(Val("&H" & Microsoft.VisualBasic.Mid$(Buffer, 5, 4)), Int32)
                                    Int2 = CType(Val("&H" & Microsoft.VisualBasic.Mid(Buffer, 1, 4)), Int32)

                                End If
                                iCalrozoAuftrPuffer(30) = Int1

                                Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                                    Case 0, 1, 2, 3, 7
                                    ' VarTyp 4 or 5, or a count of 2, also returns the high half
                                    ' in word 31.
                                    Case 4, 5
                                        iCalrozoAuftrPuffer(31) = Int2
                                End Select
                                If gAuftrag.Anzahl = 2 Then
                                    iCalrozoAuftrPuffer(31) = Int2
                                End If

                            End If
                            If gAuftrag.Datenbereich = 2 Then ' Befehl Bereich
                                ' gAuftrag.Offset = 0-99 Key
                                Buffer = Microsoft.VisualBasic.Right$(Buffer, Len(Buffer) - 2)
                                vWert = Val(Buffer)
                                Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                                    Case 0, 1, 2, 3, 7
                                        iCalrozoAuftrPuffer(30) = vWert
                                    Case 4
                                        NOP = Microsoft.VisualBasic.Right$(Trim$(Hex$(vWert)), 8)
                                        If Len(NOP) < 8 Then NOP = StrDup(8 - Len(NOP), "0") & NOP
                                        iCalrozoAuftrPuffer(31) = Val("&h" & Microsoft.VisualBasic.Left$(NOP, 4))
                                        iCalrozoAuftrPuffer(30) = Val("&h" & Microsoft.VisualBasic.Right$(NOP, 4))

                                    Case 5
                                        RetSingle = vWert
                                        IEEE_GleitpInFestp(RetSingle, RetLong)
                                        NOP = Trim$(Hex$(RetLong))
                                        If Len(NOP) < 8 Then NOP = StrDup(8 - Len(NOP), "0") & NOP
                                        iCalrozoAuftrPuffer(31) = Val("&h" & Microsoft.VisualBasic.Left$(NOP, 4))
                                        iCalrozoAuftrPuffer(30) = Val("&h" & Microsoft.VisualBasic.Right$(NOP, 4))

                                    Case 6
                                        ' The number is turned back into text, so VarTyp 6 packs
                                        ' the digits of the value and not the raw reply.
                                        RetString = vWert
                                        S = 0
                                        For P = 1 To gAuftrag.Anzahl * 2
                                            NOP1 = Mid(RetString, P, 1)
                                            NOP2 = Mid(RetString, P + 1, 1)
                                            Int1 = Asc(NOP1)
                                            Int2 = Asc(NOP2)
                                            iCalrozoAuftrPuffer(30 + S) = Int1 * 256 + Int2
                                            S = S + 1
                                            P = P + 1

                                        Next

                                End Select
                            End If
                            iDranetraInDat(13) = 0
                            iDranetraInDat(1) = 1

                            ' The host receives the whole buffer, including the job words copied
                            ' in by DRANETRA_Auftrag.
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iCalrozoAuftrPuffer)


                        Else
                            ' Auswertung returned False, so Sekunde is 0 and the reported code is
                            ' 10000.
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + Sekunde, iCalrozoAuftrPuffer)

                        End If
                    End If


                Case 3
                    Daten = ""
                    ' RAM write: VarTyp 0..3 and 7 take word 30. VarTyp 4 joins word 31 (high) and
                    ' word 30 (low) into an Int32, and VarTyp 5 reads the same 32 bits as a
                    ' single.
                    If gAuftrag.Datenbereich = 0 Then ' RAM Bereich
                        Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                            Case 0, 1, 2, 3, 7
                                vWert = iCalrozoAuftrPuffer(30)
                            Case 4
                                NOP = Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(31)), 4) & Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(30)), 4)
                                vWert = Convert.ToInt32(NOP, 16)
                            Case 5
                                RetLong = Convert.ToInt32(Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(31)), 4) & Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(30)), 4), 16)
                                IEEE_FestpInGleitp(RetLong, RetSingle)
                                vWert = RetSingle
                        End Select
                        ' Clamped to ±99 because the "00.000" format has room for two integer
                        ' digits; for example, 150 is sent as "+99.000".
                        If (vWert > 99) Then vWert = 99
                        If (vWert < -99) Then vWert = -99

                        ' A positive value gets an explicit "+", and a negative one keeps Format's
                        ' "-". For example, 12.5 at station 1 gives "#01+12.500", and -5 gives
                        ' "#01-05.000". With an offset, "C" plus the last hex digit of offset - 1
                        ' comes first, so offset 3 gives "#01C2+12.500" and offset 17 gives digit
                        ' "0".
                        If gAuftrag.Offset = 0 Then
                            If vWert < 0 Then
                                Daten = "#" & MakeStation(gAuftrag.Station) & RemoveKomma(Format(vWert, "00.000"))
                            Else
                                Daten = "#" & MakeStation(gAuftrag.Station) & "+" & RemoveKomma(Format(vWert, "00.000"))
                            End If
                        Else
                            If vWert < 0 Then
                                Daten = "#" & MakeStation(gAuftrag.Station) & "C" & Microsoft.VisualBasic.Right(Hex(gAuftrag.Offset - 1), 1) _
                                        & RemoveKomma(Format(vWert, "00.000"))
                            Else
                                Daten = "#" & MakeStation(gAuftrag.Station) & "C" & Microsoft.VisualBasic.Right(Hex(gAuftrag.Offset - 1), 1) _
                                & "+" & RemoveKomma(Format(vWert, "00.000"))
                            End If
                        End If

                    End If
                    ' ROM write sends "00" plus the low two hex digits of word 30; for example, 9
                    ' at station 1 gives "#010009".
                    If gAuftrag.Datenbereich = 1 Then 'ROM Bereich
                        Int1 = iCalrozoAuftrPuffer(30)
                        Daten = "#" & MakeStation(gAuftrag.Station) & "00" & Microsoft.VisualBasic.Right$("00" & Hex(Int1), 2)
                    End If

                    If gAuftrag.Datenbereich > 19 And gAuftrag.Datenbereich < 30 Then 'Störplatz raus
                        Int1 = iCalrozoAuftrPuffer(30)
                        ' VarTyp 1 adds "1", the offset in hex and two value digits. For example,
                        ' area 21, offset 10 and value 5 give "#01S11A05". VarTyp 2 gives
                        ' "#01S10005", and other types four digits: "#01S1000005".
                        Select Case gAuftrag.VarTyp
                            Case 1
                                Daten = "#" & MakeStation(gAuftrag.Station) & "S" & gAuftrag.Datenbereich - 20 & _
                                        "1" & Hex(gAuftrag.Offset) & Microsoft.VisualBasic.Right$("00" & Hex(Int1), 2)

                            Case 2
                                Daten = "#" & MakeStation(gAuftrag.Station) & "S" & gAuftrag.Datenbereich - 20 & _
                                        "00" & Microsoft.VisualBasic.Right$("00" & Hex(Int1), 2)
                            Case Else
                                Daten = "#" & MakeStation(gAuftrag.Station) & "S" & gAuftrag.Datenbereich - 20 & _
                                        "00" & Microsoft.VisualBasic.Right$("0000" & Hex(Int1), 4)

                        End Select
                    End If

                    ' Works like the RAM write, except that offset 0 sends no "+"; for example,
                    ' 12.5 gives "#0112.500".
                    If gAuftrag.Datenbereich = 2 Then
                        Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                            Case 0, 1, 2, 3, 7
                                vWert = iCalrozoAuftrPuffer(30)
                            Case 4
                                NOP = Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(31)), 4) & Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(30)), 4)
                                vWert = Convert.ToInt32(NOP, 16)
                            Case 5
                                RetLong = Convert.ToInt32(Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(31)), 4) & Microsoft.VisualBasic.Right$("0000" & Hex(iCalrozoAuftrPuffer(30)), 4), 16)
                                IEEE_FestpInGleitp(RetLong, RetSingle)
                                vWert = RetSingle

                        End Select
                        If (vWert > 99) Then vWert = 99
                        If (vWert < -99) Then vWert = -99
                        If gAuftrag.Offset = 0 Then
                            Daten = "#" & MakeStation(gAuftrag.Station) & RemoveKomma(Format(vWert, "00.000"))

                        Else
                            If vWert < 0 Then
                                Daten = "#" & MakeStation(gAuftrag.Station) & "C" & RemoveKomma(Microsoft.VisualBasic.Right(Hex(gAuftrag.Offset - 1), 1) &
                                            Format(vWert, "00.000"))
                            Else
                                Daten = "#" & MakeStation(gAuftrag.Station) & "C" & Microsoft.VisualBasic.Right(Hex(gAuftrag.Offset - 1), 1) _
                                & "+" & RemoveKomma(Format(vWert, "00.000"))
                            End If
                        End If

                    End If
                    If DebugMode = True Then
                    End If

                    ' Areas with no write command, 10..19 among them, leave Daten empty, so the
                    ' job is reported as error 10000.
                    If Daten <> "" Then Sekunde = Auswertung(Daten) Else Sekunde = 0

                    If Sekunde = True Then
                        If DebugMode = True Then
                        End If
                        iDranetraInDat(13) = 0
                        iDranetraInDat(1) = 1

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iCalrozoAuftrPuffer)
                        Exit Sub

                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & Ergebnis, 10000 + Sekunde, iCalrozoAuftrPuffer)


                    End If
            End Select

            ' ModusEvent becomes True once a job with area 256 has run, and stays set.
            If ModusEvent = False Then
                If gAuftrag.Datenbereich = 256 Then ' Speicher im Rechner Mod Bus
                    ModusEvent = True
                End If
            End If
        Catch ex As Exception
            Ergebnis = ex.Message

            IsRunning = False
            ' Ergebnis must be empty again, or DRANETRA_Auftrag refuses every later job.
            Ergebnis = ""
            Sekunde = 9 ' Fehler Code 

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.Message, 10000 + Sekunde, iCalrozoAuftrPuffer)

            Exit Sub
        End Try
        IsRunning = False
        ' Clearing Ergebnis lets DRANETRA_Auftrag accept the next job.
        Ergebnis = ""

    End Sub

    ''' <summary>
    ''' Stores one value at word 30 + ioffset according to VarTyp; values with ioffset above the
    ''' count are ignored. Two-word types (4, 5, and 0 inside areas 10..19) write the high half to
    ''' the next word, and the ByRef ioffset moves on one extra so the caller's next value skips it.
    ''' </summary>
    Public Sub VDFZuordnen(ByVal vWert As Double, ByRef ioffset As Integer)
        If ioffset > gAuftrag.Anzahl Then
        Else
            Select Case gAuftrag.VarTyp ' 0-7 Int8, Int16 Int32 Float SZ
                Case 0 ' oder
                    If gAuftrag.Datenbereich > 9 And gAuftrag.Datenbereich < 20 Then 'Störplatz rein
                        RetSingle = vWert
                        IEEE_GleitpInFestp(RetSingle, RetLong)
                        NOP = Trim$(Hex$(RetLong))
                        If Len(NOP) < 8 Then NOP = Microsoft.VisualBasic.Right$("00000000" & NOP, 8)
                        iCalrozoAuftrPuffer(31 + ioffset) = Val("&h" + Microsoft.VisualBasic.Left$(NOP, 4))
                        iCalrozoAuftrPuffer(30 + ioffset) = Val("&h" + Microsoft.VisualBasic.Right$(NOP, 4))
                        ioffset = ioffset + 1
                    Else
                        iCalrozoAuftrPuffer(30 + ioffset) = vWert
                    End If
                Case 1, 2, 3, 7
                    iCalrozoAuftrPuffer(30 + ioffset) = vWert

                Case 4
                    ' CLng rounds first; the last eight hex digits are then split, high half into
                    ' word 31 + ioffset.
                    NOP = Microsoft.VisualBasic.Right$(Trim$(Hex$(CLng(vWert))), 8)
                    If Len(NOP) < 8 Then NOP = Microsoft.VisualBasic.Right$("00000000" & NOP, 8)
                    iCalrozoAuftrPuffer(31 + ioffset) = Val("&h" + Microsoft.VisualBasic.Left$(NOP, 4))
                    iCalrozoAuftrPuffer(30 + ioffset) = Val("&h" + Microsoft.VisualBasic.Right$(NOP, 4))
                    ioffset = ioffset + 1
                Case 5
                    RetSingle = vWert
                    IEEE_GleitpInFestp(RetSingle, RetLong)
                    NOP = Trim$(Hex$(RetLong))
                    If Len(NOP) < 8 Then NOP = Microsoft.VisualBasic.Right$("00000000" & NOP, 8)

                    iCalrozoAuftrPuffer(31 + ioffset) = Val("&h" + Microsoft.VisualBasic.Left$(NOP, 4))
                    iCalrozoAuftrPuffer(30 + ioffset) = Val("&h" + Microsoft.VisualBasic.Right$(NOP, 4))
                    ioffset = ioffset + 1
                Case 6
                    ' The number is converted to text and packed two characters per word, the
                    ' first in the high byte; ioffset grows with each word.
                    RetString = vWert
                    S = 0
                    For P = 1 To gAuftrag.Anzahl * 2
                        NOP1 = Mid(RetString, P, 1)
                        NOP2 = Mid(RetString, P + 1, 1)
                        Int1 = Asc(NOP1)
                        Int2 = Asc(NOP2)
                        iCalrozoAuftrPuffer(30 + S + ioffset) = Int1 * 256 + Int2
                        ioffset = ioffset + 1
                        S = S + 1
                        P = P + 1

                    Next
            End Select

        End If

    End Sub
    ''' <summary>
    ''' Byte1 becomes the high byte and Byte2 the low byte; for example, (&amp;H12, &amp;H34) gives
    ''' &amp;H1234, which is 4660.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Int16
        Dim ZWISCHENSPEICER(2) As Byte, retWert1 As Int16
        ZWISCHENSPEICER(0) = Byte2
        ZWISCHENSPEICER(1) = Byte1

        retWert1 = BitConverter.ToInt16(ZWISCHENSPEICER, 0)
        Return (retWert1)
    End Function

    ''' <summary>
    ''' BitConverter uses machine byte order, so on a little-endian system bWert1 gets the low byte;
    ''' for example, &amp;H1234 gives &amp;H34 and &amp;H12.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Int16, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim ZWISCHENSPEICER(2) As Byte
        ZWISCHENSPEICER = BitConverter.GetBytes(iWert)
        bWert1 = ZWISCHENSPEICER(0)
        bWert2 = ZWISCHENSPEICER(1)
    End Sub

    ''' <summary>
    ''' On a little-endian system w1 gets the low 16 bits and w2 the high; for example,
    ''' &amp;H00012345 gives w1 = &amp;H2345 and w2 = 1.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Int16, ByRef w2 As Int16)

        Try
            Dim bytes(3) As Byte
            bytes = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(bytes, 0)
            w2 = BitConverter.ToInt16(bytes, 2)
        Catch

        End Try
    End Sub



    ''' <summary>
    ''' Empties Buffer, then reads and discards whatever bytes the driver still holds if the port is
    ''' open. Errors are ignored.
    ''' </summary>
    Public Sub LeereBuffer()
        Try
            SyncLock BufferLock
                Buffer = ""
            End SyncLock
            If SerialPort.IsOpen <> True Then Exit Sub
            Dim b() As Byte
            ReDim b(SerialPort.InBufferCount - 1)
            b = SerialPort.Input


        Catch

        End Try
    End Sub

    ''' <summary>
    ''' One byte per character, taken from Asc.
    ''' </summary>
    Private Function String2Array(ByVal Instring As String) As Byte()
        Dim i As Integer
        Dim bArray(Instring.Length - 1) As Byte
        For i = 1 To Instring.Length
            bArray(i - 1) = Asc(Mid$(Instring, i, 1))
        Next
        Return bArray
    End Function

    ''' <summary>
    ''' Sends one byte per character. With the port closed it returns without sending, and
    ''' Auswertung then runs into its timeout.
    ''' </summary>
    Public Sub Seriell_Output(ByRef Instring As String)

        If SerialPort.IsOpen <> True Then Exit Sub
        Dim b(Len(Instring) - 1) As Byte

        Dim i As Integer
        For i = 1 To Len(Instring)
            b(i - 1) = Asc(Mid(Instring, i, 1))
        Next
        SerialPort.Output = b
    End Sub

    ''' <summary>
    ''' Converts a device number written with a period or comma under the current culture. CStr(1.5)
    ''' is checked once per instance to find the culture's separator. The first opposite separator
    ''' in the input is then swapped, so under a comma culture "+01.500" becomes "+01,500" and gives
    ''' 1.5. CDbl throws on text that is not a number.
    ''' </summary>
    Private Function MyCDbl(ByVal Instring As String) As Double
        Dim I As Integer

        Static DezimalTrenner As String = ""
        Static DezimalTrennerNew As String = ""
        Static DezimalTrennerAngewandt As Boolean
        If (DezimalTrennerAngewandt = False) Then
            ' Get die DezimalTrenner 
            DezimalTrennerAngewandt = True
            Dim tString As String = CStr(1.5)
            If (InStr(1, tString, ",") <> 0) Then
                DezimalTrenner = "."
                DezimalTrennerNew = ","
            End If
            If (InStr(1, tString, ".") <> 0) Then
                DezimalTrenner = ","
                DezimalTrennerNew = "."
            End If
        End If


        For I = 1 To Instring.Length
            If (Mid(Instring, I, 1) = DezimalTrenner) Then
                Mid(Instring, I, 1) = DezimalTrennerNew
                Exit For
            End If
        Next
        MyCDbl = CDbl(Instring)
    End Function

    Public Sub New()
        MyBase.New()
        ' Links the timer's Tick event to Timer1_Event.
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub
End Class
