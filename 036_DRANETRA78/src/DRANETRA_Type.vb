' Runs a TCP driver that exchanges framed read and write requests with numbered stations on behalf
' of a host, which calls it through the Schnittstellen interface and gets results back through the
' HostCallBack object. DRANETRA_INIT reads station addresses from an INI file beside the assembly
' and starts the background thread Event_Bearbeiten. DRANETRA_Auftrag copies each host job into
' gAuftrag and answers status pseudo-variables locally. Other jobs go to GoForGold, which
' connects, registers the job's ID in the station's Hashtable and sends a request. Replies are
' decoded by Auswertung, called from GoForGold and from the thread, which also reconnects closed
' or silent stations. Both paths share SK, the per-station Hashtables, MyArray and FehlerStation,
' so HostCallBack must be set before DRANETRA_INIT and DRANETRA_Beenden ends the thread.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' One instance keeps a connection slot for each station number 0..256 and holds exactly one
''' current job, gAuftrag, at a time.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Host callback that receives DRANETRA_Fehler and DRANETRA_AuftragFertig; every reporting path
    ''' calls it directly, so it must be assigned before a debug-mode DRANETRA_INIT and before the
    ''' first job.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    Const Version As String = "V1.0.3 RAYONIC ETHERNET"

#Region "Variablen"
    ''' <summary>
    ''' Result block of 301 words handed to the host callbacks: index 13 = GR, 14 = PV, 25 = word
    ''' count, data words from 30 on; the host-call path and the receive thread both write into it.
    ''' </summary>
    Private MyArray(300) As Short

    ''' <summary>
    ''' Job number of the most recent DRANETRA_Auftrag; Auswertung reports replies that arrive later
    ''' under this same number, whichever job they answer.
    ''' </summary>
    Private m_AuftragNR As Short
    Private m_KanalNR As Short

    ''' <summary>
    ''' Per-station status bits as used below: 1 set after a successful connect, 2 set on a connect
    ''' failure and cleared on successful completion, 8 (set by the host) skips all communication,
    ''' 16 in a written status forces a restart; Anzahl counts failures and wraps to 0 above 32000.
    ''' </summary>
    Public FehlerStation(0 To 256) As FehlerStationType
    Private FlagErrorStatusAktiv As Boolean


