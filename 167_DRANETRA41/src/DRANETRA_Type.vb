' Drives Modbus TCP requests to networked controllers on behalf of a host that talks to it through
' the Schnittstellen interfaces. The host calls DRANETRA_INIT once, which reads a station table
' from Dranetra_MODBUSTCP.INI. It then calls DRANETRA_Auftrag for each read (type 2) or write
' (type 3) job, and DRANETRA_Beenden to close all sockets. DRANETRA_Auftrag copies the job into
' gAuftrag and MyArray, answers the two error-status pseudo-jobs itself, and otherwise calls
' GoforGold. GoforGold resolves the address, pings, connects, builds the frame with Leseauftrag or
' schreibauftrag, sends it, waits for the reply and decodes it into MyArray. Results and messages
' go back only through HostCallBack. Per-station socket state, error counters and the shared Data
' and MyArray buffers live in fields, so only one job can be in progress at a time.
#Region " Imports "
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.text
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

#End Region

' ******************************************************************
' DRANETRA der Kopplung zu ENC 28 und ENC424j600 komplette Netzwerkstruktur
' fuer Windows95/98/2000/NT 4, Menu_Visu									
' Version vom: 19.04.2017
' ******************************************************************

Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type
    ''' <summary>
    ''' Host callback used for every message (DRANETRA_Fehler) and every finished job
    ''' (DRANETRA_AuftragFertig). It must be assigned before DRANETRA_INIT, because Load_Ini reports
    ''' through it at once.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    ''' <summary>
    ''' Result buffer handed back to the host. Index 13/14 carry GR/PV, 25 the number of values
    ''' delivered (0 signals failure), and 30 onward the values themselves.
    ''' </summary>
    Private MyArray(300) As Short
    ''' <summary>
    ''' Job number of the current job, echoed in every completion, including the error-status
    ''' updates sent by SendErrorChanges.
    ''' </summary>
    Private m_AuftragNR As Short
    Const Version As String = "V1.226 MODBUS TCPIP"
    Private m_KanalNR As Short

    ''' <summary>
    ''' One TcpClient per station index 0..255. A hot-linked station uses the client of the station
    ''' it links to, so stations sharing an address share one connection.
    ''' </summary>
    Private SK(255) As System.Net.Sockets.TcpClient
    ''' <summary>
    ''' Connection state per station: 0 = no usable socket, 1 = socket created but not connected, 2
    ''' = connected. GoforGold moves through these states and drops back to 0 or 1 on failure to
    ''' force a rebuild or reconnect.
    ''' </summary>
    Private SK_Status(255) As Short
    ''' <summary>
    ''' Last resolved address per station, used only in debug output.
    ''' </summary>
    Private SK_Adresse(255) As String
    ''' <summary>
    ''' Retry limit taken from the init array as iVKKInit(4)+1; it bounds the reconnect, resend and
    ''' wait-again loops in GoforGold.
    ''' </summary>
    Private Fehlertoleranz As Short

    ''' <summary>
    ''' Only its Enabled flag is consulted, as part of the gate in DRANETRA_Auftrag; GoforGold
    ''' switches it off at the start.
    ''' </summary>
    Private Timer1 As New System.Windows.Forms.Timer
    Private z1 As Integer
    ''' <summary>
    ''' Cleared to "" on every exit of GoforGold. An unset String compares equal to "" in Visual
    ''' Basic, so the first job also passes the gate in DRANETRA_Auftrag.
    ''' </summary>
    Private Ergebnis As String
    Private Zeit0 As Long
    Private Zeit1 As Long
    Private Zeit2 As Long
    Private Zeit3 As Long

    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String

    ''' <summary>
    ''' The job currently being processed. GoforGold may overwrite Station with the hot-link target,
    ''' so later code must distinguish gAuftrag.Station (socket owner) from GroesserStation
    ''' (requested station).
    ''' </summary>
    Dim gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' Job parameters unpacked from the host's iVKKDat array: station, GR/PV target address, data
    ''' area, register offset, count, variable type, and job type (2 read, 3 write).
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
    ''' Per-station error bookkeeping. Status holds bit 1 after a good reply and bit 2 on
    ''' communication failure. Anzahl counts failures. GR/PV_Status and GR/PV_Counter record where
    ''' SendErrorChanges should post Status and Anzahl once an error-status job has registered them.
    ''' </summary>
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
        Dim GR_Status As Integer
        Dim PV_Status As Integer
        Dim Status_active As Boolean
        Dim GR_Counter As Integer
        Dim PV_counter As Integer
        Dim Counter_active As Boolean
        Dim Timestamp_LetzterAuftrag As DateTime
    End Structure

    ''' <summary>
    ''' One INI entry per station: address, Modbus unit id, optional password, a no-ping flag, a
    ''' minimum reply wait in seconds (Latenz) and the index of an earlier station with the same
    ''' address (VerweisAufStation, -1 if none).
    ''' </summary>
    Structure VerbindungType
        Dim StationName As String
        Dim UNIT_ID As Integer
        Dim Status As Integer
        Dim PW As String
        Dim VerweisAufStation As Integer
        Dim NoPing As Boolean
        Dim Latenz As Integer
    End Structure

    ''' <summary>
    ''' Modbus transaction byte. It is incremented per request and compared with byte 1 of the reply
    ''' to reject stale or foreign answers.
    ''' </summary>
    Dim RefNR As Short
    ''' <summary>
    ''' Expected reply length in bytes for the current request. The receive loops stop once this
    ''' many bytes have arrived.
    ''' </summary>
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean
    ''' <summary>
    ''' Set while GoforGold runs, so a nested call returns immediately.
    ''' </summary>
    Dim IsRunning As Boolean
    ''' <summary>
    ''' Reentrancy guard for DRANETRA_Auftrag. It is cleared on every path out of that method.
    ''' </summary>
    Dim BinNochDran As Boolean

    ''' <summary>
    ''' Indexed by station number; index 256 is allocated but the code only uses station numbers
    ''' taken from the job or the INI.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType
    ''' <summary>
    ''' Becomes True once any error-status or error-count job has arrived. From then on, connection
    ''' failures are reported through FehlerStation and SendErrorChanges instead of with hard error
    ''' codes, and stations flagged with status bit 8 are skipped.
    ''' </summary>
    Public FlagErrorStatusAktiv As Boolean
    Public Verbindung(255) As VerbindungType
    ''' <summary>
    ''' Shared frame buffer: each request is assembled here, sent from here, and the reply is read
    ''' back into it, so its contents are only meaningful within one GoforGold pass.
    ''' </summary>
    Dim Data(10240) As Byte

    ''' <summary>
    ''' The host supplies its status interface here; this class never creates one.
    ''' </summary>
    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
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

