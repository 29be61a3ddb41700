Imports Schnittstellen
Imports System.Threading
Imports System.Net.Sockets
Imports System.Windows.Forms


Public Class DRANETRA_Type

    Implements iDRANETRA_Type

    Private m_DRANETRA_Status As iDRANETRA_Status


    Public Property HostCallBack() As iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' One job as the host sends it; Station indexes SK, so it must lie between 0 and 256.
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
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Auftragstyp As Short
    End Structure

    ''' <summary>
    ''' Status runs 0 with no client, 1 with a client that is not connected, 2 to 4 connected; only
    ''' 4 sends.
    ''' </summary>
    Structure Socket_struct
        Public SK As TcpClient     'Liste der Sockets
        Public Status As Short     'Status des Sockets
        Public Adresse As String   'Adresse des Sockets 
    End Structure

    Private SK(256) As Socket_struct

    ''' <summary>
    ''' Indexes 0 to 29 hold the job header sent back to the host, and data words start at index 30.
    ''' </summary>
    Private MyArray(300) As Short

    Private m_AuftragNR As Short
    Private Const Version As String = "V1.5 S5 ISO NETLINK++ FetchWrite"
    Private m_KanalNR As Short
    Private S5_ISO_Mode As Boolean
    Private Anzahlerwarte As Integer
    Private Fehlertoleranz As Integer
    Private Timer1 As New System.Windows.Forms.Timer
    Private z1 As Integer
    Private Ergebnis As String
    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Short
    Private GlbAnzahl As Short
    Private DebugMode As Boolean

    Private IsRunning As Boolean

    Private BinNochDran As Boolean

    Public Sub New()
        AddHandler Timer1.Tick, AddressOf Timer1_Event
    End Sub

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR
            ' Bit 0 of iVKKInit(19) turns on debug messages; a job can change this again through
            ' iVKKDat(29).
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False
            If DebugMode Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
            End If
            Fehlertoleranz = iVKKInit(4)
            ' 1 in iVKKInit(7) selects plain fetch/write; any other value selects ISO-on-TCP
            ' framing.
            If iVKKInit(7) = 1 Then
                S5_ISO_Mode = False
            Else
                S5_ISO_Mode = True
            End If
            Dim i As Integer
            ' Stations that already have a socket are closed and sent back to state 0, so their
            ' next job connects again with a new client.
            For i = 0 To 256
                If SK(i).Status <> 0 Then
                    SK(i).SK.Close()
                    SK(i).Status = 0
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Try
            Dim i As Short
            If BinNochDran Then
                Exit Sub
            End If
            BinNochDran = True
            ' A new job is taken only while no timer-driven transfer is pending and Ergebnis is
            ' empty; otherwise the call is dropped without a reply.
            If Not (Timer1.Enabled) And Ergebnis = "" Then
                m_AuftragNR = AuftragNR

                gAuftrag.Station = iVKKDat(22)
                gAuftrag.GR = iVKKDat(13)
                gAuftrag.PV = iVKKDat(14)
                gAuftrag.VarTyp = iVKKDat(15)
                gAuftrag.Datenbereich = iVKKDat(23)
                gAuftrag.Offset = iVKKDat(24)
                gAuftrag.Anzahl = iVKKDat(25)

                gAuftrag.ServerName = Trim(sServerName)
                gAuftrag.TopicName = sTopicName
                gAuftrag.GlobalName = sGlobalName
                If iVKKDat(29) Then
                    DebugMode = True
                Else
                    DebugMode = False
                End If
                gAuftrag.Auftragstyp = iVKKDat(1)
                Select Case gAuftrag.Auftragstyp
                    ' A read copies only the 30 header words; a write also copies the data words
                    ' from index 30 onward.
                    Case 2
                        Dim J As Short
                        For J = 0 To 29
                            MyArray(J) = iVKKDat(J)
                        Next
                    Case 3
                        For i = 0 To UBound(iVKKDat)
                            MyArray(i) = iVKKDat(i)
                        Next
                End Select
                GoForGold()
            End If
            BinNochDran = False
        Catch ex As Exception
        End Try
    End Sub
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            Dim i As Short
            For i = 0 To 256
                If SK(i).Status <> 0 Then
                    SK(i).SK.Close()
                    SK(i).Status = 0
                End If
            Next
            DebugMode = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Timer1_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        GoForGold()
    End Sub

    ''' <summary>
    ''' Runs one whole transfer for gAuftrag: connect if needed, send one telegram, wait for the
    ''' reply, then report through DRANETRA_AuftragFertig or DRANETRA_Fehler.
    ''' </summary>
    Public Sub GoForGold()
        Static Durchlauf As Integer
        Dim b As Short
        Durchlauf += 1
        If Durchlauf > 10000 Then
            Durchlauf = 0
        End If
        Timer1.Enabled = False
        Dim RetCode1 As Short
        Dim RetCode2 As String
        Dim MaxSec As Integer
        ' Timeout in counted second changes: with Fehlertoleranz 3, MaxSec is 5 and the loop ends
        ' once LoopCount passes 5, i.e. after roughly 5 to 6 seconds.
        MaxSec = 3
        If Fehlertoleranz > 1 Then
            MaxSec = MaxSec + (Fehlertoleranz - 1)
        End If
        ' The wait loop below calls Application.DoEvents, so host calls and timer ticks can get
        ' back in here; IsRunning makes such a nested call return at once.
        If IsRunning Then
            Exit Sub
        Else
            IsRunning = True
        End If

        Dim Puffer As Byte()
        Dim Sec As Integer
        Dim LoopCount As Integer
        Sec = Second(Now)
        LoopCount = 0
        Puffer = New Byte(10240) {}

        Dim iii As Short

        Try
            Dim First As Short
            Dim Adresse As String
            Dim Result As Boolean
            Dim i As Integer
            Dim S As NetworkStream
            Dim address As Integer

            Dim InLen As Integer
            Dim EmpfLaenge As Short

            If SK(gAuftrag.Station).Status = 0 Then
                SK(gAuftrag.Station).SK = New TcpClient()
                SK(gAuftrag.Station).Status = 1
                SK(gAuftrag.Station).SK.NoDelay = True
            End If
            If SK(gAuftrag.Station).Status = 1 Then
                If gAuftrag.Station = 0 Then
                    Adresse = gAuftrag.ServerName
                Else
                    ' For stations above 0 the station number is added to the last part of the
                    ' dotted ServerName, so a.b.c.10 with station 3 gives a.b.c.13.
                    First = InStr(1, gAuftrag.ServerName, ".")
                    If First > 0 Then
                        First = InStr(First + 1, gAuftrag.ServerName, ".")
                        If First > 0 Then
                            First = InStr(First + 1, gAuftrag.ServerName, ".")
                            If First > 0 Then
                                Dim L As String
                                Dim R As String
                                Dim hi As Short
                                L = Microsoft.VisualBasic.Left(gAuftrag.ServerName, First)
                                R = Microsoft.VisualBasic.Right(gAuftrag.ServerName, Microsoft.VisualBasic.Len(gAuftrag.ServerName) - First)
                                hi = CInt(R)
                                Adresse = L & CStr(hi + gAuftrag.Station)
                            End If
                        End If
                    End If
                End If
                ' Plain fetch/write takes the port from TopicName, before any "/"; ISO-on-TCP
                ' always uses port 102.
                If Not (S5_ISO_Mode) Then
                    Dim First1 As Integer
                    First1 = InStr(1, gAuftrag.TopicName, "/")
                    If First1 > 0 Then
                        address = CInt(Microsoft.VisualBasic.Left(gAuftrag.TopicName, First1 - 1))
                    Else
                        address = CInt(gAuftrag.TopicName)
                    End If
                Else
                    address = 102
                End If
                ' The address is stored only on the first connect of a station; later changes to
                ' ServerName do not reach an existing entry.
                If SK(gAuftrag.Station).Adresse = "" Then
                    SK(gAuftrag.Station).Adresse = Adresse
                End If
                Try
                    SK(gAuftrag.Station).SK.Connect(System.Net.IPAddress.Parse(SK(gAuftrag.Station).Adresse), address)
                    SK(gAuftrag.Station).Status = 2
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & SK(gAuftrag.Station).Adresse, 0, MyArray)
                    End If
                Catch ex As Exception
                    SK(gAuftrag.Station).Status = 1
                    IsRunning = False
                    Ergebnis = ""
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ("Cannot connect to " & Adresse & " Port " & address.ToString & " >" & ex.Message), 10008, MyArray)

                    Exit Sub
                End Try
            End If
            ' States 2 and 3 pass straight on to 4, which is the only state that sends.
            If SK(gAuftrag.Station).Status = 2 Then
                SK(gAuftrag.Station).Status = 3
            End If
            If SK(gAuftrag.Station).Status = 3 Then
                SK(gAuftrag.Station).Status = 4
            End If
            If SK(gAuftrag.Station).Status = 4 Then
                S = SK(gAuftrag.Station).SK.GetStream
                iii = 20
                Dim maxlen As Integer
                maxlen = 230 * 1
                ' The limit is 230 bytes, i.e. at most 115 words per job.
                If (gAuftrag.Anzahl * 2) > maxlen Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "block is >230 bytes , change VDF !!", 0, MyArray)
                    IsRunning = False
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, RetCode2, 10000 + iii, MyArray)
                    Exit Sub
                End If
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        ' For a read, GlbAnzahl is the reply size the host expects: 25 header
                        ' bytes plus two bytes per word, e.g. Anzahl 10 gives 45.
                        RetCode1 = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Puffer)
                        GlbAnzahl = ((gAuftrag.Anzahl * 2) + 25)
                    Case 3
                        RetCode1 = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Puffer)
                        Dim i9 As Integer
                        i9 = 0
                        ' In ISO mode the 7 framing bytes shift the data, so the first write word
                        ' lands at 23.
                        If S5_ISO_Mode Then
                            i9 = 7
                        End If
                        For i = 1 To gAuftrag.Anzahl
                            ' Each word goes high byte first: MyArray(30) fills bytes 16 and 17,
                            ' MyArray(31) bytes 18 and 19.
                            I2B(MyArray(29 + i), Puffer((i9 + 17) + ((i - 1) * 2)), Puffer((i9 + 16) + ((i - 1) * 2)))
                        Next
                        ' The send length is the 16 header bytes, plus 7 in ISO mode, plus two per
                        ' written word.
                        RetCode1 = RetCode1 + (2 * gAuftrag.Anzahl)
                        If S5_ISO_Mode Then
                            Puffer(2) = GetHighByte(RetCode1)
                            Puffer(3) = GetLowByte(RetCode1)
                        End If
                        GlbAnzahl = 22
                End Select
                Dim RetCode4 As String
                If DebugMode Then
                    RetCode4 = "-> "
                    For b = 1 To RetCode1
                        RetCode4 = RetCode4 & Hex(Puffer(b - 1)) & ";"
                    Next
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, RetCode4, -2, MyArray)
                End If

                S.Write(Puffer, 0, RetCode1)

                RetCode2 = String.Empty
                iii = 1
                InLen = 0
                Sec = Now.Second
                LoopCount = 0
                ' Ends on timeout or once EmpfLaenge reaches Anzahlerwarte; the length is tested
                ' before the read, so a full reply ends the loop one pass later.
                While Result = False
                    If Sec <> Now.Second Then
                        Sec = Now.Second
                        LoopCount = LoopCount + 1
                        If LoopCount > MaxSec Then
                            Result = True
                        End If
                    Else
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(1)
                    End If

                    If EmpfLaenge >= Anzahlerwarte Then
                        Result = True
                    End If
                    If S.DataAvailable Then
                        InLen = S.Read(Puffer, EmpfLaenge, Puffer.Length - EmpfLaenge)
                        EmpfLaenge = EmpfLaenge + InLen
                    End If
                End While
                iii = 2
                S = Nothing
                If EmpfLaenge > 0 Then
                    If EmpfLaenge >= 10 AndAlso (Not S5_ISO_Mode OrElse EmpfLaenge >= 17) Then
                        Dim iTen As Integer
                        Dim iBit As Short
                        iTen = 0
                        If S5_ISO_Mode Then
                            iTen = 7
                        End If
                        ' Byte 9 of the reply is the result code; 255 means success, and a header
                        ' that does not match the expected reply forces it to 0.
                        iBit = Puffer(9 + iTen)

                        If EmpfLaenge >= 6 + iTen Then
                            If Not (Puffer(0 + iTen) = Asc("S")) Then
                                iBit = 0
                            End If
                            If Not (Puffer(1 + iTen) = Asc("5")) Then
                                iBit = 0
                            End If
                            If Not (Puffer(2 + iTen) = 16) Then
                                iBit = 0
                            End If
                            If Not (Puffer(3 + iTen) = 1) Then
                                iBit = 0
                            End If
                            If Not (Puffer(4 + iTen) = 3) Then
                                iBit = 0
                            End If
                            ' A read reply must carry 6 and a write reply 4 at this position.
                            If gAuftrag.Auftragstyp = 2 Then
                                If Not (Puffer(5 + iTen) = 6) Then
                                    iBit = 0
                                End If
                            Else
                                If Not (Puffer(5 + iTen) = 4) Then
                                    iBit = 0
                                End If
                            End If
                            ' Any code other than 255 goes to the host as error 10000 plus that
                            ' code.
                            If iBit <> 255 Then
                                IsRunning = False
                                Ergebnis = ""
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ("SPS-ERROR " & " "), 10000 + iBit, MyArray)
                                Exit Sub
                            End If
                        End If
                        iii = 3
                        If DebugMode Then
                            RetCode2 = "<- "
                            For b = 0 To EmpfLaenge - 1
                                RetCode2 = RetCode2 & Hex(Puffer(b)) & ";"
                            Next
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, RetCode2, -2, MyArray)
                        End If
                        If gAuftrag.Auftragstyp = 2 Then
                            MyArray(25) = gAuftrag.Anzahl

                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            IsRunning = False
                            Ergebnis = ""
                            Dim offs As Integer
                            Dim k0 As Short
                            k0 = 0
                            If S5_ISO_Mode Then
                                offs = 23
                            Else
                                offs = 16
                            End If
                            ' A read reply with no bytes after the header means the PLC rejected
                            ' the DB, offset or length.
                            If (offs = EmpfLaenge) Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ("SPS-ERROR - DB/Offset/Length wrong"), 10000, MyArray)
                                Exit Sub
                            End If
                            ' Words come big-endian from offs onward and fill MyArray from index
                            ' 30, stopping at Anzahl words or at the end of MyArray.
                            For b = offs To EmpfLaenge - 1 Step 2
                                If k0 >= gAuftrag.Anzahl OrElse 30 + k0 > UBound(MyArray) Then
                                    Exit For
                                End If
                                MyArray(30 + k0) = B2I(Puffer(b), Puffer(b + 1))
                                k0 = k0 + 1
                            Next

                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Auftrag fertig", 0, MyArray)
                            End If
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        Else
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            MyArray(25) = gAuftrag.Anzahl

                            IsRunning = False
                            Ergebnis = ""
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        End If
                    End If
                    If gAuftrag.Auftragstyp = 2 Then
                        IsRunning = False
                        Ergebnis = ""
                        iii = 5
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, RetCode2, 10000 + iii, MyArray)
                        Exit Sub
                    Else
                        If gAuftrag.Auftragstyp = 3 Then
                            IsRunning = False
                            Ergebnis = ""
                            iii = 5
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, RetCode2, 10000 + iii, MyArray)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Ergebnis = ex.Message
            IsRunning = False
            Ergebnis = ""
            iii = 9
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, z1.ToString & " " & ex.ToString, 10000 + iii, MyArray)
            Try
                If SK(gAuftrag.Station).Status <> 0 Then
                    SK(gAuftrag.Station).SK.Close()
                    SK(gAuftrag.Station).Status = 0
                End If
            Catch
            End Try
            Exit Sub
        End Try

        ' Reached only when no reply branch reported; the client is closed and state 0 makes the
        ' next job connect again with a new one.
        IsRunning = False
        Ergebnis = ""
        SK(gAuftrag.Station).SK.Close()
        SK(gAuftrag.Station).Status = 0
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no reply from " & SK(gAuftrag.Station).Adresse, 10000 + iii, MyArray)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Byte1 is the high byte: 0x12, 0x34 gives 4660.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim B12(2) As Byte
        B12(0) = Byte2
        B12(1) = Byte1
        B2I = BitConverter.ToInt16(B12, 0)
    End Function

    ''' <summary>
    ''' BitConverter gives the low byte first on a little-endian machine, so bWert1 gets the low
    ''' byte and bWert2 the high byte.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim Byte12(2) As Byte
        Byte12 = BitConverter.GetBytes(iWert)
        bWert1 = Byte12(0)
        bWert2 = Byte12(1)
    End Sub

    Public Function Leseauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Short, ByVal anzahl As Short, ByRef Daten() As Byte) As Short
        Dim i As Integer
        Dim FD As Byte
        ' 30000, 30001 and 30002 select other areas with DB number 0, and their length field
        ' carries bytes; any other value is a data block number, sent in one byte, and its length
        ' field carries words.
        Select Case DBNR
            Case 30000 'db
                FD = 2
                DBNR = 0
                anzahl = anzahl * 2
                ' Expected reply size: 16 header bytes plus two per word, e.g. 10 words give 36,
                ' or 43 with ISO framing.
                Anzahlerwarte = 16 + anzahl
            Case 30001 'dr
                FD = 3
                DBNR = 0
                anzahl = anzahl * 2
                Anzahlerwarte = 16 + anzahl
            Case 30002 'dl
                FD = 4
                DBNR = 0
                anzahl = anzahl * 2
                Anzahlerwarte = 16 + anzahl
            Case Else
                FD = 1
                Anzahlerwarte = 16 + anzahl * 2
        End Select

        ' ISO-on-TCP framing: 3, 0 then a length of 23, which is the 7 framing bytes plus the 16
        ' telegram bytes.
        If S5_ISO_Mode Then
            Daten(0) = 3
            Daten(1) = 0
            Daten(2) = 0
            Daten(3) = 23  ' len
            Daten(4) = 2
            Daten(5) = 240
            Daten(6) = 128
            i = 7
            Anzahlerwarte = Anzahlerwarte + 7
        Else
            i = 0
        End If
        Daten(i + 0) = Asc("S")
        Daten(i + 1) = Asc("5")
        Daten(i + 2) = 16
        Daten(i + 3) = 1
        Daten(i + 4) = 3
        Daten(i + 5) = 5
        Daten(i + 6) = 3
        Daten(i + 7) = 8
        Daten(i + 8) = FD
        ' Assigning a Short to a Byte throws OverflowException, so DBNR must lie between 0 and
        ' 255.
        Daten(i + 9) = DBNR
        Daten(i + 10) = GetHighByte(Offset) ' Offset
        Daten(i + 11) = GetLowByte(Offset) ' Offset
        Daten(i + 12) = GetHighByte(anzahl) ' L
        Daten(i + 13) = GetLowByte(anzahl) ' L
        Daten(i + 14) = 255
        Daten(i + 15) = 2
        ' Returns the number of bytes to send: 16, or 23 with ISO framing.
        Leseauftrag = i + 16
    End Function

    Public Function GetHighByte(ByVal t As Short) As Byte
        Dim d7 As String
        d7 = "0000"
        ' Hex of a Short gives at most four digits, negatives in two's complement (-1 gives FFFF),
        ' so the padded text always splits into two bytes; 300 gives 012C, high byte 1, low byte
        ' 44.
        d7 = Microsoft.VisualBasic.Right(d7 & Hex(t), 4)
        GetHighByte = CByte("&H" & Mid(d7, 1, 2))
    End Function

    Public Function GetLowByte(ByVal t As Short) As Byte
        Dim d7 As String
        d7 = "0000"
        d7 = Microsoft.VisualBasic.Right(d7 & Hex(t), 4)
        GetLowByte = CByte("&H" & Mid(d7, 3, 2))
    End Function
    Public Function schreibauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Short, ByVal anzahl As Short, ByVal Daten() As Byte) As Short
        Dim i As Integer
        Dim FD As Byte

        Select Case DBNR
            Case 30000
                FD = 2
                DBNR = 0
                anzahl = anzahl * 2
                ' A write reply carries only the 16-byte header, or 23 with ISO framing.
                Anzahlerwarte = 16
            Case 30001
                FD = 3
                DBNR = 0
                anzahl = anzahl * 2
                Anzahlerwarte = 16
            Case 30002
                FD = 4
                DBNR = 0
                anzahl = anzahl * 2
                Anzahlerwarte = 16
            Case Else
                FD = 1
                Anzahlerwarte = 16
        End Select

        If S5_ISO_Mode Then
            Daten(0) = 3
            Daten(1) = 0
            Daten(2) = 0
            Daten(3) = 23  ' len
            Daten(4) = 2
            Daten(5) = 240
            Daten(6) = 128
            i = 7
            Anzahlerwarte = Anzahlerwarte + 7
        Else
            i = 0
        End If
        Daten(i + 0) = Asc("S")
        Daten(i + 1) = Asc("5")
        Daten(i + 2) = 16
        Daten(i + 3) = 1
        Daten(i + 4) = 3
        Daten(i + 5) = 3
        Daten(i + 6) = 3
        Daten(i + 7) = 8
        Daten(i + 8) = FD
        Daten(i + 9) = DBNR
        Daten(i + 10) = GetHighByte(Offset) ' Offset
        Daten(i + 11) = GetLowByte(Offset) ' Offset
        Daten(i + 12) = GetHighByte(anzahl) ' L
        Daten(i + 13) = GetLowByte(anzahl) ' L
        Daten(i + 14) = 255
        Daten(i + 15) = 2
        schreibauftrag = i + 16

    End Function

    Public Sub ShowHexString(ByVal Meldung As String, ByRef Datas() As Byte, ByVal iStart As Short, ByVal iStop As Short)
        Dim sOut As String
        Dim i As Int32
        For i = iStart To iStop
            sOut = sOut & Hex(Datas(i)) & ";"
        Next
        MsgBox(sOut, MsgBoxStyle.Critical, Meldung)
    End Sub
    Public Sub Sleep(ByVal ms As Integer)
        Thread.Sleep(ms)
    End Sub
    Public Sub Doevents()
        Application.DoEvents()
    End Sub
End Class