#End Region

    ''' <summary>
    ''' Job as copied from the host array; Daten carries up to 256 words to write and is allocated
    ''' once in New.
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
        Dim Daten() As Short
    End Structure

    ''' <summary>
    ''' fGR, fPV and fAnz keep GR, PV and count of the first normal job seen for the station, copied
    ''' only while fAnz is still 0.
    ''' </summary>
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure

    ''' <summary>
    ''' Indexed by station number, taken from iVKKDat(22) or from the INI line; Driver_Start and
    ''' Event_Bearbeiten cover 0..255, while DRANETRA_Beenden covers 0..256.
    ''' </summary>
    Public SK(0 To 256) As Socket_struct
    ''' <summary>
    ''' Status 0 means nothing is allocated (Buffer and HT may be missing), 1 means a client exists
    ''' but is not connected, 2 means connected; Driver_Station_Init moves 0 to 1 and Driver_Connect
    ''' moves 1 to 2.
    ''' </summary>
    Structure Socket_struct
        Dim SK As TcpClient
        Dim Status As Short
        Dim Adresse As String
        Dim Port As Integer

        Dim Buffer As Byte()                        'Nachricht
        ''' <summary>
        ''' Number of valid bytes in Buffer; GetBuffer appends at this position and Auswertung sets
        ''' it back to 0 once the scan reaches it.
        ''' </summary>
        Dim Bufferzeiger As Integer


        ''' <summary>
        ''' Keys are boxed Short values (gAuftrag.Offset and the Int16 ID parsed from frames); a
        ''' boxed Short never equals a boxed Integer, so any new lookup must also use Short or it
        ''' misses the entry.
        ''' </summary>
        Dim HT As Hashtable                         'in diesem Element sind die zur Station gehörigen Daten gespeichert
        Dim Sent_ID As Byte                         'Welcher Auftrag gilt aktuell für diese Station?
        ''' <summary>
        ''' GetSeconds value from the last time data arrived; Event_Bearbeiten reconnects when more
        ''' than 30 units have passed.
        ''' </summary>
        Dim Last As Long                            'Wann wurde das letzte mal eine Nachricht gesendet/empfangen
    End Structure


    ''' <summary>
    ''' GR and PV of -1 mark an ID that the station sent but that no job has claimed yet; Auswertung
    ''' forwards a record only when both are set.
    ''' </summary>
    Structure struct_Data_ID                            'in diesem Element sind die über TCP erhaltenen Pv Variablen dargestellt
        Dim ID As Integer                               '(wird als Value in die HasHTable eingetragen)
        Dim Neu_eingetroffen As Boolean                 'neue Daten fde eine OMAC-Variable eingetroffen?
        Dim GR As Integer                               'zugehöriger OMAC-Gruppenrahmen
        Dim PV As Integer                               'zugehörige OMAC-ProzessVariable
        Dim Anzahl As Integer                           'Anzahl der Worte, die von der Station zurückgekommen sind
        Dim Typ As Integer                              'zugehörige OMAC-Variablentyp
        Dim Name As String                              'zugehörige OMAC-Variablenname
        Dim Format_ID As Integer                        'GetData(): senden in Folge
        Dim Content_ID As Integer                       '(Quelle der Daten: Data, Flagfelder, Parameter, ...)
        Dim Data As Byte()                              'die zur ID gehörigen Daten
    End Structure

    Dim z1 As Int32

    Dim Ergebnis As String
    Dim gsServerName As String
    Dim gsTopicName As String
    Dim gsGlobalName As String


    Dim gAuftrag As Auftrag_Structure
    Dim RefNR As Short
    Dim GlbAnzahl As Short
    Dim DebugMode As Boolean

    Dim IsRunning As Boolean
    Dim BinNochDran As Boolean

    Dim Data(10240) As Byte
    ''' <summary>
    ''' Shared by SendBuffer and GetBuffer and reassigned on each call, so its value only belongs to
    ''' the socket fetched just before in the same method.
    ''' </summary>
    Dim stream As NetworkStream

    ''' <summary>
    ''' Runs Event_Bearbeiten; EVENT_THREAD_beenden is the stop flag it checks once per pass over
    ''' the stations.
    ''' </summary>
    Dim EVENT_THREAD As System.Threading.Thread
    Dim EVENT_THREAD_beenden As Boolean = False

    ''' <summary>
    ''' Allocates words 0..255, which the 256-word Array.Copy in DRANETRA_Auftrag and the word loop
    ''' in AuftragRausSchicken rely on.
    ''' </summary>
    Public Sub New()
        gAuftrag.Daten = New Short(255) {}
    End Sub


#Region "DRANETRA_GroupeCommand"

    Public Property HostCallBack() As SCHNITTSTELLEN.iDRANETRA_Status Implements SCHNITTSTELLEN.iDRANETRA_Type.HostCallBack
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As SCHNITTSTELLEN.iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    'hole Versionsnummer für überspielprotokoll
    Public ReadOnly Property DRANETRA_Version() As String Implements SCHNITTSTELLEN.iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property


    'DRANETRA_Init Wird vom Wissensmanager genutzt um den Treiber zu laden.
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements SCHNITTSTELLEN.iDRANETRA_Type.DRANETRA_INIT
        ' Any exception, including one from the INI parsing, lands in the Catch before
        ' Driver_Start, so the background thread is then not started.
        Try

            m_KanalNR = KanalNR
            ' Bit 0 of iVKKInit(19) turns on debug messages; each job later overrides this through
            ' iVKKDat(29).
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If

            ' iVKKInit is passed ByRef, so this 0 is handed back to the host.
            iVKKInit(9) = 0
            IsRunning = False
            BinNochDran = False

            If DebugMode = True Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
            End If


            ' The INI file is looked up in the folder of the loaded assembly module; a directory
            ' separator is appended when missing.
            Dim path1 As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
            Dim ipos As Integer

            'prüfe ob es bereits eine INI Datei gibt

            Dim OrgFileName As String
            Dim FileName As String
            Dim sSatz As String

            OrgFileName = Path.GetDirectoryName(Path1)
            '----- kein "\" serviert: wird noch angehangen
            If Not OrgFileName.EndsWith(IO.Path.DirectorySeparatorChar) Then OrgFileName &= IO.Path.DirectorySeparatorChar
            FileName = OrgFileName & "RAYONIC.INI"

            If File.Exists(FileName) = True Then
                Dim path As StreamReader = New StreamReader(FileName)
                sSatz = "1"
                ' sSatz starts as "1" only to enter the loop. Each line loses everything from
                ' "//", is split at "=" into station number and value, and only the part before
                ' ":" is stored, and only when it contains a dot; the port after ":" is not kept,
                ' since the port comes from the job's topic name. Example: "5=A.B.C.D:P // x"
                ' stores "A.B.C.D" in SK(5).Adresse.
                While sSatz IsNot Nothing
                    sSatz = path.ReadLine
                    'kommentare löschen
                    If sSatz IsNot Nothing AndAlso sSatz.Trim.Length > 0 Then

                        ipos = InStr(1, sSatz, "//")
                        If ipos > 0 Then sSatz = Left(sSatz, ipos - 1)

                        ipos = InStr(1, sSatz, "=")
                        'lies gleichheitszeichen
                        If ipos > 0 Then
                            ' Val returns 0 for non-numeric text, so such a line is stored for
                            ' station 0; a number outside 0..256 throws on SK, which ends the loop
                            ' and skips Driver_Start.
                            Dim StationsNR As Int32 = CInt(Val(Left(sSatz, ipos - 1)))
                            sSatz = Right(sSatz, Len(sSatz) - ipos)
                            'teile anschließend in adresse und port auf
                            ipos = InStr(1, sSatz, ":")

                            If ipos > 0 Then
                                Dim sAdresse As String = Left(sSatz, ipos - 1)
                                Dim iAdresse As Int32
                                iAdresse = InStr(1, sAdresse, ".")

                                If iAdresse > 0 Then
                                    SK(StationsNR).Adresse = sAdresse

                                End If
                                sSatz = Right(sSatz, Len(sSatz) - ipos)
                            Else
                                ' Without a ":", ipos is 0, so Right keeps the whole value; it
                                ' becomes the address if it contains a dot and is cleared
                                ' otherwise, and Event_Bearbeiten does not connect a station with
                                ' an empty address.
                                sSatz = Right(sSatz, Len(sSatz) - ipos)

                                ipos = InStr(1, sSatz, ".")

                                If ipos > 0 Then
                                    SK(StationsNR).Adresse = sSatz
                                Else
                                    SK(StationsNR).Adresse = ""
                                End If

                            End If
                        End If
                    End If


                End While
                path.Close()

            End If

            ' Resets station statuses and starts the background thread the first time.
            Driver_Start()

        Catch ex As Exception
            Dim strErr As String = ex.ToString
            strErr = strErr
        End Try
    End Sub

    'DRANETRA_Auftrag wird bei jeder Kanalanfrage vom Wissensmanager aufgerufen.
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements SCHNITTSTELLEN.iDRANETRA_Type.DRANETRA_Auftrag
        Try
            ' Reentrancy guard: a call arriving while another is still running returns without
            ' calling DRANETRA_AuftragFertig.
            If BinNochDran = True Then Exit Sub
            BinNochDran = True

            ' Ergebnis is only ever set to an empty string in this class, and an unset String also
            ' equals "" in VB, so this branch runs.
            If Ergebnis = "" Then

                m_AuftragNR = AuftragNR

                'Aktionen aussenrum 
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

                If iVKKDat(29) Then
                    DebugMode = True
                Else
                    DebugMode = False
                End If



                ' These names are answered locally without network traffic: type 2 returns the
                ' stored value in MyArray(30), type 3 stores iVKKDat(30).
                Select Case LCase(gAuftrag.GlobalName)
                    Case "dranetra_error_status", "status"
                        FlagErrorStatusAktiv = True

                        If gAuftrag.Auftragstyp = 2 Then
                            MyArray(30) = FehlerStation(gAuftrag.Station).Status
                        End If
                        If gAuftrag.Auftragstyp = 3 Then
                            ' Bit 16 restarts: Driver_End closes stations 1..255, Driver_Start
                            ' sets every status to 0, and Driver_Station_Init2 gives this station
                            ' a new client at status 1; other stations stay at 0, so their next
                            ' GoForGold runs Driver_Station_Init again and replaces their Buffer
                            ' and HT.
                            If (iVKKDat(30) And 16) Then
                                Driver_End()
                                Driver_Start()
                                Driver_Station_Init2(gAuftrag.Station)
                            End If

                            ' The whole written word becomes the status, so bit 16 stays set until
                            ' the host writes it cleared.
                            FehlerStation(gAuftrag.Station).Status = iVKKDat(30)
                        End If
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl

                        BinNochDran = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                    Case "dranetra_error_count"
                        If gAuftrag.Auftragstyp = 2 Then
                            MyArray(30) = FehlerStation(gAuftrag.Station).Anzahl
                        End If
                        If gAuftrag.Auftragstyp = 3 Then
                            FehlerStation(gAuftrag.Station).Anzahl = iVKKDat(30)
                        End If

                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl
                        BinNochDran = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub
                End Select

                'erst mal kopieren
                If FehlerStation(gAuftrag.Station).fAnz = 0 Then
                    FehlerStation(gAuftrag.Station).fGR = gAuftrag.GR
                    FehlerStation(gAuftrag.Station).fPV = gAuftrag.PV
                    FehlerStation(gAuftrag.Station).fAnz = gAuftrag.Anzahl
                End If
                ' With bit 8 set the job is acknowledged with GR, PV and count but nothing is
                ' sent.
                If (FehlerStation(gAuftrag.Station).Status And 8) Then
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    MyArray(25) = gAuftrag.Anzahl

                    BinNochDran = False
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Exit Sub
                End If
                ' A read copies header words 0..29; a write copies the whole host array into
                ' MyArray (301 entries) and 256 data words from index 30 into gAuftrag.Daten, so
                ' iVKKDat needs between 286 and 301 entries or the copy throws and the Catch ends
                ' the call.
                Select Case gAuftrag.Auftragstyp
                    Case 2

                        Dim i As Short
                        For i = 0 To 29
                            MyArray(i) = iVKKDat(i)
                        Next
                    Case 3
                        Dim i As Short
                        For i = 0 To UBound(iVKKDat, 1)
                            MyArray(i) = iVKKDat(i)
                        Next
                        Array.Copy(iVKKDat, 30, gAuftrag.Daten, 0, 256)
                End Select

                'starte die Bearbeitung
                GoForGold()
            End If

            BinNochDran = False

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    'DRANETRA_Beenden wird bei jedem Beenden des Wissensmanagers aufgerufen
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements SCHNITTSTELLEN.iDRANETRA_Type.DRANETRA_Beenden
        Try
            ' The thread checks the flag only at the start of its next pass over the stations.
            EVENT_THREAD_beenden = True            'Die Task für die Überwachung beenden

            ' Closes each client whose status is not 0; the statuses themselves are left
            ' unchanged.
            For i As Int16 = 0 To 256
                If SK(i).Status <> 0 Then SK(i).SK.Close()
            Next

            DebugMode = False


        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Senden"
    ''' <summary>
    ''' Builds one request frame of 10 + 2*Anzahl bytes: [0]=10 start, [1..2] total length, [3..4]
    ''' Offset, [5]='T', [6] Typ, [7] code from VarTyp, [8] stays 0, words from [9], last byte 13.
    ''' Two-byte fields come from I2B, low byte first on a little-endian machine, matching B2I in
    ''' Auswertung. Example read request: VarTyp 3, Typ 75, Offset 9, Anzahl 2 gives 14 bytes,
    ''' length field 14, [7]=76, Daten(0..1) in [9..12] and [13]=13.
    ''' </summary>
    Sub AuftragRausSchicken(ByVal Station As Integer, ByVal VarTyp As Integer, ByVal Typ As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer)
        Select Case VarTyp
            Case 1, 2, 3
                ' For variable types 1..3 the word count is forced to 2, whatever the job asked
                ' for.
                Anzahl = 2

        End Select

        Dim BL As Byte
        Dim BH As Byte

        'Typ                                                'Modbus Function Code

        Dim Var_Typ As Byte
        Dim Auftragstyp As Short = 16
        Dim Auftragsoffset As Short = 1

        ' The last data byte lands at 8 + 2*Anzahl, one before the closing byte at 9 + 2*Anzahl.
        Dim sendbuf(0 To 10 + (Anzahl * 2) - 1) As Byte

        BH = 0
        BL = 0

        Dim AuftragsNR As Byte = 1                          'Auftragsnummerierung für die Kommunikation
        sendbuf(0) = 10

        I2B(CType(sendbuf.Length, Short), BH, BL)           'Auftragslänge; BH= Highbyte, BL= Lowbyte
        sendbuf(1) = BH
        sendbuf(2) = BL

        Auftragsoffset = Offset
        I2B(Auftragsoffset, BH, BL)
        sendbuf(3) = BH
        sendbuf(4) = BL

        ' Sent_ID is raised to at least 65, while byte 5 is always the fixed letter 'T'.
        If SK(Station).Sent_ID < 65 Then SK(Station).Sent_ID = 65
        sendbuf(5) = Asc("T")

        Var_Typ = CType(Typ, Byte)
        sendbuf(6) = Var_Typ


        ' Codes 64, 76 and 70 are the ASCII letters '@', 'L' and 'F', the same record letters
        ' Auswertung decodes; any other VarTyp keeps the code 1.
        Select Case VarTyp
            Case 0, 6
                AuftragsNR = 64
            Case 1, 2, 3, 4, 7
                AuftragsNR = 76
            Case 5
                AuftragsNR = 70
        End Select

        sendbuf(7) = AuftragsNR

        'setze die Daten zusammen
        For i As Integer = 0 To Anzahl - 1
            ' Data words always come from gAuftrag.Daten; for a read, GoForGold puts the ID into
            ' Daten(0) before calling.
            I2B(gAuftrag.Daten(i), BH, BL)
            sendbuf(9 + i * 2) = BH
            sendbuf(10 + i * 2) = BL
        Next

        sendbuf(sendbuf.Length - 1) = 13

        ' The return value of SendBuffer is not checked, so a failed write produces no error
        ' report here.
        SendBuffer(Station, sendbuf)
    End Sub

    ''' <summary>
    ''' Handles one job after DRANETRA_Auftrag: make sure the station slot exists, register the ID,
    ''' connect, pull and parse waiting data, send the read or write frame, and acknowledge. Replies
    ''' to reads arrive later and are delivered by Auswertung or by the Neu_eingetroffen path of a
    ''' later call.
    ''' </summary>
    Public Sub GoForGold()
        Try

            ' Counts every call, including those rejected by IsRunning, and wraps to 0 above
            ' 10000.
            AuffrischCounter = AuffrischCounter + 1
            If AuffrischCounter > 10000 Then AuffrischCounter = 0
            ' IsRunning is cleared again on every exit path below, including the Catch.
            If IsRunning = True Then Exit Sub
            IsRunning = True


            Dim iSocketErr As Integer
            Dim bError As Boolean
            Dim lFehler As Integer
            Dim ServerName As String
            Dim TopicName As Integer
            Dim GlobalName As String

            ServerName = gAuftrag.ServerName
            ' TopicName is an Integer, so the trimmed topic text is converted to a number and used
            ' as the TCP port; non-numeric text throws and ends in the Catch.
            TopicName = Trim(gAuftrag.TopicName)

            GlobalName = gAuftrag.GlobalName


            ' Must come first, because the HT lookups below need the station's Hashtable.
            Driver_Station_Init(gAuftrag.Station)

            ' Registers the requested ID so that frames carrying it are matched to this GR/PV; the
            ' Short Offset is the key.
            If SK(gAuftrag.Station).HT.ContainsKey(gAuftrag.Offset) = False Then

                Dim HT_Element As struct_Data_ID
                HT_Element.Neu_eingetroffen = False
                HT_Element.ID = gAuftrag.Offset
                HT_Element.GR = gAuftrag.GR
                HT_Element.PV = gAuftrag.PV
                HT_Element.Anzahl = gAuftrag.Anzahl
                HT_Element.Name = gAuftrag.GlobalName
                HT_Element.Format_ID = gAuftrag.Datenbereich

                If gAuftrag.Offset = 10102 Then
                    gAuftrag.Offset = gAuftrag.Offset
                End If

                SK(gAuftrag.Station).HT.Add(gAuftrag.Offset, HT_Element)
            End If


            ' ServerName only becomes the station address when the INI gave none.
            iSocketErr = Driver_Connect(ServerName, gAuftrag.Station, TopicName)

            ' Anything but 2 counts as failure: 0 when Connect threw, 1 when not connected, -1 on
            ' other errors. Status 1 makes the background thread retry; lFehler stays 0, so the
            ' reported code is 10000.
            If iSocketErr <> 2 Then
                SK(gAuftrag.Station).Status = 1
                IsRunning = False
                Ergebnis = ""

                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
                FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Cannot connect to " & ServerName, CType(lFehler + 10000, Short), MyArray)
                Exit Sub
            Else
                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 1
            End If


            Dim Element As struct_Data_ID

            ' Refreshes GR, PV, count and name in case the host now maps the same ID differently.
            If SK(gAuftrag.Station).HT.ContainsKey(gAuftrag.Offset) Then
                Element = CType(SK(gAuftrag.Station).HT.Item(gAuftrag.Offset), struct_Data_ID)
                Element.GR = gAuftrag.GR
                Element.PV = gAuftrag.PV
                Element.Anzahl = gAuftrag.Anzahl
                Element.Format_ID = gAuftrag.Datenbereich
                Element.Name = gAuftrag.GlobalName

                SK(gAuftrag.Station).HT.Item(gAuftrag.Offset) = Element

                'wenn neue Daten eingetroffen sind, dann direkt weitermelden
                If Element.Neu_eingetroffen = True Then
                    MyArray(13) = CType(Element.GR, Short)
                    MyArray(14) = CType(Element.PV, Short)
                    MyArray(25) = CType(Element.Anzahl, Short)

                    Dim i As Integer = 0

                    For i1 As Integer = 0 To Element.Data.Length - 1 Step 2        'Die Daten werden so verkehrt herum zurückgegeben....
                        MyArray(30 + i) = B2I(Element.Data(i1), Element.Data(i1 + 1))   'Die Daten werden so verkehrt herum zurückgegeben....
                        i = i + 1
                    Next

                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                    Element.Neu_eingetroffen = False
                    SK(gAuftrag.Station).HT.Item(gAuftrag.Offset) = Element         'Flagbit auf "False" setzen
                End If

            Else
                Dim Element2 As struct_Data_ID

                Element2.Neu_eingetroffen = False
                Element2.ID = gAuftrag.Offset
                Element2.GR = gAuftrag.GR
                Element2.PV = gAuftrag.PV
                Element2.Anzahl = gAuftrag.Anzahl
                Element2.Format_ID = gAuftrag.Datenbereich
                Element2.Name = gAuftrag.GlobalName

                SK(gAuftrag.Station).HT.Add(gAuftrag.Offset, Element2)

            End If


            ' Reads and parses whatever is already waiting before the new request is sent.
            Dim ret As Integer = GetBuffer(gAuftrag.Station)                    'Möglichkeit Daten zurück zu bekommen.
            If ret <> 0 Then
                Auswertung(gAuftrag.Station)
            End If

            ' Offset 0 carries no ID: nothing is sent and the job is only acknowledged.
            If gAuftrag.Offset = 0 Then GoTo kack

            Select Case gAuftrag.Auftragstyp
                Case 2                                                      'Lesen
                    'read
                    Dim lWrite As Auftrag_Structure
                    lWrite = gAuftrag
                    gAuftrag.Daten(0) = gAuftrag.Offset
                    lWrite.Offset = 9
                    lWrite.Anzahl = 2
                    lWrite.Datenbereich = 75
                    lWrite.VarTyp = 3
                    Dim fString As String = lWrite.GlobalName

                    If DebugMode Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ID=" & gAuftrag.Offset.ToString & " " & gAuftrag.GlobalName, 0, MyArray)
                    End If

                    AuftragRausSchicken(gAuftrag.Station, lWrite.VarTyp, lWrite.Datenbereich, lWrite.Offset, lWrite.Anzahl)

                Case 3  'write
                    Select Case gAuftrag.VarTyp                                         'Variablentyp für die Übertragung an VARAN
                        ' A bit variable is sent only when its first word is nonzero; a zero is
                        ' only logged in debug mode, and the job is still acknowledged below.
                        Case 1
                            'bit Variable
                            If gAuftrag.Daten(0) Then
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "BitWrite(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ID=" & gAuftrag.Offset.ToString & " " & gAuftrag.GlobalName, 0, MyArray)
                                End If
                                AuftragRausSchicken(gAuftrag.Station, gAuftrag.VarTyp, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)
                            Else
                                If DebugMode Then
                                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Aus BitWrite(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ID=" & gAuftrag.Offset.ToString & " " & gAuftrag.GlobalName, 0, MyArray)
                                End If
                            End If
                        Case Else
                            'wort Variable
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write(" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") ID=" & gAuftrag.Offset.ToString & " " & gAuftrag.GlobalName, 0, MyArray)
                            End If
                            AuftragRausSchicken(gAuftrag.Station, gAuftrag.VarTyp, gAuftrag.Datenbereich, gAuftrag.Offset, gAuftrag.Anzahl)
                    End Select
                Case Else

            End Select

kack:

            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl
            ' Read data is delivered in a separate DRANETRA_AuftragFertig call, so the count here
            ' is 0 and the words in MyArray may belong to another record.
            If gAuftrag.Auftragstyp = 2 Then MyArray(25) = 0 'Lesedaten melden Auswertung und der Hashtable mit ihrer ID; MyArray hält die Worte eines anderen Satzes

            ' bError is True here, so this path clears error bit 2 and reports completion.
            bError = True
            'erfülle den Auftrag

            IsRunning = False

            If bError = True Then
                ' Subtracting only when bit 2 is set leaves the other bits untouched.
                If (FehlerStation(gAuftrag.Station).Status And 2) > 0 Then FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status - 2
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Else

                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or 2
                FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", CType(lFehler + 10000, Short), MyArray)
            End If

        Catch ex As Exception

            Dim strErr As String = ex.ToString
            strErr = strErr
            IsRunning = False
        End Try
    End Sub

#End Region

#Region "Empfang auswerten"

    ''' <summary>
    ''' Scans SK(Station).Buffer from index 0 up to Bufferzeiger. Incoming frame layout: [0]=10,
    ''' [1..2] length, [3..4] ID, [5] SentID, [6] ContentID, [7] Record_ID, [8] skipped, data from
    ''' [9]. A byte 10 opens a frame only while none is open (AnfangZ0 = -1); other bytes are
    ''' skipped one at a time. When the scan ends Bufferzeiger becomes 0, so bytes of an unfinished
    ''' frame are dropped.
    ''' </summary>
    Public Sub Auswertung(ByVal Station As Integer)
        'Diese Prozedur liest das Kommunikationsgefäss um ggf. vorhandenen Daten weiterzuleiten
        Dim AnfangZ0 As Integer = -1                                'AnfangZ0 = Startzeiger Auftrags
        Dim AnfangZ1 As Integer = -1
        Dim Zeiger As Integer = 0

        Try
            Do
                If (SK(Station).Buffer(Zeiger) = 10) And (AnfangZ0 = -1) Then  'Startzeichen empfangen
                    AnfangZ0 = Zeiger
                    Zeiger = Zeiger + 1
                    Dim Data_Length As Int16 = 0                        'Feld der Länge vopm Text bestimmen
                    ' Both fields are read with B2I, first byte low on a little-endian machine,
                    ' which mirrors I2B on the sending side; bytes 14, 0 give length 14.
                    Data_Length = B2I(SK(Station).Buffer(Zeiger), SK(Station).Buffer(Zeiger + 1))
                    Zeiger = Zeiger + 2
                    Dim ID As Int16 = 0                                 'Feld der ID Nummer bestimmen
                    ID = B2I(SK(Station).Buffer(Zeiger), SK(Station).Buffer(Zeiger + 1))

                    ' Decided before the payload is read; the lookup uses the Int16 ID, matching
                    ' the Short keys from GoForGold.
                    Dim NewElement As Boolean = True
                    If SK(Station).HT.Count > 0 Then
                        If SK(Station).HT.ContainsKey(ID) Then          'Element schon vorhanden...
                            NewElement = False
                        End If
                    End If

                    Zeiger = Zeiger + 2
                    Dim SentID As Byte = 0
                    SentID = SK(Station).Buffer(Zeiger)
                    SK(Station).Sent_ID = SentID                        'also die ID bestimmen......
                    Zeiger = Zeiger + 1
                    Dim ContentID As Byte = 0
                    ContentID = SK(Station).Buffer(Zeiger)              'Feld der Information bestimmen
                    Zeiger = Zeiger + 1
                    Dim Record_ID As Byte = 0
                    Record_ID = SK(Station).Buffer(Zeiger)              'Feld der Information bestimmen: Stationstyp = 3
                    Zeiger = Zeiger + 1
                    Zeiger = Zeiger + 1
                    Dim DataOK As Boolean = False
                    Dim aktualizerror As String = ""
                    Dim Data() As Byte

                    ' Record_ID sets the payload size: 'F' and 'L' carry 4 bytes, 'D' 8 bytes, '@'
                    ' Data_Length - 10 bytes (9 header bytes plus the closing byte). Example '@'
                    ' frame at index 0 with length 14: 4 data bytes at 9..12, Zeiger set to 13,
                    ' and the +1 below moves to 14, the next frame.
                    Select Case Record_ID                               'bei DO zu folgendes eintragen.
                        Case Asc("F"), Asc("L")

                            ReDim Data(3)
                            For i As Integer = 0 To Data.Length - 1            'Daten umkopieren ...
                                Data(i) = SK(Station).Buffer(Zeiger + i)
                            Next
                            Zeiger = Zeiger + 4
                            DataOK = True
                        Case Asc("D")
                            ReDim Data(7)
                            For i As Integer = 0 To Data.Length - 1            'Daten umkopieren ...
                                Data(i) = SK(Station).Buffer(Zeiger + i)
                            Next
                            Zeiger = Zeiger + 8
                            DataOK = True

                        Case Asc("@")                                       'Wort des Typs 64 "@" 
                            ' A length below 10, or one reaching beyond the received bytes,
                            ' discards the rest of the buffer, so an '@' frame not yet completely
                            ' received is dropped with it.
                            If Data_Length < 10 OrElse AnfangZ0 + Data_Length > SK(Station).Bufferzeiger Then
                                Zeiger = SK(Station).Bufferzeiger           'Länge passt nicht zum Empfangenen: Rest verwerfen
                                DataOK = False
                                AnfangZ0 = -1
                            Else
                                ReDim Data(Data_Length - 10 - 1)
                                For i As Integer = 0 To Data.Length - 1            'Daten umkopieren ...
                                    Data(i) = SK(Station).Buffer(Zeiger + i)
                                Next
                                Zeiger = Data_Length + AnfangZ0 - 1
                                DataOK = True
                            End If




                        Case Else                                           'Der Rest wird aus dem Buffer gelöscht...
                            ' Zeiger only moves forward; when Data_Length is not larger, the scan
                            ' goes on byte by byte looking for the next 10.
                            If Data_Length > Zeiger Then Zeiger = Data_Length  'Springe bis zum Ende von Null anfangend
                            DataOK = False
                            AnfangZ0 = -1
                    End Select

                    If DataOK = True Then

                        If NewElement = True Then
                            ' A new ID is stored with GR and PV -1 and Neu_eingetroffen set, so it
                            ' is kept but not forwarded until GoForGold claims it, which then
                            ' delivers it at once.
                            If Data Is Nothing Then                                     'Record_ID 65 "A" für Adressenliste habe ich nicht!
                            ElseIf Data.Length > 0 Then
                                Dim Element As struct_Data_ID
                                Element.Neu_eingetroffen = True
                                Element.ID = CType(ID, Integer)
                                Element.GR = -1
                                Element.PV = -1
                                Element.Data = Data
                                Element.Format_ID = Record_ID
                                Element.Content_ID = ContentID
                                SK(Station).HT.Add(ID, Element)
                            End If

                        Else                                                     'Aktualisiere Eintrag in Hashtable...
                            ' For a known ID the new payload replaces the old one; GR, PV, Anzahl
                            ' and Name set by the job are kept.
                            Dim Data_ID As struct_Data_ID
                            Data_ID = CType(SK(Station).HT(ID), struct_Data_ID)       'Ändern/Hinzufügen / entnehme Daten aus der HT
                            Data_ID.Neu_eingetroffen = True                  '  / Flag für newdata setzen
                            Data_ID.ID = CType(ID, Integer)                  'ID abspeichern
                            Data_ID.Format_ID = Record_ID                     'und die Background Daten..
                            Data_ID.Content_ID = ContentID
                            Data_ID.Data = Data                              '  / Datenbuffer upgraden
                            SK(Station).HT(ID) = Data_ID                     'Element übermitteln
                        End If

                        Dim Element1 As struct_Data_ID = CType(SK(Station).HT(ID), struct_Data_ID)
                        'Daten intern übertragen
                        If Not (Element1.GR = -1) And Not (Element1.PV = -1) Then
                            MyArray(1) = 2
                            MyArray(13) = CType(Element1.GR, Short)
                            MyArray(14) = CType(Element1.PV, Short)
                            MyArray(25) = CType(Element1.Anzahl, Short)
                            Dim i As Integer = 0
                            Dim tmp As Integer = Element1.Data.Length
                            For i1 As Integer = 0 To Element1.Data.Length - 1 Step 2        'Die Daten werden so verkehrt herum zurückgegeben....
                                If i <= Element1.Anzahl Then
                                    MyArray(30 + i) = B2I(Element1.Data(i1), Element1.Data(i1 + 1))   'Die Daten werden so verkehrt herum zurückgegeben....
                                    i = i + 1
                                    tmp = tmp - 2
                                End If

                            Next
                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & Element1.GR.ToString & "/" & Element1.PV.ToString & " ID=" & ID.ToString & " '" & Element1.Name & "' :" & Chr(Record_ID) & ":Len=" & (Data_Length - 10).ToString, 0, MyArray)
                            End If

                            'Alle weiteren Daten prüfen, ob zu diesem Datensatz noch weitere Informationen (1000er Offset) existieren
                            If tmp > 0 Then
                                Dim offsetadd As Short
                                offsetadd = CType(ID + 10000, Short)

                                Dim Const_Datenadd As Integer = Element1.Anzahl * 2    'Den Teil der Daten werden schon weitergeleitet

                                Do While tmp > 0                                  ' alle die Worte addieren, die jetzt keinen Verwendung haben....
                                    Dim vorhanden As Boolean
                                    vorhanden = SK(Station).HT.ContainsKey(offsetadd)
                                    If vorhanden = True Then
                                        Dim Element2 As struct_Data_ID = CType(SK(Station).HT(offsetadd), struct_Data_ID)
                                        If Not (Element2.GR = -1) And Not (Element2.PV = -1) Then

                                            ' A separate array per follow-on keeps the main
                                            ' record's words in MyArray unchanged.
                                            Dim MyArray2(300) As Short

                                            MyArray2(1) = 2
                                            MyArray2(13) = CType(Element2.GR, Short)
                                            MyArray2(14) = CType(Element2.PV, Short)
                                            MyArray2(25) = CType(Element2.Anzahl, Short)

                                            If DebugMode Then
                                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & Element2.GR.ToString & "/" & Element2.PV.ToString & " " & Element2.Anzahl.ToString & " ID=" & Element2.ID.ToString & " OFF=" & Const_Datenadd.ToString & " " & tmp.ToString, 0, MyArray)
                                                If offsetadd = 11102 Then
                                                    Element1.Data(Const_Datenadd) = Element1.Data(Const_Datenadd)
                                                    m_AuftragNR = m_AuftragNR
                                                End If
                                            End If


                                            i = 0
                                            'Die Daten werden so verkehrt herum zurückgegeben....
                                            For offsetdata As Int32 = Const_Datenadd To Element1.Data.Length - 2 Step 2        'Die Daten werden so verkehrt herum zurückgegeben....
                                                If i <= Element2.Anzahl Then
                                                    ' Each word is copied under its own Try, so a
                                                    ' failing copy skips only that word and the loop
                                                    ' goes on.
                                                    Try
                                                        MyArray2(30 + i) = B2I(Element1.Data(offsetdata), Element1.Data(offsetdata + 1))   'Die Daten werden so verkehrt herum zurückgegeben....
                                                        i = i + 1
                                                    Catch ex As Exception

                                                    End Try
                                                Else
                                                    Exit For
                                                End If
                                            Next
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray2)

                                            Erase MyArray2

                                            Const_Datenadd = Const_Datenadd + (Element2.Anzahl * 2)
                                        End If
                                        'Die Stationen geben immer die ganze Anzahl der Elemente zurück unabhängig davon ob wirklich gewünscht.
                                        'Das scheint merkwürdig, ist aber genau richtig.
                                        tmp = tmp - (Element2.Anzahl * 2)                                  'Den jetzt verarbeiteten Teil von den Daten wegnehmen...

                                        offsetadd = CType(offsetadd + 1000, Short)
                                        i = 0
                                    Else                                    'Da ist wohl irgendetwas nicht angekommen was mal angekommen war...... Vearbeitung abbrechen
                                        i = 0
                                        tmp = 0
                                    End If
                                Loop
                                tmp = tmp
                            End If

                            ' Clearing the flag after forwarding keeps GoForGold from delivering
                            ' the same data again; unclaimed records keep the flag set.
                            Element1.Neu_eingetroffen = False                                              'Ablage aktualisieren.
                            SK(Station).HT(ID) = Element1

                        Else

                            ' Data for unclaimed IDs stays in the Hashtable and is only logged.
                            If DebugMode Then
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknown ID=" & ID.ToString & ":" & Chr(Record_ID) & ":Len=" & (Data_Length - 10).ToString, 0, MyArray)
                            End If

                        End If
                        AnfangZ0 = -1
                    End If
                End If

                Zeiger = Zeiger + 1

                ' Once the scan reaches the received length the buffer counts as fully consumed
                ' and Bufferzeiger is reset.
                If Zeiger >= SK(Station).Bufferzeiger Then
                    SK(Station).Bufferzeiger = 0
                    Exit Do
                End If
            Loop

        Catch ex As Exception
            Dim strErr As String = ex.ToString
            strErr = strErr
        End Try

    End Sub
#End Region

#Region "Socket Interface MODBUS"
    ''' <summary>
    ''' Needs the Buffer allocated by Driver_Station_Init; Driver_Connect calls this on every call.
    ''' </summary>
    Public Sub Clearbuffer(ByVal Station As Integer)
        Array.Clear(SK(Station).Buffer, 0, SK(Station).Buffer.Length) 'Clear all the bytes in the buffer
        SK(Station).Bufferzeiger = 0
    End Sub

    ''' <summary>
    ''' The stream comes from the socket of gAuftrag.Station; AuftragRausSchicken passes that same
    ''' station, so both agree on this path. Returns the frame length, or 0 when any exception
    ''' occurs, for example on a socket that is not connected.
    ''' </summary>
    Public Function SendBuffer(ByVal station As Integer, ByRef Data() As Byte) As Integer
        'sendet die Aufträge mittels Socket-Interface
        'überträgt so viele Byte wie in Datenlänge verlangt und gibt die Anzahl der gesendeten Bytes zurück

        Try
            stream = SK(gAuftrag.Station).SK.GetStream

            stream.Write(Data, 0, Data.Length)

            SendBuffer = Data.Length

        Catch ex As Exception
            SendBuffer = 0
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Reads only at status 2 and only what DataAvailable reports. Bytes are appended only if they
    ''' fit strictly below Buffer.Length (10241); otherwise they are dropped and 0 is returned.
    ''' Example: Bufferzeiger 10000 plus 300 bytes read gives 10300, so those bytes are lost. On an
    ''' exception the default return value 0 applies.
    ''' </summary>
    Public Function GetBuffer(ByVal Station As Integer) As Integer
        'prüft die Anzahl der empfangenen Byte und schreibt sie ggf. in Buffer
        'gibt die Anzahl der empfangenen Bytes zurück

        Try

            Dim BytesRead As Integer
            If SK(Station).Status <> 2 Then
                GetBuffer = 0
                Exit Function
            End If

            stream = SK(Station).SK.GetStream

            If stream.DataAvailable Then
                Dim readBuffer(10240) As Byte

                BytesRead = stream.Read(readBuffer, 0, readBuffer.Length)

                If BytesRead > 0 Then  'avoid reads after disconnect
                    If SK(Station).Bufferzeiger + BytesRead < SK(Station).Buffer.Length Then
                        For i As Integer = 0 To BytesRead - 1
                            SK(Station).Buffer(SK(Station).Bufferzeiger + i) = readBuffer(i)
                        Next
                        SK(Station).Bufferzeiger = SK(Station).Bufferzeiger + BytesRead

                        GetBuffer = BytesRead
                        Exit Function
                    End If
                End If
            End If

            GetBuffer = 0


        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Allocates only at status 0; at 1 or 2 it does nothing, so existing Hashtable entries survive
    ''' repeated jobs.
    ''' </summary>
    Public Sub Driver_Station_Init(ByVal Station As Integer)

        If SK(Station).Status = 0 Then
            SK(Station).SK = New TcpClient
            SK(Station).Status = 1
            SK(Station).SK.NoDelay = True
            SK(Station).Last = GetSeconds()
            SK(Station).Buffer = New Byte(10240) {}
            SK(Station).HT = New Hashtable
        End If

    End Sub

    ''' <summary>
    ''' Replaces only the client, keeping Buffer, HT and Last; a new TcpClient is needed because a
    ''' closed one cannot connect again.
    ''' </summary>
    Public Sub Driver_Station_Init2(ByVal Station As Integer)
        SK(Station).SK = New TcpClient
        SK(Station).Status = 1
        SK(Station).SK.NoDelay = True
    End Sub




    ''' <summary>
    ''' Acts only at status 1; at 0 or 2 it returns the status unchanged, so an open link (2) is
    ''' reused by GoForGold. The receive buffer is cleared on every call, even when already
    ''' connected.
    ''' </summary>
    Public Function Driver_Connect(ByVal Adresse As String, ByVal Station As Integer, ByVal Port As Integer) As Integer
        'baue die TCP-Verbindung zur Station auf
        Try

            Dim iNetType As Short

            Clearbuffer(Station)

            If SK(Station).Status = 1 Then

                'stelle die Variablen zusammen

                If Station = 0 Then

                Else
                    Dim strHost As String

                    iNetType = InStr(1, Adresse, ".")
                    If iNetType > 0 Then
                        iNetType = InStr(iNetType + 1, Adresse, ".")
                        If iNetType > 0 Then
                            iNetType = InStr(iNetType + 1, Adresse, ".")
                            If iNetType > 0 Then

                                strHost = Left(Adresse, iNetType)
                                Dim strWork As String
                                strWork = Right(Adresse, Len(Adresse) - iNetType)
                                Dim iWork As Short
                                iWork = CType(strWork, Integer)

                                Adresse = strHost & CType(iWork + Station, String)
                            End If
                        End If
                    End If

                End If



                'schreibe in die Datenstruktur
                If SK(Station).Adresse = "" Then SK(Station).Adresse = Adresse
                SK(Station).Port = Port

                Try
                    If DEBUGMODE Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init " & Adresse & ":  " & Port.ToString, 0, MyArray)
                    End If

                    ' IPAddress.Parse accepts only numeric IP text; a host name throws and is
                    ' handled like a refused connection.
                    SK(Station).SK.Connect(IPAddress.Parse(SK(Station).Adresse), Port)
                    SK(Station).Status = 2

                Catch ex As Exception
                    ' Status 1 lets Event_Bearbeiten retry; Exit Function leaves the default
                    ' return value 0.
                    SK(Station).Status = 1
                    FehlerStation(Station).Status = FehlerStation(Station).Status Or 2
                    FehlerStation(Station).Anzahl = FehlerStation(Station).Anzahl + 1
                    If FehlerStation(Station).Anzahl > 32000 Then FehlerStation(Station).Anzahl = 0
                    Exit Function

                End Try

            End If

            Driver_Connect = SK(Station).Status                       '1= Online abfrage abgeschaltet; 2 Online abfrage gestartet

        Catch ex As Exception

            Dim strErr As String = ex.ToString
            strErr = strErr
            Driver_Connect = -1
        End Try
    End Function

    ''' <summary>
    ''' Leaves status 1 with a closed client, so Driver_Station_Init2 must supply a new client
    ''' before Driver_Connect can succeed.
    ''' </summary>
    Public Sub Driver_close(ByVal Station As Integer)
        Try
            If SK(Station).Status <> 0 Then
                SK(Station).SK.Close()
                SK(Station).Status = 1
                SK(Station).Bufferzeiger = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region " Starten und Beenden des Treibers"
    ''' <summary>
    ''' Set once in Driver_Start and not cleared anywhere in this class, so at most one thread is
    ''' started per instance.
    ''' </summary>
    Dim EVENT_THREAD_Running As Boolean

    ''' <summary>
    ''' Sets statuses 0..255 to 0 without closing their clients; the next GoForGold for a station
    ''' re-runs Driver_Station_Init, which replaces its Buffer and Hashtable.
    ''' </summary>
    Sub Driver_Start()

        For i As Integer = 0 To 255
            If SK(i).Status <> 0 Then SK(i).Status = 0
        Next

        If EVENT_THREAD_Running = True Then
        Else
            EVENT_THREAD_Running = True

            EVENT_THREAD_beenden = False

            EVENT_THREAD = New System.Threading.Thread(AddressOf Event_Bearbeiten)      'den Task ausführen für die Verwaltung
            EVENT_THREAD.Start()

        End If


    End Sub

    ''' <summary>
    ''' Starts after a 2-second delay, then keeps passing over stations 0..255 until the stop flag
    ''' is set; the inner Try means an exception ends only the current pass.
    ''' </summary>
    Sub Event_Bearbeiten()

        Try
            Dim ret As Int32
            Dim tmp As Int32

            System.Threading.Thread.Sleep(2000)

            While EVENT_THREAD_beenden = False

                Try
                    Dim Station As Int32 = 0

                    For i As Integer = 0 To 255
                        Station = i

                        If SK(Station).Status = 0 Then GoTo letzte


                        If SK(Station).Status = 1 Then
                            ' Only stations with a known address are reconnected; each attempt
                            ' adds 50 ms to the pass.
                            If SK(Station).Adresse.Length > 0 Then
                                tmp = Driver_Connect(SK(Station).Adresse, Station, SK(Station).Port)
                                System.Threading.Thread.Sleep(50)
                            End If

                        End If

                        If SK(Station).Status = 2 Then
                            ret = GetBuffer(Station)  'Lese den Buffer aus

                            ' Last is refreshed only when bytes arrived, so a connected station
                            ' that stays silent for more than 30 GetSeconds units is dropped and
                            ' reconnected.
                            If (ret > 0) Then
                                Auswertung(Station)
                                SK(Station).Last = GetSeconds()
                            End If

                            System.Threading.Thread.Sleep(1)

                            ' Reconnect sequence: close, give the slot a new client at status 1
                            ' and restart the timer; the connect itself happens on the next pass.
                            If GetSeconds() > SK(Station).Last + 30 Then
                                SK(Station).Status = 1
                                Driver_close(Station)
                                Driver_Station_Init2(Station)
                                SK(Station).Last = GetSeconds()
                            End If
                        End If
letzte:
                    Next


                Catch ex As Exception
                    Dim strError As String = ex.ToString
                    strError = strError
                End Try
            End While                                                          'das wird bei beenden des Treibers ausgeführt


        Catch ex As Exception                                                 'der Rest hier ist um sauberer die Task zu beenden.
        End Try

    End Sub

    ''' <summary>
    ''' Closes stations 1..255, leaving 0 and 256 open, and switches debug messages off.
    ''' </summary>
    Sub Driver_End()


        Try
            For i As Int16 = 1 To 255
                Driver_close(i)
            Next
            DebugMode = False
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Konvertierungsfunktionen"

    ''' <summary>
    ''' The first byte is the low byte on a little-endian machine: (0x34, 0x12) gives 0x1234 = 4660,
    ''' the inverse of I2B.
    ''' </summary>
    Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim tmpbuf(2) As Byte
        tmpbuf(0) = Byte1                                     'Bufferinhalt wird in ein Tempbuffer kopiert
        tmpbuf(1) = Byte2
        B2I = BitConverter.ToInt16(tmpbuf, 0)                 'Word wird aus dem bytestring gelesen
    End Function

    ''' <summary>
    ''' Joins four bytes, first byte lowest on a little-endian machine, into a signed 32-bit value.
    ''' </summary>
    Function B2L(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        Dim tmpbuf(3) As Byte
        tmpbuf(0) = Byte1                                     'Bufferinhalt wird in ein Tempbuffer kopiert
        tmpbuf(1) = Byte2
        tmpbuf(2) = Byte3
        tmpbuf(3) = Byte4
        B2L = BitConverter.ToInt32(tmpbuf, 0)                 'LongInteger ist Vorzeichenbehaftet....
    End Function

    ''' <summary>
    ''' Interprets four bytes as an IEEE single in BitConverter order.
    ''' </summary>
    Function B2F(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Single
        Dim tmpbuf(3) As Byte
        tmpbuf(0) = Byte1                                     'Bufferinhalt wird in ein Tempbuffer kopiert
        tmpbuf(1) = Byte2
        tmpbuf(2) = Byte3
        tmpbuf(3) = Byte4
        B2F = BitConverter.ToSingle(tmpbuf, 0)                 'Single = Float......
    End Function

    Function B2D(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte, ByVal Byte5 As Byte, ByVal Byte6 As Byte, ByVal Byte7 As Byte, ByVal Byte8 As Byte) As Single
        Dim tmpbuf(7) As Byte
        tmpbuf(0) = Byte1                                     'Bufferinhalt wird in ein Tempbuffer kopiert
        tmpbuf(1) = Byte2
        tmpbuf(2) = Byte3
        tmpbuf(3) = Byte4
        tmpbuf(4) = Byte5
        tmpbuf(5) = Byte6
        tmpbuf(6) = Byte7
        tmpbuf(7) = Byte8
        B2D = BitConverter.ToSingle(tmpbuf, 0)
    End Function


    ''' <summary>
    ''' Splits a word in BitConverter order; on a little-endian machine 258 gives bWert1 = 2 and
    ''' bWert2 = 1, so the first output, called BH by the callers, is the low byte.
    ''' </summary>
    Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim tmpbuf(2) As Byte
        tmpbuf = BitConverter.GetBytes(iWert)
        bWert1 = tmpbuf(0)
        bWert2 = tmpbuf(1)
    End Sub

    ''' <summary>
    ''' Joins the hex values of Datas(iStart..iStop) with ";", e.g. 10, 0, 14 gives "A;0;E;", and
    ''' shows them in a modal box that blocks the caller until closed.
    ''' </summary>
    Sub ShowHexString(ByVal Meldung As String, ByRef Datas() As Byte, ByVal iStart As Short, ByVal iStop As Short)
        Dim j As Integer
        Dim Anzeige As String
        For j = iStart To iStop
            Anzeige = Anzeige & Hex(Datas(j)) & ";"
        Next
        MsgBox(Anzeige, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, Meldung)
    End Sub

    Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Processes pending Windows Forms messages of the calling thread.
    ''' </summary>
    Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region


    ''' <summary>
    ''' Builds a growing number from the current date and time; it is only compared with Last, so
    ''' only differences matter. Within one month a difference equals elapsed seconds, since day,
    ''' hour, minute and second are weighted 86400, 3600, 60 and 1. On an exception the default
    ''' value 0 is returned.
    ''' </summary>
    Private Function GetSeconds() As Long
        'Schreibe die aktuelle Systemzeit in Sekunden um
        Dim Year As Long
        Dim Day As Long
        Dim Month As Long
        Dim Hour As Long
        Dim Minute As Long
        Dim Second As Long
        Dim Add As Long

        Try
            Year = DateTime.Now.Year
            Day = DateTime.Now.Day
            Month = DateTime.Now.Month
            Hour = DateTime.Now.Hour
            Minute = DateTime.Now.Minute
            Second = DateTime.Now.Second

            Add = 0
            If Year > 2000 Then Year = Year - 2000
            Add = (Year * 980294400)                  'Sekunden in Jahr
            Add = Add + (Month * 2678400)                 'Sekunden insgesamt in Monat -- Multiplikator = Tage : Monate * 86400 = Multiplikator
            Add = Add + (Day * 86400)
            Add = Add + (Hour * 3600)
            Add = Add + (Minute * 60)
            Add = Add + Second
            Return Add

        Catch ex As Exception
            Dim Strup As String = ex.ToString
            Strup = Strup
        End Try

    End Function

#Region "Wofür auch immer ich Wissensmanager... In Rente ging und wo hier ich schaue?!"

    ''' <summary>
    ''' Incremented by GoForGold and wrapped to 0 above 10000.
    ''' </summary>
    Dim AuffrischCounter As Integer

#End Region

End Class