#Region " Load Settings "
    Sub Load_Ini()
        Dim value As String
        Dim ix As Integer
        Dim ix1 As Integer
        Dim FileToConsider As String
        Dim DirectoryToConsider As String
        Dim sLine As String
        Dim lIx As Integer
        Dim si As FileInfo
        Dim sr As StreamReader
        Dim IniFileName As String
        Dim sVar As String
        Dim LinkToStationName As String
        Dim UNIT_ID As Integer
        FileToConsider = ""
        ' The directory of the running module, not the working directory, decides where the INI is
        ' looked for.
        FileToConsider = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
        DirectoryToConsider = System.IO.Path.GetDirectoryName(FileToConsider)
        If DirectoryToConsider.EndsWith(IO.Path.DirectorySeparatorChar) = False Then DirectoryToConsider = DirectoryToConsider & IO.Path.DirectorySeparatorChar
        ' Every station starts with no address, unit id 1 and no hot link, so stations missing
        ' from the INI get defaults. Passwords are only reset for stations that do appear.
        For z = 0 To 255
            Verbindung(z).StationName = ""
            Verbindung(z).UNIT_ID = 1
            Verbindung(z).VerweisAufStation = -1
        Next

        sVar = "Dranetra_MODBUSTCP.INI"
        IniFileName = DirectoryToConsider & sVar
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "INI File= " & IniFileName, 0S, MyArray)

        ' A missing or empty file leaves the defaults in place without any error.
        If System.IO.File.Exists(IniFileName) Then
            si = New FileInfo(IniFileName)
            If si.Length > 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Try examine " & IniFileName, 0S, MyArray)
                sr = New StreamReader(IniFileName)
                Try
                sLine = "1"
                Do While sr.EndOfStream = False
                    sLine = sr.ReadLine
                    lIx = -1
                    ' Lines without "=" give lIx = -1 and are ignored. Val reads the leading
                    ' number, so "12=..." yields station 12.
                    ix1 = InStr(1, sLine, "=")
                    If ix1 > 0 Then lIx = Val(Left(sLine, ix1 - 1))
                    If lIx > -1 Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVar & ": check for Station " & lIx.ToString, 0S, MyArray)

                        ' Each station line resets its password, so a password is only present if
                        ' this line carries a ##PW= token.
                        Verbindung(lIx).PW = ""
                        ix = InStr(1, sLine.ToUpper, "##NOPING##")
                        If ix > 0 Then
                            Verbindung(lIx).NoPing = True
                            sLine = Replace(sLine, "##NOPING##", "")
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVar & ": Station " & lIx.ToString & " PING  will be skipped !  ", 0S, MyArray)
                        End If

                        ' The token is cut out after use: Mid(sLine, ix, ix1-ix+2) spans from
                        ' "##LZ=" through the closing "##". This keeps it out of the address
                        ' parsed below.
                        ix = InStr(1, sLine, "##LZ=")
                        If ix > 0 Then
                            ix1 = InStr(ix + 1, sLine, "##")
                            If ix1 > 0 Then
                                ' The value starts 5 characters after the token start, just past
                                ' "##LZ=", and ends before the closing "##". With "##LZ=5##" at
                                ' position 20 the closing marker is at 26, giving Mid(sLine, 25,
                                ' 1) = "5".
                                value = Mid(sLine, ix + 5, ix1 - ix - 5)
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVar & ": Station " & lIx.ToString & " Latenz=" & value, 0S, MyArray)

                                If Trim(value).Length > 0 Then
                                    Try
                                        Verbindung(lIx).Latenz = value
                                    Catch ex As Exception
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.ToString, 0S, MyArray)
                                    End Try
                                End If
                                ' Tokens are removed before the "//" comment is cut off below, so
                                ' a token placed after a comment is still honoured.
                                sLine = Replace(sLine, Mid(sLine, ix, ix1 - ix + 2), "")
                            End If
                        End If
                        ' Password text is stored raw here; GoforGold later splits it on ";" and
                        ' reads each part as a hex byte.
                        ix = InStr(1, sLine, "##PW=")
                        If ix > 0 Then
                            ix1 = InStr(ix + 1, sLine, "##")
                            If ix1 > 0 Then
                                Verbindung(lIx).PW = Mid(sLine, ix + 5, ix1 - ix - 5)
                                sLine = Replace(sLine, Mid(sLine, ix, ix1 - ix + 2), "")
                            End If
                        End If

                        ' Anything after "//" is dropped, and so is anything after a "//" inside
                        ' the address.
                        ix = InStr(1, sLine, "//") 'comment
                        If ix > 0 Then sLine = Left(sLine, ix - 1)

                        ix = InStr(1, sLine, "=")
                        If ix > 0 Then
                            lIx = Val(Left(sLine, ix - 1))
                            ' The rest after "=" is trimmed, so spaces left behind by removed
                            ' tokens do not reach the address.
                            sLine = Trim(Right(sLine, Len(sLine) - ix))

                            ' The unit id follows a colon; without one it defaults to 1.
                            ix = InStr(1, sLine, ":")
                            If ix > 0 Then
                                LinkToStationName = Left(sLine, ix - 1)
                                UNIT_ID = Val(Right(sLine, Len(sLine) - ix))
                            Else
                                UNIT_ID = 1
                                LinkToStationName = sLine
                            End If
                            ' An entry with an empty address still overwrites the station's name
                            ' and unit id here.
                            Verbindung(lIx).StationName = LinkToStationName
                            Verbindung(lIx).UNIT_ID = UNIT_ID

                            'Kennen wir die IP adresse bereits?
                            For iy = 1 To lIx - 1
                                ' Only lower-numbered stations from 1 upward are searched, and
                                ' only a non-empty identical address counts. The first match
                                ' becomes the hot-link target, so later stations with the same
                                ' address reuse that station's socket.
                                If Verbindung(iy).StationName = Verbindung(lIx).StationName And Verbindung(iy).StationName.Length > 0 Then
                                    Verbindung(lIx).VerweisAufStation = iy
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVar & ": Station " & lIx.ToString & " hotlink to  " & iy.ToString, 0S, MyArray)
                                    Exit For
                                End If
                            Next
                        End If
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVar & ": Station " & lIx.ToString & " " & LinkToStationName & " UNIT_ID=" & UNIT_ID.ToString, 0S, MyArray)
                    End If
                Loop
                Finally
                    ' The reader is closed even if parsing a line throws; such an exception then
                    ' propagates to the caller.
                    sr.Close()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the channel, sets debug from bit 0 of iVKKInit(19), clears iVKKInit(9) back to the
    ''' host, resets both reentrancy flags and loads the INI. Any exception is shown in a message
    ''' box instead of being passed on.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT
        Try
            m_KanalNR = KanalNR

            If (iVKKInit(19) And &H1) Then
                DebugMode = True
            End If
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            ' One more than the configured value, e.g. iVKKInit(4) = 2 gives 3. This is also the
            ' bound on retries in GoforGold.
            Fehlertoleranz = iVKKInit(4) + 1
            Load_Ini()

            If Fehlertoleranz > 0 Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Fehlertoleranz = " & Fehlertoleranz.ToString, 0S, MyArray)
            End If
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init " & DRANETRA_Version & " ok", 0S, MyArray)
        Catch ex As Exception
            MsgBox("Error Init dranetra : " & ex.ToString)
        End Try
    End Sub
#End Region

