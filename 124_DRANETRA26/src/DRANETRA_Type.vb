' Drives a programmable controller over TCP. Each host job becomes one A-1E or 3E binary word read
' or write request. The request goes out over a TcpClient kept open per station, and the reply is
' decoded into the shared MyArray that goes back to the host. DRANETRA_INIT must run first to set
' the channel, retry tolerance and frame type. DRANETRA_Auftrag then copies a job into gAuftrag
' and calls GoforGold, which connects, builds the request with Leseauftrag or schreibauftrag,
' polls for the reply and reports through DRANETRA_Fehler or DRANETRA_AuftragFertig.
' DRANETRA_Beenden closes the open sockets at shutdown.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Driver for one channel. It builds A-1E or 3E word requests, sends them over one TcpClient per
''' station and reports results to the host through m_DRANETRA_Status. Only one job runs at a time.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    ''' <summary>
    ''' Host callback; it must be set through HostCallBack before any job, and before DRANETRA_INIT
    ''' when the debug bit is on, since every result and message goes through it.
    ''' </summary>
    Dim m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Shared in/out buffer. DRANETRA_Auftrag copies the job record into it and write jobs take
    ''' their words from index 30 on. Read results are stored from index 30 up to 300, and 13, 14
    ''' and 25 are overwritten with GR, PV and Anzahl before the host gets it back.
    ''' </summary>
    Dim MyArray(300) As Short
    Dim m_AuftragNR As Short
    Dim m_KanalNR As Short
    ''' <summary>
    ''' 0 selects the A-1E frame; DRANETRA_INIT sets it to 2 when bit 1 of iVKKInit(7) is set, and
    ''' every nonzero value selects the 3E frame.
    ''' </summary>
    Public MTCPTyp As Integer
    ''' <summary>
    ''' One client per station number 0..255, reused between jobs while it stays connected.
    ''' </summary>
    Dim SK(255) As System.Net.Sockets.TcpClient
    ''' <summary>
    ''' Connection state per station: 0 no client, 1 client created but not connected, 2 connected;
    ''' GoforGold drops it back to 0 after an exception so a fresh client is made.
    ''' </summary>
    Dim SK_Status(255) As Short
    ''' <summary>
    ''' Retry budget, iVKKInit(4) + 1; it bounds connect retries, read retries and the reply timeout
    ''' in seconds, and writes get three more retries on top.
    ''' </summary>
    Dim Fehlertoleranz As Short
    Dim Timer1 As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Connect retry counter carried from one job to the next until a connect succeeds or gives up.
    ''' </summary>
    Dim z1 As Integer
    ''' <summary>
    ''' Cleared at every end of GoforGold; DRANETRA_Auftrag starts a job only while it is empty and
    ''' Timer1 is off.
    ''' </summary>
    Dim Ergebnis As String

    ''' <summary>
    ''' Tick count when the job was accepted; the debug "ok" messages report Zeit3 - Zeit0 in
    ''' seconds, e.g. 250 ticks print as 0.25.
    ''' </summary>
    Dim Zeit0 As Long
    Dim Zeit1 As Long
    Dim Zeit2 As Long
    Dim Zeit3 As Long


    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String
    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    ''' <summary>
    ''' Set while GoforGold owns the exchange, so a nested call returns at once.
    ''' </summary>
    Dim IsRunning As Boolean
    ''' <summary>
    ''' Guards DRANETRA_Auftrag against re-entry while it is copying and running a job; a call made
    ''' meanwhile is dropped without any callback.
    ''' </summary>
    Dim BinNochDran As Boolean

    Public FehlerStation(256) As FehlerStationType
    Public Verbindung(255) As VerbindungType

    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = Me.m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            Me.m_DRANETRA_Status = Value
        End Set
    End Property

    Private Const Version As String = "V1.3.1 MITSU/TCPIP"
    ''' <summary>
    ''' Reports the frame chosen by MTCPTyp, so it is only meaningful after DRANETRA_INIT.
    ''' </summary>
    ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            If MTCPTyp = 0 Then
                DRANETRA_Version = "V1.3.1 MITSU/TCPIP A-1E Frame"
            Else
                DRANETRA_Version = "V1.3.1 MITSU/TCPIP Q-3E Frame"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Bit 0 of iVKKInit(19) turns debug messages on (nothing here turns them off), iVKKInit(4)
    ''' gives the retry tolerance, bit 1 of iVKKInit(7) picks the frame, and iVKKInit(9) is cleared
    ''' as the result.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT

        m_KanalNR = KanalNR
        If (iVKKInit(19) And 1) Then
            DebugMode = True
        End If
        iVKKInit(9) = 0 ' Ergebnis = 0
        IsRunning = False

        BinNochDran = False
        If DebugMode Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
        End If

        ' Example: iVKKInit(4) = 2 gives Fehlertoleranz 3, so up to three quiet connect retries
        ' and four sends of a read.
        Fehlertoleranz = iVKKInit(4) + 1
        ' And 2 keeps only bit 1, so the result is 0 or 2, e.g. iVKKInit(7) = 3 gives 2 and the 3E
        ' frame.
        MTCPTyp = (iVKKInit(7) And 2)

    End Sub

    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag

        ' A call that arrives while a job is being handled, or while Ergebnis or Timer1 show work
        ' pending, returns without any callback, so the host sees neither AuftragFertig nor an
        ' error for it.
        If BinNochDran = True Then
            Exit Sub
        End If
        BinNochDran = True
        If Timer1.Enabled = False And Ergebnis = "" Then


            m_AuftragNR = AuftragNR
            ' Job layout in iVKKDat: 1 job type (2 read, 3 write), 13 and 14 GR/PV echoed back, 15
            ' VarTyp, 22 station, 23 data area, 24 start offset, 25 word count.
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
            gAuftrag.Auftragstyp = iVKKDat(1)

            Select Case gAuftrag.Auftragstyp
                ' A read passes on only the header entries 0..29; result words are filled in later
                ' from index 30.
                Case 2
                    Dim iCount As Short
                    For iCount = 0 To 29
                        MyArray(iCount) = iVKKDat(iCount)
                    Next iCount

                ' A write copies the whole record because the words to send sit from index 30 on;
                ' iVKKDat must not have more entries than MyArray's 301.
                Case 3
                    Dim iCount As Short
                    For iCount = 0 To UBound(iVKKDat)
                        MyArray(iCount) = iVKKDat(iCount)
                    Next iCount
            End Select

            ' The per-job debug bit overrides the setting made by DRANETRA_INIT.
            If (iVKKDat(29) And &H1) Then
                DebugMode = True
            Else
                DebugMode = False
            End If

            Zeit0 = Environment.TickCount
            ' GoforGold runs synchronously, so this call blocks until a reply, a timeout or the
            ' end of the retries.
            GoforGold()
        End If
        BinNochDran = False
    End Sub

    ''' <summary>
    ''' Closes every client created for stations 1 to 255; errors while closing are ignored.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Dim iCount As Short
        Try
            For iCount = 1 To 255
                If SK_Status(iCount) Then
                    Try
                        SK(iCount).Close()
                    Catch ex As Exception

                    End Try
                End If
            Next iCount
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs one job end to end on the calling thread. It creates or reuses the station's TcpClient
    ''' and connects when needed, then builds the request in iTotal4, sends it and polls the stream
    ''' for the reply. The reply is decoded into MyArray, and the job ends with an AuftragFertig or
    ''' Fehler callback, except after a connect failure that still has retries left.
    ''' </summary>
    Public Sub GoforGold()
        ' This local z1 hides the field z1, so the repeat counts start at zero on every call. The
        ' connect count uses the field (Me.z1) and is carried until a connect succeeds or gives up.
        Dim z1 As Integer
        Static loopCounter As Short
        Static z2 As Integer

        If DebugMode Then Zeit1 = Environment.TickCount


        z2 = z2 + 1
        Timer1.Enabled = False

        ' This check sits before the Try, so an early return leaves IsRunning to the call that set
        ' it; every exit after the Try runs the Finally that clears it.
        If IsRunning Then Exit Sub
        IsRunning = True

        Dim iTotal4 As Byte()
        ' One 10241-byte buffer holds the outgoing request and then the reply, which is read over
        ' it from index 0.
        ReDim iTotal4(10240)

        Dim iTotal As Short
        Dim i As Short
        Dim j As Integer

        Dim a As Integer
        Dim bTimeOUT As Boolean
        Dim iCNT As Integer
        Dim Endzeit As Integer
        Dim Endzahl As Short
        Dim iSPSResult As Short
        Dim irc As Integer
        Dim q As Short

        ' q records how far the job got; it becomes 9000 + q after an exception (e.g. 9011 if the
        ' send fails) and 10000 + q for controller errors.
        q = 1

        Try


            ' Station must lie in 0..255 since it indexes SK and SK_Status.
            If SK_Status(gAuftrag.Station) = 0 Then
                SK(gAuftrag.Station) = New System.Net.Sockets.TcpClient
                SK_Status(gAuftrag.Station) = 1
                SK(gAuftrag.Station).NoDelay = True
            End If
            q = 2
            If SK_Status(gAuftrag.Station) = 1 Then
                q = 3

                Dim z As Short
                Dim temp_1 As String
                Dim temp_2 As String
                Dim temp_4 As Short


                Dim Chasis As String


                'work out chassis if station>0
                If gAuftrag.Station = 0 Then
                    ' Station 0 uses ServerName unchanged as the address.
                    Chasis = gAuftrag.ServerName
                Else

                    ' For stations above 0, the part after the third dot is read as a number and
                    ' the station number added, e.g. a last part of 10 with station 3 becomes 13.
                    ' The name must hold three dots and the sum must stay a valid address byte for
                    ' IPAddress.Parse.
                    z = InStr(1, gAuftrag.ServerName, ".")
                    If z > 0 Then
                        z = InStr(z + 1, gAuftrag.ServerName, ".")
                        If z > 0 Then
                            z = InStr(z + 1, gAuftrag.ServerName, ".")
                            If z > 0 Then
                                temp_1 = Left(gAuftrag.ServerName, z)
                                temp_2 = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - z)
                                temp_4 = CShort(temp_2)
                                Chasis = temp_1 & CStr(temp_4 + gAuftrag.Station)
                            End If
                        End If
                    End If
                End If
                q = 4
                Dim TCPIP_Port As Integer
                ' Port 1280 is used when TopicName is empty or not a nonzero number (Val of "abc"
                ' is 0); otherwise TopicName must convert with CInt, e.g. "5000".
                If Trim(gAuftrag.TopicName) = "" Or Val(Trim(gAuftrag.TopicName)) = 0 Then
                    TCPIP_Port = 1280
                Else
                    TCPIP_Port = CInt(gAuftrag.TopicName)
                End If
                q = 5

                Try
                    SK(gAuftrag.Station).LingerState.LingerTime = 1
                    ' Connect blocks until the controller accepts or refuses; success sets state 2
                    ' and resets the carried retry count.
                    SK(gAuftrag.Station).Connect(System.Net.IPAddress.Parse(Chasis), TCPIP_Port)
                    SK_Status(gAuftrag.Station) = 2
                    Me.z1 = 0
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & Chasis, 0, MyArray)
                Catch ex As Exception
                    ' Failure returns to state 1 so the same client is tried again on a later job.
                    Sleep(100)
                    SK_Status(gAuftrag.Station) = 1
                    ' Example: Fehlertoleranz 3 lets three failed attempts end quietly; the fourth
                    ' failure reports 10008 and resets the count so the next job starts over.
                    If Me.z1 < Fehlertoleranz Then
                        Me.z1 = Me.z1 + 1
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Wiederh." & Me.z1.ToString, 0, MyArray)
                        Sleep(100)
                        ' SK_Status is 1 here, so the While loop below exits at once, and the next
                        ' DRANETRA_Auftrag call tries to connect again.
                        GoTo Weiter
                    Else
                        IsRunning = False
                        Ergebnis = ""
                        Me.z1 = 0
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & Chasis, 10008, MyArray)
                        Exit Sub
                    End If
                End Try
            End If

            q = 6