#Region " DRANETRA Auftrag "
    ''' <summary>
    ''' Entry point for one host job. Field positions in iVKKDat: 1 job type, 13/14 GR/PV, 15
    ''' variable type, 22 station, 23 data area, 24 offset, 25 count, 29 debug bit, and 30 onward
    ''' the values to write. A call that arrives while another is active, or while a previous result
    ''' is still pending, returns without doing anything and without a completion callback.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        ' Guards against reentry, for instance while a host callback made from inside this job
        ' calls back into it.
        If BinNochDran Then Exit Sub
        BinNochDran = True
        Dim i As Short

        Dim iEigeneStation As Integer
        iEigeneStation = iVKKDat(22)

        ' Ergebnis is always reset to "" before GoforGold returns, so in practice this gate only
        ' blocks while the timer is enabled.
        If Timer1.Enabled = False And Ergebnis = "" Then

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
            gAuftrag.Auftragstyp = iVKKDat(1)

            ' Read jobs copy only the header entries 0..29. Write jobs copy the whole array so the
            ' values from index 30 on are available to the frame builder.
            Select Case gAuftrag.Auftragstyp
                Case 2 ' Uebergabe der Variablen
                    For i = 0 To 29
                        MyArray(i) = iVKKDat(i)
                    Next i
                Case 3 ' Uebergabe der Variablen
                    For i = 0 To UBound(iVKKDat)
                        MyArray(i) = iVKKDat(i)
                    Next i
            End Select
            '*****************************************************************************************
            'FehlerTest
            '*****************************************************************************************
            Select Case gAuftrag.GlobalName.ToLower
                ' Pseudo-job that registers which GR/PV receives this station's status word. A
                ' read returns the current Status; a write either sets Status to the written value
                ' or, when bit 0x10 is set, forces a reconnect. It completes at once without
                ' network traffic.
                Case "dranetra_error_status" 'neuer Fehlersammelauftrag
                    FlagErrorStatusAktiv = True
                    FehlerStation(iEigeneStation).GR_Status = gAuftrag.GR
                    FehlerStation(iEigeneStation).PV_Status = gAuftrag.PV
                    FehlerStation(iEigeneStation).Status_active = True
                    ' For a read, the current status goes out in MyArray(30) with count 1.
                    If gAuftrag.Auftragstyp = 2 Then MyArray(30) = FehlerStation(iEigeneStation).Status
                    If gAuftrag.Auftragstyp = 3 Then
                        ' The reconnect request closes the socket of the hot-link target if there
                        ' is one, since that is where the connection actually lives. It also
                        ' reloads the INI so a configured password is sent again on the next
                        ' connect.
                        If (iVKKDat(30) And &H10) Then
                            Dim iHL As Integer = 0
                            ' The socket is only closed if this station's state is nonzero; in
                            ' both cases the status is left unchanged when the state is 0.
                            If Verbindung(gAuftrag.Station).VerweisAufStation > 0 Then
                                iHL = Verbindung(gAuftrag.Station).VerweisAufStation
                            Else
                                iHL = gAuftrag.Station
                            End If

                            If SK_Status(iHL) Then
                                Try
                                    If SK(iHL) Is Nothing Then
                                    Else
                                        Try
                                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Socket closing ... ", -2S, MyArray)
                                            SK(iHL).Close()
                                            Load_Ini()
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Catch ex As Exception
                                End Try
                                SK_Status(iHL) = 0
                                FehlerStation(iEigeneStation).Status = 0
                            End If
                        Else
                            ' Writing the status directly lets the host set bits such as 8, which
                            ' makes later jobs for this station be skipped.
                            FehlerStation(iEigeneStation).Status = MyArray(30)
                        End If
                    End If
                    MyArray(25) = 1 'Anzahl
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    BinNochDran = False
                    Exit Sub
                ' Pseudo-job like the status one, but for the failure counter Anzahl: a read
                ' returns it, a write overwrites it (for example to reset it to 0).
                Case "dranetra_error_count" 'neuer Fehlersammelauftrag
                    FlagErrorStatusAktiv = True
                    FehlerStation(iEigeneStation).GR_Counter = gAuftrag.GR
                    FehlerStation(iEigeneStation).PV_counter = gAuftrag.PV
                    FehlerStation(iEigeneStation).Counter_active = True

                    If gAuftrag.Auftragstyp = 2 Then MyArray(30) = FehlerStation(gAuftrag.Station).Anzahl

                    If gAuftrag.Auftragstyp = 3 Then FehlerStation(gAuftrag.Station).Anzahl = MyArray(30)

                    MyArray(25) = 1 'Anzahl
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV

                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    BinNochDran = False
                    Exit Sub
            End Select

            ' The first job seen for a station records its GR/PV/count and clears its status; fAnz
            ' stays nonzero afterwards, so this runs once per station unless the count was 0.
            If FehlerStation(iEigeneStation).fAnz = 0 Then
                FehlerStation(iEigeneStation).fGR = gAuftrag.GR
                FehlerStation(iEigeneStation).fPV = gAuftrag.PV
                FehlerStation(iEigeneStation).fAnz = gAuftrag.Anzahl
                FehlerStation(iEigeneStation).Status = 0
            End If

            'Avoid DB overflow
            If FehlerStation(iEigeneStation).Anzahl > 30000 Then FehlerStation(iEigeneStation).Anzahl = 10

            '*****************************************************************************************
            'FehlerTest next File not writable?
            '*****************************************************************************************
            If (FlagErrorStatusAktiv = True) And (FehlerStation(iEigeneStation).Status And &H8) Then
                MyArray(25) = 0 'Anzahl 
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                BinNochDran = False
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Skip Station " & gAuftrag.Station.ToString & " PV(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ")", 0, MyArray)
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub
            End If

            ' Debug mode is decided per job from bit 0 of iVKKDat(29), overriding the setting from
            ' DRANETRA_INIT.
            If iVKKDat(29) And &H1 Then DebugMode = True Else DebugMode = False

            If DebugMode Then Zeit0 = Environment.TickCount

            '*****************************************************************************************
            'Ausfuehren
            '*****************************************************************************************
            Try
                ' Exceptions escaping GoforGold are discarded here; GoforGold itself reports its
                ' failures through the host callback.
                GoforGold()
            Catch ex As Exception
            End Try
        End If
        BinNochDran = False
    End Sub
#End Region

    ''' <summary>
    ''' Closes every socket whose state is nonzero; per-socket errors are swallowed so one bad
    ''' socket does not stop the loop.
    ''' </summary>
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            Dim i As Short
            For i = 0 To 255
                Try
                    If SK_Status(i) Then SK(i).Close()
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    'Zentrale Prozedur Prkm
    Sub GoforGold()
        ' Runs the current job end to end: resolve the hot link, ensure a socket, derive address
        ' and port, ping, connect, optionally send the password frame, build and send the request,
        ' wait for the reply and decode it. The address and port are Static, so they keep the
        ' values of the last connect and appear in later messages even when no new connect
        ' happens. Failures jump back to StartVorgang (rebuild and reconnect) or LoopWiederholung
        ' (resend on the open connection) while Wiederholung is below Fehlertoleranz.
        Static sServerAdresse As String
        Static iPort As Integer
        Dim viLen As Short
        Dim iStation As Short
        Dim iIndex As Short
        Dim PwReadyToGo As Boolean
        Dim Sekunde, count As Integer
        Dim stream As NetworkStream

        If DebugMode Then Zeit1 = Environment.TickCount

        Timer1.Enabled = False
        ' This flag is set here and cleared on every exit path, so a nested call made during a
        ' callback does nothing.
        If IsRunning Then Exit Sub
        IsRunning = True
        Dim Wartezeit As Integer = 3
        Dim Wiederholung As Integer = 0

        Dim ErrText As String = ""
        ErrText = " ST=" & CStr(gAuftrag.Station)
        If Verbindung(gAuftrag.Station).UNIT_ID > 1 Then
            ErrText = ErrText & " UID=" & Verbindung(gAuftrag.Station).UNIT_ID.ToString
        End If
        If Verbindung(gAuftrag.Station).VerweisAufStation > 0 Then
            ErrText = ErrText & " HL=" & Verbindung(gAuftrag.Station).VerweisAufStation.ToString
        End If
        ' GroesserStation keeps the station the job asked for. Error counters, the unit id and the
        ' latency use this station, while sockets use the possibly redirected gAuftrag.Station.
        Dim GroesserStation As Short
        GroesserStation = gAuftrag.Station

StartVorgang:
        ' err records the stage reached. It is added to 9000 in the outer catch and to 10000 in
        ' several failure codes, so the host can tell where a job failed.
        Dim err As Short = 1
        Try

            ' After a redirect, a retry through StartVorgang finds gAuftrag.Station already
            ' pointing at the target; this block then only runs again if the target itself has a
            ' link.
            If Verbindung(gAuftrag.Station).VerweisAufStation > 0 Then
                GroesserStation = gAuftrag.Station
                gAuftrag.Station = Verbindung(gAuftrag.Station).VerweisAufStation
            End If

            ' A socket marked connected that the OS no longer reports as connected is demoted to
            ' state 0, so it is rebuilt below.
            If SK_Status(gAuftrag.Station) = 2 Then
                If SK(gAuftrag.Station).Client.Connected = False Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Connection lost !!!! " & sServerAdresse & ErrText, 0S, MyArray)
                    SK_Status(gAuftrag.Station) = 0
                End If
            End If

            ' State 0 always gets a fresh TcpClient, because a closed TcpClient cannot be reused.
            If SK_Status(gAuftrag.Station) = 0 Then
                Try
                    If SK(gAuftrag.Station) Is Nothing Then
                    Else
                        Try
                            SK(gAuftrag.Station).Close()
                        Catch ex As Exception
                        End Try
                        SK(gAuftrag.Station) = Nothing
                    End If
                    SK(gAuftrag.Station) = New System.Net.Sockets.TcpClient()
                    SK_Status(gAuftrag.Station) = 1
                    SK(gAuftrag.Station).NoDelay = True
                    ' On Windows CE the timeouts are left at their defaults; elsewhere blocking
                    ' sends and receives give up after 1000 ms.
                    If Environment.OSVersion.Platform = PlatformID.WinCE Then
                    Else 'not wince
                        SK(gAuftrag.Station).ReceiveTimeout = 1000
                        SK(gAuftrag.Station).SendTimeout = 1000
                    End If
                Catch ex As Exception
                    FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2
                    FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                    'Avoid DB overflow
                    If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error create socket..", 0S, MyArray)
                    SendErrorChanges(GroesserStation)
                    ' Socket creation gets one retry more than the other retry loops
                    ' (Fehlertoleranz + 1) before failing with code 10000.
                    If Wiederholung < Fehlertoleranz + 1 Then
                        Wiederholung += 1
                        Sleep(10)
                        GoTo StartVorgang
                    Else
                        IsRunning = False
                        Ergebnis = ""
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Can't create socket", 10000S, MyArray)
                        Exit Sub
                    End If
                End Try
            End If

            'ok continue
            err = 2
            ' State 1 means the socket has to be connected, which also covers a connection demoted
            ' to 1 after an unanswered request.
            If SK_Status(gAuftrag.Station) = 1 Then 'Socket createt-connect
                err = 3 'connect
                If gAuftrag.Station = 0 Then
                    sServerAdresse = gAuftrag.ServerName
                Else
                    Dim X As Short

                    ' The three InStr calls locate the third dot; if the name has fewer than three
                    ' dots, sServerAdresse keeps its previous value.
                    X = InStr(1, gAuftrag.ServerName, ".")
                    If X > 0 Then
                        X = InStr(X + 1, gAuftrag.ServerName, ".")
                        If X > 0 Then
                            X = InStr(X + 1, gAuftrag.ServerName, ".")
                            If X > 0 Then
                                Dim sLeft As String
                                Dim sRight As String
                                Dim siRight As Short
                                sLeft = Left(gAuftrag.ServerName, X)
                                sRight = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - X)
                                siRight = CInt(sRight)
                                sServerAdresse = sLeft & CStr(siRight + gAuftrag.Station)
                            End If
                        End If
                    End If

                    ' The INI address wins over the derived one.
                    If Verbindung(gAuftrag.Station).StationName = "" Then
                    Else
                        sServerAdresse = Verbindung(gAuftrag.Station).StationName
                    End If
                    SK_Adresse(gAuftrag.Station) = sServerAdresse
                End If

                err = 4
                ' An empty or zero topic selects 502, the standard Modbus TCP port; otherwise the
                ' topic is taken as the port number.
                If Trim(gAuftrag.TopicName) = "" Or Val(Trim(gAuftrag.TopicName)) = 0 Then
                    iPort = 502
                Else
                    iPort = CInt(gAuftrag.TopicName)
                End If
                err = 5

                Try
                    ' A failed ping marks the socket as unusable and ends the job at once, without
                    ' the retry loop. With error-status jobs active the failure is recorded in
                    ' FehlerStation; otherwise it is reported with code 10008.
                    If Verbindung(gAuftrag.Station).NoPing Then
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PING skipped for " & sServerAdresse & ErrText, -2S, MyArray)
                        End If
                    Else
                        If PingStation(sServerAdresse) Then
                        Else
                            SK_Status(gAuftrag.Station) = 0
                            If FlagErrorStatusAktiv Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " can't ping to:" & sServerAdresse & ErrText, 0S, MyArray)

                                'Update State of Connection
                                FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2

                                FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1

                                'Avoid DB overflow
                                If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                                SendErrorChanges(GroesserStation)
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " can't ping to:" & sServerAdresse & ErrText, 10008S, MyArray)
                            End If
                            IsRunning = False
                            Ergebnis = ""
                            Exit Sub
                        End If
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PING ok for " & sServerAdresse & ErrText, -2S, MyArray)
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    Try
                        ' Connect is only tried on a client that is not yet connected, so a
                        ' connected client is swapped for a fresh one configured the same way.
                        If SK(gAuftrag.Station).Client.Connected Then
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "close as existing connection ", -2S, MyArray)
                            End If
                            SK(gAuftrag.Station).Close()
                            SK(gAuftrag.Station) = New System.Net.Sockets.TcpClient()
                            SK(gAuftrag.Station).NoDelay = True
                            If Environment.OSVersion.Platform <> PlatformID.WinCE Then
                                SK(gAuftrag.Station).ReceiveTimeout = 1000
                                SK(gAuftrag.Station).SendTimeout = 1000
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' IPAddress.Parse only accepts a numeric address, so INI entries and server
                    ' names must be IP literals rather than host names.
                    SK(gAuftrag.Station).Connect(IPAddress.Parse(sServerAdresse), iPort)
                    SK_Status(gAuftrag.Station) = 2
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "connected to " & sServerAdresse & ErrText, 0S, MyArray)
                Catch ex As Exception
                    SK_Status(gAuftrag.Station) = 0
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Error connecting:" & sServerAdresse & ErrText & " Try:" & (Wiederholung + 1).ToString, 0S, MyArray)

                    FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2
                    FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                    'Avoid DB overflow
                    If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                    SendErrorChanges(GroesserStation)

                    ' Connection failures retry from StartVorgang after 40 ms. Once Fehlertoleranz
                    ' is exhausted the job ends, with code 10008 unless error-status jobs are
                    ' active.
                    If Wiederholung < Fehlertoleranz Then
                        Wiederholung += 1
                        Sleep(40)
                        GoTo StartVorgang
                    Else
                        IsRunning = False
                        Ergebnis = ""
                        If FlagErrorStatusAktiv Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Can't connect " & sServerAdresse & ErrText, 0S, MyArray)
                        Else
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Can't connect " & sServerAdresse & ErrText, 10008S, MyArray)
                        End If
                        Exit Sub
                    End If
                End Try

            End If

            err = 6

            'Hier beginnt der eigentliche Vorgang

LoopWiederholung:

            ' From here on the connection is expected to be open; any other state ends the job
            ' with a "no response" error in the Else branch.
            If SK_Status(gAuftrag.Station) = 2 Then

                Try
                    ' Bytes still waiting from an earlier exchange are read and discarded first,
                    ' so they cannot be mistaken for the reply to this request.
                    stream = SK(gAuftrag.Station).GetStream()
                    If stream.DataAvailable Then
                        'clear stram for input
                        Dim buffer As Byte() = New [Byte](1024) {}
                        Dim iVerworfen As Integer
                        iVerworfen = stream.Read(Data, 0, buffer.Length)
                        If DebugMode Then
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "databuffer cleared " & CStr(iVerworfen) & " bytes", -2S, MyArray)
                        End If
                    End If
                Catch ex As Exception
                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "exception databuffer clearing " & ex.ToString, -2S, MyArray)
                    End If
                End Try

                'Modbus TCPIP Password Eingabe
                If (Verbindung(gAuftrag.Station).PW Is Nothing = False) Then
                    ' The password is sent as a write of 8 registers to area 6 at the fixed start
                    ' register held in PACKET_LENGT. It is sent only once per connection, because
                    ' the stored password is cleared afterwards; Load_Ini brings it back when the
                    ' host forces a reconnect.
                    If Verbindung(gAuftrag.Station).PW.Length > 0 Then
                        Try

                            Dim PasswortArray() As Byte
                            PasswortArray = New [Byte](1024) {}
                            Dim PW As String
                            PW = Verbindung(gAuftrag.Station).PW

                            Dim iStelle As Integer
                            ' A leading "pw=" inside the value is stripped, keeping only what
                            ' follows it.
                            If InStr(PW.ToLower, "pw=") > 0 Then
                                iStelle = InStr(PW.ToLower, "pw=")
                                PW = Right(PW, PW.Length - iStelle - 2).Trim()
                            End If
                            Dim PACKET_LENGT, Casteller As Integer
                            Dim ASCIIARRAYLEN As Short
                            Dim sASCIIARRAY() As String
                            ' For a word-type job schreibauftrag returns 12 + 1 + 16 = 29 bytes,
                            ' i.e. the header plus 16 bytes of payload, and fills the header in
                            ' PasswortArray.
                            PACKET_LENGT = 6338
                            ASCIIARRAYLEN = 8
                            PasswortArray(0) = &H30
                            viLen = schreibauftrag(gAuftrag.Station, 6, PACKET_LENGT, ASCIIARRAYLEN, PasswortArray)
                            ' Each ";"-separated part is parsed as hex and written from payload
                            ' byte 13 onward, e.g. "41;42" puts &H41 and &H42 into bytes 13 and
                            ' 14.
                            sASCIIARRAY = Split(PW, ";")
                            For Casteller = 0 To (sASCIIARRAY.Length - 1)
                                PasswortArray(13 + Casteller) = Val("&H" & sASCIIARRAY(Casteller))
                            Next Casteller

                            Try
                                If DebugMode Then
                                    Dim idict As String
                                    idict = "-> "
                                    For z = 1 To Math.Min(CInt(viLen), 13)
                                        idict = idict & Hex(PasswortArray(z - 1)) & ";"
                                    Next
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, CStr(viLen) & " PW " & idict, -2S, MyArray)
                                End If
                                stream.Write(PasswortArray, 0, viLen)
                            Catch ex As Exception
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error sending PW stream" & ex.ToString, -2S, MyArray)
                            End Try
                            ' The password is cleared even if sending failed, so it is not sent
                            ' again until the INI is reloaded.
                            Verbindung(gAuftrag.Station).PW = ""
                            Sleep(1)
                            'Warte auf die Antwort
                            Sekunde = DateAndTime.Second(DateAndTime.Now)
                            count = 0
                            Wartezeit = 3
                            Dim pwcount As Integer
                            pwcount = 0
                            ' Waits for the password reply until more than Wartezeit changes of
                            ' the wall-clock second have passed, GlbAnzahl bytes have arrived, or
                            ' an exception reply (bit 0x80 in the function byte) is seen. The
                            ' result is only logged.
                            Do While PwReadyToGo = False
                                Sleep(1)
                                If Sekunde <> DateAndTime.Second(DateAndTime.Now) Then
                                    count += 1
                                    Sekunde = DateAndTime.Second(DateAndTime.Now)
                                    If count > Wartezeit Then
                                        PwReadyToGo = True
                                    End If
                                End If
                                If pwcount >= GlbAnzahl Then
                                    PwReadyToGo = True
                                End If
                                If pwcount = 9 Then
                                    If Data(7) And &H80 Then
                                        PwReadyToGo = True
                                    End If
                                End If
                                If stream.DataAvailable Then
                                    Dim br As Int32
                                    br = stream.Read(Data, pwcount, Data.Length - pwcount)
                                    pwcount = pwcount + br
                                End If
                            Loop
                            ' A reply with bit 0x80 set in the function byte is reported as a
                            ' password error, but the job still goes on.
                            If pwcount > 0 Then
                                Try
                                    If DebugMode Then
                                        Dim dbuytas As String
                                        dbuytas = "PW<- "
                                        For z = 0 To pwcount - 1
                                            dbuytas = dbuytas & Hex(Data(z)) & ";"
                                        Next
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, dbuytas, -2S, MyArray)
                                    End If
                                    If (Data(7) And &H80) Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PW ERROR FROM PLC", -2S, MyArray)
                                Catch ex As Exception
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error debug " & ex.ToString, -2S, MyArray)
                                End Try
                            End If

                            Try
                                System.Array.Clear(Data, 0, 1024)
                            Catch ex As Exception
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error Dataclear " & ex.ToString, -2S, MyArray)
                            End Try

                        Catch ex As Exception
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error sending PW getsream " & ex.ToString, -2S, MyArray)
                        End Try
                    End If
                End If

                ' The base reply wait is 2 s for writes and 3 s for reads.
                If gAuftrag.Auftragstyp = 3 Then
                    Wartezeit = 2
                Else
                    Wartezeit = 3
                End If

                ' For a hot-linked station with its own Latenz, the wait is the larger of its
                ' Latenz and the target's. Without one, Fehlertoleranz is added when it is above
                ' 1, e.g. read 3 + 3 = 6 s. A direct station uses the larger of the base wait and
                ' its Latenz.
                If GroesserStation <> gAuftrag.Station Then
                    'wir haben einen Hot link
                    If Verbindung(GroesserStation).Latenz > 0 Then
                        Wartezeit = Verbindung(GroesserStation).Latenz
                        If Verbindung(gAuftrag.Station).Latenz > Wartezeit Then
                            Wartezeit = Verbindung(gAuftrag.Station).Latenz
                        End If
                    Else
                        If Fehlertoleranz > 1 Then
                            Wartezeit = Wartezeit + Fehlertoleranz
                        End If
                    End If
                Else
                    If Verbindung(gAuftrag.Station).Latenz > Wartezeit Then
                        Wartezeit = Verbindung(gAuftrag.Station).Latenz
                    End If
                End If

                ' The wait is clamped to at least one second.
                If Wartezeit < 1 Then Wartezeit = 1

                iStation = gAuftrag.Anzahl * 16
                Select Case gAuftrag.Auftragstyp
                    Case 2  'Leseauftrag
                        err = 7
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R[" & SK_Adresse(gAuftrag.Station) & ":" & Verbindung(gAuftrag.Station).UNIT_ID.ToString & "] " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " " & gAuftrag.GlobalName & " , Latenz=" & Wartezeit.ToString & " sec.", 0S, MyArray)
                        ' The request is built for GroesserStation, so the unit id comes from the
                        ' requested station even when the socket belongs to the hot-link target.
                        viLen = Leseauftrag(GroesserStation, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Data)
                    Case 3  'Schreibauftrag
                        err = 8
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " " & gAuftrag.GlobalName, 0S, MyArray)
                        viLen = schreibauftrag(GroesserStation, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl, Data)
                        ' Values are placed after the header that schreibauftrag built. A coil
                        ' write puts &HFF,&H00 (on) or &H00,&H00 (off) in bytes 10-11, the Modbus
                        ' single-coil encoding.
                        err = 9
                        'bereit für Dateneingabe
                        If gAuftrag.Datenbereich = 20 Then
                            If MyArray(30) = 0 Then
                                Data(11 - 1) = 0
                                Data(11) = 0
                            Else
                                Data(11 - 1) = &HFF
                                Data(11) = 0
                            End If
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Writing Bit " & MyArray(30).ToString, 0S, MyArray)
                        Else
                            ' Byte writes go into byte 13 as the single data byte of a
                            ' multiple-coil request. Word writes go as big-endian pairs from byte
                            ' 13, e.g. value &H1234 gives bytes 13 = &H12 and 14 = &H34.
                            Select Case gAuftrag.VarTyp
                                Case 1 'bool
                                    If MyArray(30) = 0 Then
                                        Data(11 - 1) = 0
                                        Data(11) = 0
                                    Else
                                        Data(11 - 1) = &HFF
                                        Data(11) = 0
                                    End If
                                Case 2 'byte
                                    Data(13) = Convert.ToByte(MyArray(30))
                                Case Else 'integer und word
                                    ' A single-register write in area 22 carries its value in
                                    ' bytes 10-11 instead of the multi-register payload.
                                    If gAuftrag.Anzahl = 1 And gAuftrag.Datenbereich = 22 Then 'Silobefuellsteuerung
                                        Call I2B(MyArray(30), Data(11), Data(10))
                                    Else
                                        ' I2B returns the low byte first, so passing (14+k, 13+k)
                                        ' as (low, high) puts the high byte first on the wire, as
                                        ' Modbus expects.
                                        For z = 1 To gAuftrag.Anzahl
                                            Call I2B(MyArray(30 + z - 1), Data(14 + (z - 1) * 2), Data(13 + (z - 1) * 2))
                                        Next
                                    End If
                            End Select
                        End If
                End Select

                err = 10
                If DebugMode Then
                    Dim dbuyta As String
                    dbuyta = "-> "
                    For z = 1 To viLen
                        dbuyta = dbuyta & Hex(Data(z - 1)) & ";"
                    Next
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, dbuyta, -2S, MyArray)
                End If

                err = 11
                Try
                    ' A send failure retries the full connect path from StartVorgang. When retries
                    ' are exhausted the socket is set back to state 1, which forces a reconnect on
                    ' the next job, and code 10109 is reported.
                    stream.Write(Data, 0, viLen)
                Catch ex As Exception
                    If Wiederholung < Fehlertoleranz Then
                        Wiederholung += 1
                        If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ERR WRITING STREAM repeat " & (Wiederholung).ToString, 0S, MyArray)
                        Sleep(40)
                        GoTo StartVorgang
                    Else
                        SK_Status(gAuftrag.Station) = 1
                        FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2
                        FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                        'Avoid DB overflow
                        If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                        SendErrorChanges(GroesserStation)
                        IsRunning = False
                        Ergebnis = ""
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot send to socket at " & sServerAdresse & ErrText, 10109S, MyArray)
                        Exit Sub
                    End If
                End Try

                err = 12
                ' Bytes 0..1024 are cleared so bytes left from the request cannot be read as reply
                ' fields before the reply overwrites them.
                For iz = 0 To 1024
                    Data(iz) = 0
                Next

                Dim iGelesen As Integer
                iGelesen = 0
                Dim Text As String = ""
                Dim xl As Short = 0

                err = 12

                err = 13
                iGelesen = 0

                'Sleep
                Dim ReadyToGo As Boolean
                ' The wait counts changes of the wall-clock second, not elapsed milliseconds. With
                ' Wartezeit 3 the loop ends on the fourth change, i.e. after 3 to 4 seconds,
                ' unless the reply completes earlier.
                Sekunde = DateAndTime.Second(DateAndTime.Now)
                count = 0
                ReadyToGo = False
                ' The loop also stops when GlbAnzahl bytes have arrived, or, once the 9-byte
                ' header is in, on an exception reply or when 9 + the byte count in Data(8) bytes
                ' are there. For example a read of 2 registers is complete at 9 + 4 = 13 bytes.
                Do While ReadyToGo = False
                    Sleep(1)
                    If Sekunde <> DateAndTime.Second(DateAndTime.Now) Then
                        count += 1
                        Sekunde = DateAndTime.Second(DateAndTime.Now)
                        If count > Wartezeit Then
                            ReadyToGo = True
                        End If
                    End If
                    If xl >= GlbAnzahl Then
                        ReadyToGo = True
                    End If

                    If xl >= 9 Then
                        If Data(7) And &H80 Then
                            ReadyToGo = True
                        ElseIf xl >= (9 + Data(8)) Then
                            ReadyToGo = True
                        End If
                    End If

                    If stream.DataAvailable Then
                        Dim xill As Integer
                        ' One byte is left free at the end of Data in each read.
                        xill = Data.Length - xl - 1
                        iGelesen = stream.Read(Data, xl, xill)
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "read Datastream  at offset=" & xl.ToString & " Count=" & iGelesen.ToString, 0S, MyArray)
                        xl = xl + iGelesen
                    End If
                Loop

                err = 14
                stream = Nothing

                ' Any received bytes count as a response, and the last-job timestamp is set for
                ' both the requested and the hot-link station.
                If xl > 0 Then
                    err = 15
                    'Error Status reset
                    FehlerStation(GroesserStation).Timestamp_LetzterAuftrag = Date.Now
                    FehlerStation(gAuftrag.Station).Timestamp_LetzterAuftrag = Date.Now

                    If DebugMode Then
                        Text = "[" & xl.ToString & ":" & GlbAnzahl.ToString & "] <- "
                        For z = 0 To (xl - 1)
                            Text = Text & Hex(Data(z)) & ";"
                        Next z
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Text, -2S, MyArray)
                    End If

                    'Check if Data.(8)=1?
                    If Data(7) And &H80 Then
                        ' An exception reply (function byte with bit 0x80) completes nothing: the
                        ' count is set to 0 and the exception code from Data(8) is reported with
                        ' code 10000 + err. Ergebnis is not cleared on this path.
                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        IsRunning = False
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "error plc at (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") = " & Hex(Data(8)), 10000S + err, MyArray)
                        Exit Sub
                    End If

                    ' The reply is only accepted if its transaction byte matches the request,
                    ' which rejects late answers to earlier requests.
                    If Data(1) = RefNR Then

                        Dim StatusBackup As Integer
                        StatusBackup = FehlerStation(GroesserStation).Status
                        ' A good reply overwrites all status bits with 1. Only an actual change is
                        ' posted to the host, so repeated successes cause no callbacks.
                        FehlerStation(GroesserStation).Status = &H1
                        If StatusBackup <> FehlerStation(GroesserStation).Status Then
                            SendErrorChanges(GroesserStation)
                        End If

                        'Kontrolliegen ob Word, Bool, Byte, rohdaten, MyArray dat(3) zeigt antwort
                        If (Data(7) = &H2) Or (Data(7) = &H1) Then
                            'handelt es sich um ein Input Register
                            Dim ByteZaehler As Integer
                            ' Coil and discrete-input replies give a bitmap. One byte goes
                            ' straight to MyArray(30); longer maps are packed two bytes per value,
                            ' low byte first, e.g. bytes &H05,&H01 give &H0105.
                            ByteZaehler = Data(8)
                            If DebugMode Then

                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Input Dicretes " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  " & Data(7).ToString & " " & Data(8).ToString, 0S, MyArray)

                            End If
                            MyArray(25) = gAuftrag.Anzahl

                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            If ByteZaehler = 1 Then
                                MyArray(30) = Data(9) 'Response(8)
                            Else
                                For z = 9 To 9 + ByteZaehler - 1 Step 2
                                    Dim p2, p1 As Byte
                                    p1 = 0
                                    p2 = 0
                                    p1 = Data(z)
                                    p2 = Data(z + 1)
                                    MyArray(30 + iIndex) = B2I(p2, p1)
                                    iIndex = iIndex + 1
                                Next
                            End If

                            IsRunning = False
                            Ergebnis = ""
                            err = 16
                            If DebugMode Then
                                Zeit3 = Environment.TickCount
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  Value=" & MyArray(30).ToString, 0S, MyArray)
                            End If
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        End If

                        ' Register replies (functions 3 and 4) are decoded as big-endian words
                        ' from byte 9 on, e.g. &H12,&H34 gives 4660. Decoding stops at the end of
                        ' MyArray.
                        If Data(7) = 3 Or Data(7) = 4 Then
                            err = 17
                            MyArray(25) = gAuftrag.Anzahl
                            MyArray(13) = gAuftrag.GR
                            MyArray(14) = gAuftrag.PV
                            ' For byte-type jobs the high byte of the first register is zeroed, so
                            ' only its low byte is delivered.
                            If gAuftrag.VarTyp = 2 Then Data(9) = 0 'byte
                            IsRunning = False
                            Ergebnis = ""
                            iIndex = 0
                            For z = 9 To (xl - 1) Step 2
                                If 30 + iIndex > UBound(MyArray) Then Exit For
                                MyArray(30 + iIndex) = B2I(Data(z), Data(z + 1)) 'Response(8)
                                iIndex = iIndex + 1
                            Next z
                            If DebugMode Then
                                Zeit3 = Environment.TickCount
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit0) / 1000).ToString, 0S, MyArray)
                            End If
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                            Exit Sub
                        End If
                        ' Replies to writes (functions 5, 6, 15, 16) carry no values, so
                        ' completion just echoes GR/PV and the requested count.
                        err = 18
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV

                        'ok
                        MyArray(25) = gAuftrag.Anzahl 'Anzahl
                        IsRunning = False
                        Ergebnis = ""
                        If DebugMode Then
                            Zeit3 = Environment.TickCount
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " " & gAuftrag.VarTyp.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ok.  dt=" & ((Zeit3 - Zeit0) / 1000).ToString, 0S, MyArray)
                        End If

                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub

                    Else
                        ' Wiederholung
                        If Wiederholung < Fehlertoleranz Then
                            ' A wrong transaction byte resends on the same connection after 200 ms
                            ' with a new transaction number. LoopWiederholung drains the stream
                            ' first, which discards the stray reply.
                            Wiederholung += 1
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") REFNR Wrong repeat:" & (Wiederholung).ToString, 0S, MyArray)
                            Sleep(200)
                            GoTo LoopWiederholung
                        Else
                            'Save State Connection
                            FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2

                            FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                            'Avoid DB overflow
                            If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                            SendErrorChanges(GroesserStation)

                            IsRunning = False
                            Ergebnis = ""
                            ' Only a direct station is demoted to state 1 here, which forces a
                            ' reconnect next time; a hot-link target keeps its connection for the
                            ' other stations sharing it.
                            If gAuftrag.Station = GroesserStation Then SK_Status(gAuftrag.Station) = 1
                            err = 155
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no response ", 10000S + err, MyArray)
                            MyArray(25) = 0 'Anzahl
                            Exit Sub
                        End If
                    End If

                Else 'xl=0

                    ' An empty read reply is resent after 100 ms up to Fehlertoleranz times, then
                    ' reported with code 10055.
                    If gAuftrag.Auftragstyp = 2 Then
                        'wiederholung
                        If Wiederholung < Fehlertoleranz Then
                            Wiederholung += 1
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Wiederh." & (Wiederholung).ToString, 0S, MyArray)
                            End If
                            Sleep(100)
                            GoTo LoopWiederholung
                        Else
                            'Save State Connection
                            FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2

                            FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                            'Avoid DB overflow
                            If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                            SendErrorChanges(GroesserStation)

                            IsRunning = False
                            Ergebnis = ""
                            If gAuftrag.Station = GroesserStation Then SK_Status(gAuftrag.Station) = 1
                            err = 55
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no response ", 10000S + err, MyArray)
                            MyArray(25) = 0 'Anzahl
                            Exit Sub
                        End If

                    End If

                    ' An empty write reply is resent after 30 ms until Fehlertoleranz is reached,
                    ' then reported with code 10019.
                    If gAuftrag.Auftragstyp = 3 Then
                        err = 19
                        If Wiederholung >= Fehlertoleranz Then
                            'Save State Connection
                            FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2

                            FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
                            'Avoid DB overflow
                            If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
                            If gAuftrag.Station = GroesserStation Then SK_Status(gAuftrag.Station) = 1
                            SendErrorChanges(GroesserStation)

                            IsRunning = False
                            Ergebnis = ""
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no response ", 10000S + err, MyArray)
                            MyArray(25) = 0 'Anzahl
                            Exit Sub

                        Else
                            'wiederholung
                            Wiederholung += 1
                            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Wiederh." & (Wiederholung).ToString, 0S, MyArray)
                            Sleep(30)
                            GoTo LoopWiederholung
                        End If
                    End If
                End If
            Else
                ' No connection at this point; the job ends with 10000 + err and the count set to
                ' 0 without a completion callback.
                IsRunning = False
                Ergebnis = ""
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "no response ", 10000S + err, MyArray)
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, m_AuftragNR.ToString & " (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") Error Verbindung", 0S, MyArray)

                MyArray(25) = 0 'Anzahl
                Exit Sub
            End If

            err = 19

        Catch ex As Exception
            ' Any unexpected exception is recorded as a communication failure for the requested
            ' station and reported with 9000 + the current stage number.
            IsRunning = False
            Ergebnis = ""

            'Save State Connection
            FehlerStation(GroesserStation).Status = FehlerStation(GroesserStation).Status Or 2
            FehlerStation(GroesserStation).Anzahl = FehlerStation(GroesserStation).Anzahl + 1
            'Avoid DB overflow
            If FehlerStation(GroesserStation).Anzahl > 32000 Then FehlerStation(GroesserStation).Anzahl = 10
            SendErrorChanges(GroesserStation)

            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, err.ToString & " " & ex.ToString, 9000S + err, MyArray)
            Exit Sub
        End Try
        IsRunning = False
        Ergebnis = ""
    End Sub

    ''' <summary>
    ''' Joins two bytes into a signed 16-bit value with Byte1 as the high byte, e.g. B2I(&amp;H12,
    ''' &amp;H34) = 4660 and B2I(&amp;HFF, &amp;HFE) = -2. This follows from placing Byte2 first in
    ''' the buffer read by BitConverter on a little-endian machine.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim bBuffer(2) As Byte
        bBuffer(0) = Byte2
        bBuffer(1) = Byte1
        B2I = BitConverter.ToInt16(bBuffer, 0)
    End Function

    ''' <summary>
    ''' Splits an Integer into its two lowest bytes, low byte first; higher bytes are dropped.
    ''' Callers pass (low, high) targets so that Modbus fields come out big-endian, e.g. 600 gives
    ''' Daten(8) = 2 and Daten(9) = &amp;H58.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Integer, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim bWert(2) As Byte
            bWert = BitConverter.GetBytes(iWert)
            bWert1 = bWert(0)
            bWert2 = bWert(1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 16-bit form of L2B, with the low byte in bWert1 and the high byte in bWert2; used for
    ''' register values and the header length field.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim bWert(2) As Byte
            bWert = BitConverter.GetBytes(iWert)
            bWert1 = bWert(0)
            bWert2 = bWert(1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 12-byte Modbus TCP read request in Daten and sets GlbAnzahl to the expected reply
    ''' length. The MBAP header takes bytes 0-6 (transaction, protocol 0, length 6, unit id). Byte 7
    ''' holds the function, 8-9 the start address and 10-11 the quantity. The start address is the
    ''' job offset shifted by an area-specific base. It always returns 12.
    ''' </summary>
    Private Function Leseauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Integer, ByVal anzahl As Short, ByRef Daten() As Byte) As Short
        ' The transaction byte runs 1..255 then 0. Only this byte of the two-byte transaction id
        ' varies; byte 0 stays 0.
        RefNR += 1
        If RefNR > 255 Then RefNR = 0
        Daten(0) = 0
        Daten(1) = RefNR
        Daten(2) = 0
        Daten(3) = 0
        Daten(4) = 0
        Daten(5) = 6

        ' The unit id comes from the INI only for stations with an address there; otherwise it is
        ' 1.
        If Trim(Verbindung(Stationnr).StationName) <> "" Then
            Daten(6) = Verbindung(Stationnr).UNIT_ID
        Else
            Daten(6) = 1
        End If

        ' Bool and byte types read coils (function 1); every other type reads holding registers
        ' (function 3). Areas 10-12 and 20/21 override this below.
        Select Case (gAuftrag.VarTyp)
            Case 1, 2
                Daten(7) = 1 'read input commands
            Case Else
                Daten(7) = 3 'MODBUS read Holdingcontact
        End Select

        Dim OffsetBefore As Integer
        OffsetBefore = Offset
        ' Each data area maps to a register base. For example area 0 offset 300 maps to 812, area
        ' 0 offset 600 to 600 + 24576 - 512 = 24664, and area 1 offset 10 to 522. Offsets of 1276
        ' or more in areas 0, 1 and 4 are not shifted.
        Select Case DBNR
            Case 0 'DB Ausgänge
                If (OffsetBefore < 256) Then Offset = Offset + 0
                If (OffsetBefore > 255 And OffsetBefore < 512) Then Offset = Offset + 512
                If (OffsetBefore > 511 And OffsetBefore < 1276) Then Offset = Offset + 24576 - 512
            Case 1 'DB Eingänge
                If (OffsetBefore < 256) Then Offset = Offset + 512
                If (OffsetBefore > 255 And OffsetBefore < 512) Then Offset = Offset + 0
                If (OffsetBefore > 511 And OffsetBefore < 1276) Then Offset = Offset + 28672 - 512
            Case 2 'DB Merker Out
                Offset = Offset + 768
            Case 3 'DB Merker In
                Offset = Offset + 256
            Case 4 'DB Merker OUT ANTWORT
                If (OffsetBefore < 256) Then Offset = Offset + 0
                If (OffsetBefore > 255 And OffsetBefore < 512) Then Offset = Offset + 512
                If (OffsetBefore > 511 And OffsetBefore < 1276) Then Offset = Offset + 24576 - 512
            Case 5 'TeL Daten
                Offset = Offset + 1024
            Case 6 'Teil Daten
            Case 22 'Teil Daten
            Case 7 'Text
                Offset = Offset + 12288
            Case 8
                Offset = Offset + 30000
            Case 9
                Offset = Offset + 40000
            Case 10
                Daten(7) = 4
            Case 11
                Daten(7) = 4
                Offset = Offset + 30000
            Case 12
                Daten(7) = 4
                Offset = Offset + 40000
            ' Area 20 reads coils and area 21 discrete inputs. The quantity is a bit count derived
            ' from the type: words 16, reals 32, type 0/6 16 per value.
            Case 20 'Einzelbit Daten
                Daten(7) = 1
                Dim aa As Integer
                Select Case (gAuftrag.VarTyp)
                    Case 0, 6
                        aa = anzahl * 16
                    Case 1
                        aa = 1
                    Case 2
                        aa = 8
                    Case 3, 7 'word
                        aa = 16
                    Case 4, 5 'Real
                        aa = 32
                    Case Else
                        aa = 1
                End Select
                L2B(Offset, Daten(9), Daten(8))
                L2B(aa, Daten(11), Daten(10))
                ' The expected reply is the 9-byte header plus one byte per 8 bits, e.g. 16 bits
                ' gives 11 bytes. A single bit expects 10.
                If aa = 1 Then
                    GlbAnzahl = 10
                Else
                    GlbAnzahl = 9 + aa \ 8
                End If
                Return 12
            Case 21 'Input Daten
                Daten(7) = 2
                Dim aa As Integer
                Select Case (gAuftrag.VarTyp)
                    Case 0, 6
                        aa = anzahl * 16
                    Case 1
                        aa = 1
                    Case 2
                        aa = 8
                    Case 3, 7 'word
                        aa = 16
                    Case 4, 5 'Real
                        aa = 32
                    Case Else
                        aa = 1
                End Select
                L2B(Offset, Daten(9), Daten(8))
                L2B(aa, Daten(11), Daten(10))
                If aa = 1 Then
                    GlbAnzahl = 10
                Else
                    GlbAnzahl = 9 + aa \ 8
                End If
                Return 12
        End Select

        ' For the other areas the quantity is the number of registers; the expected reply is 9 + 2
        ' bytes per register, e.g. 4 registers expect 17 bytes.
        L2B(Offset, Daten(9), Daten(8))
        ' Bool reads ask for 1 coil and byte reads for 8 coils, regardless of the job count.
        If (anzahl < 256) Then
            Select Case (gAuftrag.VarTyp)
                Case 1
                    GlbAnzahl = 8 + anzahl * 2
                    Daten(10) = 0
                    Daten(11) = 1
                Case 2
                    GlbAnzahl = 8 + anzahl * 2
                    Daten(10) = 0
                    Daten(11) = 8 'anzahl
                Case Else
                    GlbAnzahl = 9 + anzahl * 2
                    Daten(10) = 0
                    Daten(11) = anzahl
            End Select
            If gAuftrag.Datenbereich = 20 Then
                Daten(7) = 1
                Daten(10) = 0
                Daten(11) = 1
                GlbAnzahl = 10
            End If
            If gAuftrag.Datenbereich = 21 Then
                Daten(7) = 2
                Daten(10) = 0
                Daten(11) = 1
                GlbAnzahl = 10
            End If
        ElseIf anzahl = 256 Then
            Daten(10) = 1
            Daten(11) = 1
            GlbAnzahl = 9 + anzahl * 2
        End If
        Return 12
    End Function

    ''' <summary>
    ''' Builds a Modbus TCP write request header in Daten and returns the frame length to send. The
    ''' caller fills in the value bytes afterwards. Bool writes become function 5 (single coil),
    ''' byte writes function 15 (8 coils), a single value in area 22 function 6 (single register),
    ''' and everything else function 16 (multiple registers). On an exception it reports 8000 plus
    ''' the step counter Err and returns 0.
    ''' </summary>
    Private Function schreibauftrag(ByVal Stationnr As Short, ByVal DBNR As Short, ByVal Offset As Integer, ByVal anzahl As Short, ByRef Daten() As Byte) As Short
        Dim anzahl2 As Integer
        Dim Text As String
        Dim MPIOFFSET As Integer
        Dim Err As Integer

        Try
            ' Payload size in bytes, two per register, e.g. 3 registers give 6.
            anzahl2 = anzahl * 2
            Err += 1
            RefNR = RefNR + 1
            If RefNR > 255 Then RefNR = 0

            Err += 1
            Daten(0) = 0
            Daten(1) = RefNR
            Daten(2) = 0
            Daten(3) = 0
            Err += 1

            ' The MBAP length counts unit id onward. Function 16 with 3 registers gives 6 + 7 =
            ' 13, i.e. unit, function, address 2, quantity 2, byte count 1 and 6 data bytes.
            ' Function 15 with one data byte gives 8 and function 5/6 gives 6.
            Select Case (gAuftrag.VarTyp)
                Case 1
                    Daten(4) = 0
                    Daten(5) = 6
                Case 2
                    anzahl2 = 1
                    Text = Right("0000" & Hex(anzahl2 + 7), 4)
                    Daten(4) = 0
                    Daten(5) = 8
                Case Else
                    ' A single register in area 22 uses function 6, whose MBAP length is always 6.
                    If (DBNR = 22 And anzahl = 1) Then 'Silo Befüllsteuerung
                        Call I2B(6, Daten(5), Daten(4))
                    Else
                        Call I2B(anzahl2 + 7, Daten(5), Daten(4))
                    End If
            End Select

            Err += 1
            If Trim(Verbindung(Stationnr).StationName) <> "" Then
                Daten(6) = Verbindung(Stationnr).UNIT_ID
            Else
                Daten(6) = 1
            End If

            Err += 1

            Select Case (gAuftrag.VarTyp)
                Case 1
                    Daten(7) = 5
                Case 2
                    Daten(7) = 15
                Case Else
                    If (DBNR = 22 And anzahl = 1) Then
                        Daten(7) = &H6 ' Single Write Register
                    Else
                        Daten(7) = &H10 'write holdingregister
                    End If
            End Select

            Err += 1

            ' The write address bases differ from the read ones in several areas (e.g. area 2 adds
            ' 256 here but 768 for reads), so the same area and offset can address different
            ' registers for reading and writing.
            MPIOFFSET = Offset
            Err += 1
            ' Bereich in grobe Unterteilung
            Select Case DBNR
                Case 0 'DB Ausgänge
                    If (MPIOFFSET < 256) Then Offset = Offset + 0
                    If (MPIOFFSET > 255 And MPIOFFSET < 512) Then Offset = Offset + 0
                    If (MPIOFFSET > 511 And MPIOFFSET < 1276) Then Offset = Offset + 24576 - 512
                Case 1 'DB Eingänge
                    If (MPIOFFSET < 256) Then Offset = Offset + 512
                    If (MPIOFFSET > 255 And MPIOFFSET < 512) Then Offset = Offset + 0
                    If (MPIOFFSET > 511 And MPIOFFSET < 1276) Then Offset = Offset + 28672 - 512
                Case 2 'DB Merker Out
                    Offset = Offset + 256
                Case 3 'DB Merker In
                    Offset = Offset + 256
                Case 4 'DB Merker OUT
                    If (MPIOFFSET < 256) Then Offset = Offset + 0
                    If (MPIOFFSET > 255 And MPIOFFSET < 512) Then Offset = Offset + 256
                    If (MPIOFFSET > 511 And MPIOFFSET < 1276) Then Offset = Offset + 28672 - 512
                Case 5 'Teil Daten
                    Offset = Offset + 1024
                Case 6
                Case 22 'Teil Daten
                Case 7 'Zeit
                    Offset = Offset + 12288
                Case 8
                    Offset = Offset + 30000
                Case 9
                    Offset = Offset + 40000
                Case 10
                Case 11
                    Offset = Offset + 30000
                Case 12
                    Offset = Offset + 40000
            End Select

            Err += 1

            ' The start address goes into bytes 8-9 big-endian; GlbAnzahl 12 expects the standard
            ' 12-byte echo of a write.
            L2B(Offset, Daten(9), Daten(8)) 'offset
            GlbAnzahl = 12
            ' Area 20 is always a single-coil write (function 5) of 12 bytes; GoforGold puts the
            ' coil value into bytes 10-11.
            If (DBNR = 20) Then
                'Single Bit
                Daten(7) = 5
                Return 12
            End If

            Select Case DBNR
                Case 1
                Case 2
                Case Else
                    ' A single-register write in area 22 ends after the address; GoforGold puts
                    ' the value into bytes 10-11.
                    If anzahl = 1 And DBNR = 22 Then 'silo beffüllsteuerung
                        Return 12
                    End If
            End Select

            Err += 1
            ' Bool writes return 12 bytes; bytes 10-11 are then overwritten with the coil value by
            ' GoforGold.
            Select Case (gAuftrag.VarTyp)
                Case 1
                    Daten(10) = 0
                    Daten(11) = 1
                    Daten(12) = anzahl2
                    Return 12
                Case 2
                    Daten(10) = 0
                    Daten(11) = 8
                    Daten(12) = anzahl2
                    Return 12 + 2
                Case Else
                    ' Quantity and byte count for a multi-register write; the frame is 13 header
                    ' bytes plus the payload, e.g. 3 registers give 13 + 6 = 19.
                    Daten(10) = 0
                    Daten(11) = anzahl
                    Daten(12) = anzahl2 'Number of Bytes to write, yes 2 bytes =1 word
                    Return 12 + 1 + anzahl2
            End Select
        Catch ex As Exception
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write-ERR " & ex.ToString, 8000S + Err, MyArray)
        End Try

    End Function

    ''' <summary>
    ''' Posts the station's current Status and failure counter to the host as synthetic read results
    ''' (type 2, count 1, value in index 30), using the GR/PV that the error-status and error-count
    ''' jobs registered. Nothing is sent for a side that has not been registered.
    ''' </summary>
    Private Sub SendErrorChanges(ByVal Station As Integer)
        Dim dMyArray(300) As Short

        dMyArray(1) = 2
        dMyArray(22) = Station
        dMyArray(25) = 1
        dMyArray(25) = 1

        If FehlerStation(Station).Status_active = True Then
            dMyArray(13) = FehlerStation(Station).GR_Status
            dMyArray(14) = FehlerStation(Station).PV_Status
            dMyArray(30) = FehlerStation(Station).Status
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, dMyArray)
        End If

        If FehlerStation(Station).Counter_active = True Then
            dMyArray(13) = FehlerStation(Station).GR_Counter
            dMyArray(14) = FehlerStation(Station).PV_counter
            dMyArray(30) = FehlerStation(Station).Anzahl
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, dMyArray)
        End If
    End Sub

    ''' <summary>
    ''' Blocks the calling thread; every retry and wait in GoforGold uses it, so the host is blocked
    ''' for the whole job.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Lets the Windows Forms message loop process pending messages.
    ''' </summary>
    Public Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    'Function ping gemäss coddeproject code so weit wie möglich.
    Private Function PingStation(ByVal ipAddr As String) As Boolean
        ' Sends one ICMP echo request (type 8) over a raw socket and waits up to 200 ms (500 ms on
        ' Windows CE) for any reply. It returns True only if the source address in the reply
        ' matches ipAddr, or if a SocketException occurs, so ping errors do not block connecting.
        ' A timeout returns False; a non-matching reply or other exception ends with the default
        ' False.
        Dim msgArray(15) As Byte
        Dim timerInterval As Integer
        ' Socket.Select takes microseconds, so 200000 means 0.2 s; the earlier assignment is
        ' overwritten.
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            timerInterval = 500000  '500 ms
        Else
            timerInterval = 100000   '0.1 sekunde
            timerInterval = 200000  '0.2 sekunde
        End If
        Dim sentPackets As Integer

        Dim receiveBuffer(240) As Byte
        Dim receivedBytes As Integer


        'We are getting icmp-echo-reply
        Dim pingTo As IPEndPoint
        Dim validate As String
        Dim pingSocket As Socket

        'Our msg array (icmp-echo-request)
        msgArray(0) = 8
        msgArray(1) = 0
        msgArray(2) = &HF7
        msgArray(3) = &HFF
        msgArray(4) = &H0
        msgArray(5) = 0
        msgArray(6) = 0
        msgArray(7) = 0
        msgArray(8) = 0
        msgArray(9) = 0
        msgArray(10) = 0
        msgArray(11) = 0
        msgArray(12) = 0
        msgArray(13) = 0
        msgArray(14) = 0
        msgArray(15) = 0

        Try
            Dim readList As Collections.ArrayList
            readList = New Collections.ArrayList()
            ' The port in the endpoint is only needed by SendTo; ICMP itself carries no port.
            pingTo = New IPEndPoint(IPAddress.Parse(ipAddr), 7)
            pingSocket = New Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp)

            readList.Add(pingSocket)

            'We want to send 16 bytes (icmp-echo request)
            sentPackets = pingSocket.SendTo(msgArray, msgArray.GetLength(0), SocketFlags.None, pingTo)

            'Limit the time
            Socket.Select(readList, Nothing, Nothing, timerInterval)

            ' Select leaves the socket in readList only if data arrived within the timeout.
            If (readList.Count > 0) Then
                receivedBytes = pingSocket.Receive(receiveBuffer, 240, SocketFlags.None)

                pingSocket.Close()
                pingSocket = Nothing
                ' A raw ICMP receive includes the IPv4 header, whose bytes 12-15 are the sender's
                ' address. At least 24 bytes (20 header plus the echo header) are required before
                ' comparing it as dotted text with the target.
                If (receivedBytes >= 24) Then
                    validate = receiveBuffer(12).ToString + "." + receiveBuffer(13).ToString & "." & receiveBuffer(14).ToString & "." & receiveBuffer(15).ToString
                    If validate = ipAddr Then
                        'The computer is alive
                        Return (True)
                    End If
                End If
            Else
                pingSocket.Close()
                pingSocket = Nothing
                Return (False)
            End If

        Catch ex As SocketException
            ' A socket error, for example when raw sockets cannot be opened, is treated as
            ' reachable, so the connect attempt still happens.
            Return (True)
        Catch ex As Exception
            MsgBox("allgemein=" & ex.ToString)
        Finally
            If pingSocket IsNot Nothing Then pingSocket.Close()
        End Try

    End Function
End Class