Weiter:


            Dim target As System.Net.Sockets.NetworkStream
' Each pass sends the request once; the loop repeats only when no reply byte arrived and retries
' remain.
While True
            ' A station still in state 1, after a quiet connect failure, leaves the loop without
            ' sending.
            If SK_Status(gAuftrag.Station) = 2 Then
                Try
                    target = SK(gAuftrag.Station).GetStream()
                Catch ex As System.Threading.ThreadAbortException

                Catch ex As Exception

                End Try

                Endzahl = gAuftrag.Anzahl * 16


                Select Case gAuftrag.Auftragstyp
                    Case 2
                        q = 7

                        iTotal = Leseauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, iTotal4)
                        GlbAnzahl = 11 + gAuftrag.Anzahl * 2
                        ' Expected reply length for a read is a header plus two bytes per word: 2
                        ' for A-1E and 11 for 3E, e.g. 10 words give 22 or 31 bytes.
                        If MTCPTyp = 0 Then 'A-1E 
                            GlbAnzahl = 2 + gAuftrag.Anzahl * 2

                        Else
                            GlbAnzahl = 11 + gAuftrag.Anzahl * 2
                        End If

                    Case 3
                        q = 8

                        ' Writes to data areas 3 and 4 are refused: nothing is sent and the job
                        ' finishes with GR, PV and Anzahl echoed.
                        If gAuftrag.Datenbereich = 3 Or gAuftrag.Datenbereich = 4 Then
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            MyArray(25) = gAuftrag.Anzahl
                            IsRunning = False
                            Ergebnis = ""
                            If DebugMode Then
                                Zeit3 = Environment.TickCount

                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Write Not Allowed!", 0, MyArray)
                            End If
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        End If

                        ' schreibauftrag returns the header length (12 or 21). The words from
                        ' MyArray(30) onward are appended low byte first, e.g. 3 words after a
                        ' 21-byte 3E header give 27 bytes to send.
                        iTotal = schreibauftrag(gAuftrag.Station, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, iTotal4)
                        q = 9
                        For i = 1 To gAuftrag.Anzahl
                            I2B(MyArray(29 + i), iTotal4(iTotal + (i - 1) * 2), iTotal4(iTotal + 1 + (i - 1) * 2))
                        Next i
                        iTotal = iTotal + gAuftrag.Anzahl * 2
                        ' A write reply is expected to be the header only.
                        If MTCPTyp = 0 Then
                            GlbAnzahl = 2
                        Else
                            GlbAnzahl = 11
                        End If

                End Select
                q = 10

                ' Debug trace of the request bytes in hex, reported with code -2.
                If DebugMode Then
                    Dim ausgabe6 As String = ""
                    For i = 1 To iTotal
                        ausgabe6 = ausgabe6 & Hex(iTotal4(i - 1)) & ";"
                    Next i
                    ausgabe6 = "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " -> " & ausgabe6
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ausgabe6, -2, MyArray)
                End If
                q = 11
                target.Write(iTotal4, 0, iTotal)

                q = 12
                Dim sTemp As String
                sTemp = String.Empty
                Dim maxtimeout As Integer
                Dim i1 As Short, i2 As Integer
                q = 12
                ' Timeout in seconds is 2 + Fehlertoleranz for writes and 3 + Fehlertoleranz for
                ' reads, so with Fehlertoleranz 3 a read waits about 6 to 7 seconds per send.
                If gAuftrag.Auftragstyp = 3 Then
                    maxtimeout = 2 + Fehlertoleranz
                Else
                    maxtimeout = 3 + Fehlertoleranz
                End If
                irc = 0
                q = 13

                bTimeOUT = False


                i1 = 0
                ' Time is measured by counting changes of the clock's second. The first count may
                ' come almost at once, so the real wait lies between maxtimeout and maxtimeout + 1
                ' seconds.
                i2 = Second(Now)
                a = 0


                Do Until bTimeOUT
                    Sleep(1)
                    If i2 <> Second(Now) Then
                        a = a + 1
                        i2 = Second(Now)
                        If a > maxtimeout Then
                            bTimeOUT = True
                        End If
                    End If

                    ' The length check runs before the next read, so the loop ends one pass after
                    ' enough bytes arrived; i1 then holds every byte read so far.
                    If i1 >= GlbAnzahl Then
                        bTimeOUT = True
                    End If

                    If target.DataAvailable Then
                        ' Reads append at i1, over the sent request, which is no longer needed.
                        irc = target.Read(iTotal4, i1, iTotal4.Length - i1)
                        i1 = i1 + irc
                    End If

                    ' For A-1E the first two bytes are checked as soon as any byte is in. &H81
                    ' (read reply) or &H83 (write reply) with a nonzero second byte ends the job
                    ' with error 10097 or 10096, without AuftragFertig.
                    If MTCPTyp = 0 AndAlso i1 > 0 Then
                        If iTotal4(0) = &H81 And iTotal4(1) <> 0 Then
                            IsRunning = False
                            Ergebnis = ""
                            q = 97
                            sTemp = "SPS-Error " & Hex(iTotal4(1))
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, 10000 + q, MyArray)
                            Exit Sub
                        End If
                        If iTotal4(0) = &H83 And iTotal4(1) <> 0 Then
                            IsRunning = False
                            Ergebnis = ""
                            q = 96
                            sTemp = "SPS-WriteError " & Hex(iTotal4(1))
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, 10000 + q, MyArray)
                            Exit Sub
                        End If
                    End If

                Loop
                q = 14
                ' Only the reference is dropped; stream and client stay open and the state stays
                ' 2, so the next job reuses the connection.
                target = Nothing

                ' Any reply byte counts as an answer; when no byte came, the retry logic after
                ' this block runs.
                If i1 > 0 Then
                    q = 15
                    If DebugMode Then
                        sTemp = "SPS <- "
                        For j = 0 To i1 - 1
                            sTemp = sTemp & Hex(iTotal4(j)) & ";"
                        Next j
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, -2, MyArray)
                    End If
                    ' For an A-1E write, anything other than &H83 followed by 0 is reported as
                    ' WRITE ERROR, but the job is still finished with AuftragFertig.
                    If MTCPTyp = 0 Then 'A-1E
                        If gAuftrag.Auftragstyp = 3 Then
                            If iTotal4(0) = &H83 And iTotal4(1) = &H0 Then
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " WRITE ERROR", 0, MyArray)
                            End If


                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV

                            q = 88
                            IsRunning = False
                            Ergebnis = ""
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub


                        ElseIf gAuftrag.Auftragstyp = 2 Then
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV

                            q = 88
                            IsRunning = False
                            Ergebnis = ""
                            i = 0
                            ' A-1E read data start after the 2-byte header, each pair low byte
                            ' first. The number of words stored follows the bytes received, not
                            ' Anzahl, capped so index 300 is the last written (at most 271 words).
                            For j = 2 To i1 - 1 Step 2
                                If 30 + i > UBound(MyArray) Then Exit For
                                MyArray(30 + i) = B2I(iTotal4(j + 1), iTotal4(j))  'Daten 0-63
                                i = i + 1
                            Next j
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        End If

                    Else ' MTCPTyp 1 3E Frame
                        ' A 3E reply must begin with &HD0, otherwise it falls through to error
                        ' 10005 below; byte 9 is taken as the status, zero meaning success.
                        If iTotal4(0) = &HD0 Then
                            If gAuftrag.Auftragstyp = 3 Then
                                ' A write returns the status byte itself to the host in
                                ' MyArray(30) and always finishes with AuftragFertig; &H55 only
                                ' adds a debug hint.
                                MyArray(30) = iTotal4(9)

                                IsRunning = False
                                Ergebnis = ""
                                q = 16

                                If DebugMode Then
                                    Zeit3 = Environment.TickCount
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit0) / 1000).ToString, 0, MyArray)
                                    If iTotal4(9) = &H55 Then
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " WRITE NOT ALLOWED ->SPS-Config", 0, MyArray)
                                    End If
                                End If
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                ' A read with nonzero status reports 10099 with bytes 9 and 10 in
                                ' hex.
                                If Not iTotal4(9) = 0 Then
                                    IsRunning = False
                                    Ergebnis = ""
                                    q = 99
                                    sTemp = "SPS-Error " & Hex(iTotal4(9)) & " " & Hex(iTotal4(10))
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, 10000 + q, MyArray)
                                    Exit Sub
                                End If
                            End If

                            If gAuftrag.Auftragstyp = 2 Then
                                MyArray(25) = gAuftrag.Anzahl
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV

                                q = 17

                                If gAuftrag.VarTyp = 2 Then
                                    iTotal4(9) = 0
                                End If

                                IsRunning = False
                                Ergebnis = ""
                                i = 0
                                ' 3E read data start at byte 11 and pairs decode as for A-1E, e.g.
                                ' &H34 then &H12 give &H1234 = 4660.
                                For j = 11 To i1 - 1 Step 2
                                    If 30 + i > UBound(MyArray) Then Exit For
                                    MyArray(30 + i) = B2I(iTotal4(j + 1), iTotal4(j))  'Daten 0-63
                                    i = i + 1
                                Next j

                                If DebugMode Then
                                    Zeit3 = Environment.TickCount
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit0) / 1000).ToString, 0, MyArray)
                                End If
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            Else
                                ' Job types other than 2 and 3 get AuftragFertig with the header
                                ' fields echoed.
                                q = 18
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                MyArray(25) = gAuftrag.Anzahl
                                IsRunning = False
                                Ergebnis = ""

                                If DebugMode Then
                                    Zeit3 = Environment.TickCount

                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit0) / 1000).ToString, 0, MyArray)
                                End If
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                                Exit Sub
                            End If ' Auftragstyp
                        End If
                    End If ' MTCPTyp
                    ' Replies not matched above end here with 10005; sTemp holds the debug hex
                    ' trace or is empty.
                    IsRunning = False
                    Ergebnis = ""
                    q = 5
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, 10000 + q, MyArray)
                    Exit Sub
                End If


                ' When no byte arrived, a read is resent up to Fehlertoleranz times before error
                ' 10005, e.g. Fehlertoleranz 3 means four sends in all.
                If gAuftrag.Auftragstyp = 2 Then
                    If z1 < Fehlertoleranz Then
                        z1 = z1 + 1
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Repeat READ " & z1.ToString, 0, MyArray)
                        Sleep(100)
                    Else
                        IsRunning = False
                        Ergebnis = ""
                        q = 5
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sTemp, 10000 + q, MyArray)
                        Exit Sub
                    End If
                ElseIf gAuftrag.Auftragstyp = 3 Then
                    q = 19
                    ' Writes get three extra retries and, when those run out, still end with
                    ' AuftragFertig rather than an error, e.g. Fehlertoleranz 3 allows up to seven
                    ' sends.
                    If z1 < Fehlertoleranz + 3 Then
                        z1 = z1 + 1
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Repeat Write " & z1.ToString, 0, MyArray)
                        Sleep(100)
                    Else
                        IsRunning = False
                        Ergebnis = ""
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                    End If
                Else
                    Exit While
                End If
            Else
                Exit While
            End If
End While
            ' Reached after a quiet connect retry or an unsent job; the Finally clears the flags
            ' and no callback is made.
            q = 19

        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' After an unexpected exception the client is closed and the state goes back to 0, so
            ' the next job builds a new TcpClient and connects again.
            SK_Status(gAuftrag.Station) = 0
            Try
                SK(gAuftrag.Station).Close()
            Catch ex1 As Exception
            End Try
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, q.ToString & " " & ex.ToString, 9000 + q, MyArray)

        Finally
            ' Runs on every exit from the Try, the Exit Sub paths included, so the next job can
            ' start.
            IsRunning = False
            Ergebnis = ""
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Short with Byte2 as low byte and Byte1 as high byte on a little-endian machine.
    ''' Callers pass the later byte first, e.g. B2I(&amp;H12, &amp;H34) = &amp;H1234.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim temp1(2) As Byte
        temp1(0) = Byte2
        temp1(1) = Byte1

        B2I = BitConverter.ToInt16(temp1, 0)
    End Function

    ''' <summary>
    ''' Splits the low 16 bits of an Integer into low byte (bWert1) and high byte (bWert2) on a
    ''' little-endian machine, dropping higher bits, e.g. 300 (&amp;H12C) gives &amp;H2C and
    ''' &amp;H01.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Integer, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim aArray() As Byte
            ReDim aArray(2)
            aArray = BitConverter.GetBytes(iWert)
            bWert1 = aArray(0)
            bWert2 = aArray(1)
        Catch Ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same split for a Short, e.g. -1 gives &amp;HFF and &amp;HFF; GoforGold uses it to append the
    ''' write words to the request.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim aArray() As Byte
            ReDim aArray(2)
            aArray = BitConverter.GetBytes(iWert)
            bWert1 = aArray(0)
            bWert2 = aArray(1)
        Catch Ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills Daten with a read request header for the frame in MTCPTyp and returns its length, 12
    ''' for A-1E or 21 for 3E. DBNR picks the area code and a number with no case leaves it 0;
    ''' anzahl is stored in one byte, so it must lie in 0..255.
    ''' </summary>
    Private Function Leseauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Integer, ByVal anzahl As Short, ByRef Daten() As Byte) As Short
        Try


            Dim Portnummer As Integer
            Dim DBTyp As Byte
            Select Case MTCPTyp
                Case 0 ' A-1E 
                    Portnummer = &H20
                    Select Case DBNR
                        Case 0 'E
                            DBTyp = &H44
                        Case 1
                            DBTyp = &H52
                        Case 2
                            DBTyp = &H57
                        Case 3
                            DBTyp = &H58
                        Case 4
                            DBTyp = &H59
                        Case 5
                            DBTyp = &H54
                            Portnummer = &H4E
                        Case 6
                            DBTyp = &H43
                            Portnummer = &H4E
                        Case 7
                            DBTyp = &H4D
                        Case 8
                            DBTyp = &H42
                        Case 9
                            DBTyp = &H46
                    End Select
                    Daten(0) = &H1
                    Daten(1) = &HFF
                    Daten(2) = &HA
                    Daten(3) = &H0
                    ' Start offset, low byte first, in bytes 4 and 5.
                    L2B(Offset, Daten(4), Daten(5))
                    Daten(6) = 0
                    Daten(7) = 0
                    Daten(8) = Portnummer
                    Daten(9) = DBTyp
                    Daten(10) = anzahl
                    Daten(11) = &H0
                    Leseauftrag = 12


                ' In the 3E frame, bytes 7 and 8 hold the count of bytes after byte 8, fixed at 12
                ' here (bytes 9 to 20).
                Case Else ' 3E Frame
                    Daten(0) = 80
                    Daten(1) = 0
                    Daten(2) = 0
                    Daten(3) = &HFF
                    Daten(4) = &HFF
                    Daten(5) = 3
                    Daten(6) = 0 'MDB
                    Daten(7) = &HC
                    Daten(8) = 0
                    Daten(9) = &H10
                    Daten(10) = 0
                    Daten(11) = 1
                    Daten(12) = 4
                    Daten(13) = 0

                    Daten(14) = 0
                    Daten(15) = 0
                    Daten(16) = 0
                    Daten(17) = 0

                    ' Offset goes into bytes 15 and 16 low byte first, with byte 17 left 0.
                    L2B(Offset, Daten(15), Daten(16))

                    Select Case DBNR
                        Case 0 'E
                            Portnummer = &HA8
                        Case 1  'A
                            Portnummer = &HB0
                        Case 2 'M         
                            Portnummer = &HB4
                        Case 3
                            Portnummer = &H9C 'T
                        Case 4
                            Portnummer = &H9D 'C
                    End Select


                    Daten(18) = Portnummer
                    Daten(19) = anzahl
                    Daten(20) = 0
                    Leseauftrag = 21

            End Select

        Catch Ex As System.Threading.ThreadAbortException

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same layout as Leseauftrag with write command bytes (byte 0 &amp;H3 for A-1E, byte 12
    ''' &amp;H14 for 3E). Daten is ByVal, but being an array the caller's buffer is filled;
    ''' GoforGold appends the data words after the returned length.
    ''' </summary>
    Private Function schreibauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Integer, ByVal anzahl As Short, ByVal Daten() As Byte) As Short
        Try


            Dim Portnummer As Integer
            Dim DBTyp As Byte
            Select Case MTCPTyp
                Case 0 ' A-1E 
                    Portnummer = &H20
                    Select Case DBNR
                        Case 0 'E
                            DBTyp = &H44
                        Case 1
                            DBTyp = &H52
                        Case 2
                            DBTyp = &H57
                        Case 3
                            DBTyp = &H58
                        Case 4
                            DBTyp = &H59
                        Case 5
                            DBTyp = &H54
                            Portnummer = &H4E
                        Case 6
                            DBTyp = &H43
                            Portnummer = &H4E
                        Case 7
                            DBTyp = &H4D
                        Case 8
                            DBTyp = &H42
                        Case 9
                            DBTyp = &H46
                    End Select
                    Daten(0) = &H3
                    Daten(1) = &HFF
                    Daten(2) = &HA
                    Daten(3) = &H0
                    L2B(Offset, Daten(4), Daten(5))
                    Daten(6) = 0
                    Daten(7) = 0
                    Daten(8) = Portnummer
                    Daten(9) = DBTyp
                    Daten(10) = anzahl
                    Daten(11) = &H0
                    schreibauftrag = 12


                Case Else ' 3E Frame
                    Daten(0) = 80
                    Daten(1) = 0
                    Daten(2) = 0
                    Daten(3) = &HFF
                    Daten(4) = &HFF
                    Daten(5) = 3
                    Daten(6) = 0 'MDB
                    Dim MDBLength As Integer
                    ' Example: 5 words give 22, written to bytes 7 and 8 as 22 and 0, covering
                    ' bytes 9 to 20 plus the 10 data bytes.
                    MDBLength = 12 + anzahl * 2  ' Länge MDB ab Prg Ende
                    L2B(MDBLength, Daten(7), Daten(8))
                    Daten(9) = &H10
                    Daten(10) = 0
                    Daten(11) = 1
                    Daten(12) = &H14
                    Daten(13) = 0

                    Daten(14) = 0
                    Daten(15) = 0
                    Daten(16) = 0
                    Daten(17) = 0

                    L2B(Offset, Daten(15), Daten(16))

                    Select Case DBNR
                        Case 0 'E
                            Portnummer = &HA8
                        Case 1  'A
                            Portnummer = &HB0
                        Case 2 'M         
                            Portnummer = &HB4
                        Case 3
                            Portnummer = &H9C 'T
                        Case 4
                            Portnummer = &H9D 'C
                    End Select

                    Daten(18) = Portnummer
                    Daten(19) = anzahl
                    Daten(20) = 0
                    schreibauftrag = 21

            End Select
        Catch Ex As System.Threading.ThreadAbortException

        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Blocks the calling thread; GoforGold uses it between polls and retries, so the host thread
    ''' is held for the whole exchange.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' Processes pending Windows messages on the calling thread.
    ''' </summary>
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Job record filled from iVKKDat by DRANETRA_Auftrag and read by GoforGold for the whole
    ''' exchange.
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

    Public Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure

    Public Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Integer
        Dim Status As Integer
    End Structure

End Class
