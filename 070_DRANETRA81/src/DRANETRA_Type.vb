Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports DRANETRA_81.Tiny.UDP
''' <summary>
''' One instance serves a single host channel and keeps all per-station state in fixed tables
''' indexed by station number.
''' </summary>
Public Class DRANETRA_Type
    Implements Schnittstellen.iDRANETRA_Type

    ''' <summary>
    ''' Host callback used for all output: DRANETRA_Fehler carries log lines and error codes, and
    ''' DRANETRA_AuftragFertig carries the finished data array. Most call sites use it without a
    ''' null check, so HostCallBack must be assigned before DRANETRA_INIT runs with debug enabled
    ''' and before the first order.
    ''' </summary>
    Private m_DRANETRA_Status As Schnittstellen.iDRANETRA_Status
    'call back decl          
    ' send status string to host                     
    Property HostCallBack() As Schnittstellen.iDRANETRA_Status Implements Schnittstellen.iDRANETRA_Type.HostCallBack
        Get
            ' store _callback into local variable                      
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As Schnittstellen.iDRANETRA_Status)
            'store value passed in into local variable _callback       
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Working data array shared by all orders and handed to the host on completion. Indexes used
    ''' here are 1 for the order type, 13 for GR, 14 for PV, 25 for the count, and 30 upward for
    ''' values (30 and 31 for two-word types, one word per two characters for text). It has 301
    ''' entries, so an order array copied into it must not be longer.
    ''' </summary>
    Private MyArray(300) As Short
    ''' <summary>
    ''' Number of the order currently being processed. Values decoded later in DatenAuswerten are
    ''' reported under whatever order number is stored here at that moment, not under the order that
    ''' registered the address.
    ''' </summary>
    Private m_AuftragNR As Short
    Private Const Version As String = "V1.0.8 KNX ETHERNET"
    'Version for PC / CE
    Private sMultiCastAdresse As String = "224.0.23.12"
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every host callback.
    ''' </summary>
    Dim m_KanalNR As Short

    ''' <summary>
    ''' Per-station error bookkeeping. Status is a bit set: a successful connect response sets it to
    ''' 1 and a failed ping sets it to 0, each normal completion clears bit &amp;H2, bit &amp;H8
    ''' makes GoForGold report early, and bit &amp;H10 in a host write forces a reconnect. Anzahl
    ''' counts failed pings and wraps above 32000. fGR, fPV and fAnz keep the GR, PV and count of
    ''' the first order seen for the station.
    ''' </summary>
    Structure FehlerStationType
        Dim Status As Integer
        Dim Anzahl As Integer
        Dim fGR As Integer
        Dim fPV As Integer
        Dim fAnz As Integer
    End Structure
    ''' <summary>
    ''' Indexed by station number. The host can read or overwrite Status and Anzahl through the
    ''' pseudo-variables dranetra_error_status and dranetra_error_count, which GoForGold handles.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType
    Private FlagErrorStatusAktiv As Boolean
    ''' <summary>
    ''' Snapshot of one order, filled from fixed positions of the host array in DRANETRA_Auftrag.
    ''' Copies are kept in lAuftrag so that a received telegram can be mapped back to the GR, PV,
    ''' VarTyp and refresh mode of the order that named its address.
    ''' </summary>
    Structure Auftrag_Structure
        Dim GR As Short
        Dim PV As Short
        Dim Offset As Short
        Dim Anzahl As Short
        Dim VarTyp As Short
        Dim AuffrischModus As Short
        Dim Intervall As Short
        Dim Datenbereich As Short
        Dim Station As Short
        Dim VarZeit As Short
        Dim ServerName As String
        Dim TopicName As String
        Dim GlobalName As String
        Dim Kommentar As String
        Dim Auftragstyp As Short
    End Structure

    ''' <summary>
    ''' Connection record for one station. Adresse is the remote gateway IP, and EigeneIP and
    ''' EigenerPort are the local endpoint advertised in connect and state requests. Channel_ID
    ''' comes from the connect response, M_FlagListener marks a started client, and ConnectedMessage
    ''' marks a confirmed connection. UDPBuffer and UDPBufferLength hold the received datagram that
    ''' DatenAuswerten parses.
    ''' </summary>
    Public Structure Socket_struct
        Dim Status As Short
        Dim Adresse As String
        Dim Port As Integer
        Dim Sendlength As Integer                        ' Länge der zu sendenden Daten
        Dim UDPBufferZeiger As Integer                   ' Punkt im Buffer ,der als nächstes werden kann
        Dim UDPBufferLength As Integer                   ' Länge der Daten im Buffer
        Dim UDPBuffer() As Byte                          ' Die Daten im Buffer
        Dim UDPclient As TinyClient
        Dim ClientAvailable As Boolean
        Dim M_FlagListener As Boolean
        Dim Channel_ID As Integer                        ' Channel _ID zur Gegenstelle
        Dim GegenstelleNR As Integer
        Dim EigenerPort As Integer
        Dim EigeneIP As String

        Dim ConnectedMessage As Boolean
        Dim DisConnectedMessage As Boolean
    End Structure
    ''' <summary>
    ''' Station table indexed by station number 0 to 255. Station 0 also receives all multicast
    ''' traffic, whatever device sent it.
    ''' </summary>
    Public SK(255) As Socket_struct
    ''' <summary>
    ''' Registered orders, keyed by station number, a hash sign and the address text, for example
    ''' 3#1/2/10. A later registration of the same key replaces the earlier one.
    ''' </summary>
    Private lAuftrag As New Hashtable
    Private z1%

    Dim Ergebnis$

    Private gsServerName$
    Private gsTopicName$
    Private gsGlobalName$
    ''' <summary>
    ''' Order being processed. DRANETRA_Auftrag overwrites it before each GoForGold call, and
    ''' GoForGold edits its GlobalName and Anzahl in place.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure
    Private RefNR As Int16

    Private GlbAnzahl As Short
    ''' <summary>
    ''' Enables the hex dumps in ReadValue and WriteValueByte and the init message. It is set from
    ''' bit 0 of iVKKInit(19) at init and then replaced on every order by whether iVKKDat(29) is
    ''' nonzero.
    ''' </summary>
    Private DebugMode As Boolean
    ''' <summary>
    ''' Re-entry guard for GoForGold. After GoForGold sets it, each exit path clears it again,
    ''' including the exception handler.
    ''' </summary>
    Private IsRunning As Boolean
    ''' <summary>
    ''' Re-entry guard for DRANETRA_Auftrag: an order that arrives while another is still being
    ''' handled is dropped without a reply.
    ''' </summary>
    Private BinNochDran As Boolean
    Private EVENT_THREAD As Thread
    ''' <summary>
    ''' Stop flag polled by the ReceiveMessages loop. DRANETRA_Beenden and StopClient set it, and
    ''' nothing in this class clears it.
    ''' </summary>
    Private EVENT_THREAD_beenden As Boolean = False

    ''' <summary>
    ''' Set once an order names the multicast group as its server, and never cleared. From then on
    ''' every read and write of this instance is built as a routing frame and sent to the group
    ''' instead of through a station tunnel.
    ''' </summary>
    Private MulticastFlag As Boolean = False
    ''' <summary>
    ''' Guards StartMulticast against joining the group twice.
    ''' </summary>
    Private MulticastInit As Boolean = False
    Private groupAddress As IPAddress
    ''' <summary>
    ''' Bound to port 3671 and joined to the group; the ReceiveMessages thread reads from it.
    ''' </summary>
    Private receivingUdpClient As System.Net.Sockets.UdpClient
    Private RemoteIpEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Any, 0)
    Private ThreadReceive As Thread
    ''' <summary>
    ''' One sequence counter shared by all stations. GetSequenceCounter hands out the current value
    ''' for each outgoing tunnelling frame, and both a successful connect response and any
    ''' disconnect response reset it to 0.
    ''' </summary>
    Private SequenceCounter As Integer                     ' Counter für doe Tunnelling Antwort
    Private m_FlagListener As Boolean


    ''' <summary>
    ''' Station index that ReceiveMessages passes to DatenAuswerten after filling SK(0). Nothing in
    ''' this class assigns it, so it stays 0 unless the host changes it.
    ''' </summary>
    Public Station As Integer = 0
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_INIT


        Try

            'Driver Setup übernehmen

            m_KanalNR = KanalNR
            ' Only the lowest bit is tested, so any odd value in entry 19 switches debug mode on.
            If (iVKKInit(19) And 1) > 0 Then
                DebugMode = True
            End If
            ' This writes into the host's own array, because arrays are passed as references.
            iVKKInit(9) = 0

            IsRunning = False
            BinNochDran = False

            If DebugMode = True Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize Driver", 0, MyArray)
            End If


            Dim error_count As Integer
            Dim i As Integer
            ' Empty addresses mark stations without an INI entry; GoForGold later derives their
            ' address from the order's server name.
            For i = 0 To 255
                SK(i).Adresse = ""
            Next
            Dim filename$
            Dim directoryname$
            ' Uses the location of the loaded module, not the working directory, so KNX.INI must
            ' sit next to the driver file.
            filename = System.Reflection.[Assembly].GetExecutingAssembly().GetModules()(0).FullyQualifiedName
            directoryname = System.IO.Path.GetDirectoryName(filename)
            If Not directoryname.EndsWith(IO.Path.DirectorySeparatorChar) Then directoryname += IO.Path.DirectorySeparatorChar
            Dim isl_file$
            isl_file = directoryname + "KNX.INI"
            If System.IO.File.Exists(isl_file) Then
                Dim sr As StreamReader = New StreamReader(isl_file)
                Dim line As String
                ' Read the lines from the file until the end 
                ' of the file is reached
                line = "1"
                ' line starts as a non-empty dummy so the loop body runs at least once. ReadLine
                ' returns Nothing at the end of the file, which ends the loop.
                Do Until line Is Nothing
                    line = sr.ReadLine()
                    If line IsNot Nothing AndAlso line.Trim.Length > 0 Then
                        error_count = InStr(1, line, "//")
                        If error_count > 0 Then line = Strings.Left(line, CInt(error_count) - 1)
                        error_count = InStr(1, line, "=")
                        If error_count > 0 Then
                            ' The key is read with Val, which ignores blanks and stops at the
                            ' first non-digit, so " 7 =..." gives station 7.
                            i = Val(Strings.Left(line, CInt(error_count) - 1))
                            line = Strings.Right(line, Strings.Len(line) - error_count)
                            ' Only keys 0 to 255 are stored, matching the bounds of SK.
                            If i > -1 And i < 256 Then
                                SK(i).Adresse = line
                            End If
                        End If
                    End If
                Loop
                sr.Close()
            End If
        Catch ex As System.Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for each host order. It copies fixed positions of iVKKDat into gAuftrag: 22
    ''' station, 13 GR, 14 PV, 15 variable type, 23 data range (used as the maximum text length), 24
    ''' offset, 25 count, 26 refresh mode and 1 order type, while 29 acts as the debug switch. It
    ''' then copies data into MyArray and runs GoForGold synchronously; exceptions are swallowed.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Auftrag
        Try
            If BinNochDran = True Then Exit Sub
            BinNochDran = True
            ' A missing global name becomes empty so that the string operations in GoForGold work.
            ' An empty name is also never registered in lAuftrag.
            If IsNothing(sGlobalName) = True Then sGlobalName = ""
            If Ergebnis = "" Then

                m_AuftragNR = AuftragNR
                gAuftrag.Station = iVKKDat(22)
                gAuftrag.GR = iVKKDat(13)
                gAuftrag.PV = iVKKDat(14)
                gAuftrag.VarTyp = iVKKDat(15)
                gAuftrag.Datenbereich = iVKKDat(23)
                gAuftrag.Offset = iVKKDat(24)
                gAuftrag.Anzahl = iVKKDat(25)
                gAuftrag.AuffrischModus = iVKKDat(26)


                gAuftrag.ServerName = Trim(sServerName)
                gAuftrag.TopicName = sTopicName
                gAuftrag.GlobalName = sGlobalName

                gAuftrag.Auftragstyp = iVKKDat(1)
                If iVKKDat(29) <> 0 Then
                    DebugMode = True
                Else
                    DebugMode = False
                End If

                ' Order type 2, which GoForGold treats as a read, copies only the header entries 0
                ' to 29, so MyArray from 30 upward still holds earlier values. Type 3, a write,
                ' copies the whole array including the values from 30 upward, which requires
                ' iVKKDat to have no more than 301 entries. Other types leave MyArray untouched.
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        Dim i As Short
                        For i = 0 To 29
                            MyArray(i) = iVKKDat(i)
                        Next
                    Case 3

                        Dim i As Short
                        For i = 0 To UBound(iVKKDat)
                            MyArray(i) = iVKKDat(i)
                        Next

                End Select

                GoForGold()

            End If


            ' Cleared after GoForGold returns so that the next order can start.
            BinNochDran = False

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shuts the channel down. It raises the stop flag for the receive thread, leaves the group and
    ''' closes the multicast socket if multicast was used, and stops every station that has a client
    ''' (StopClient also sends a disconnect request). It then waits 100 ms; exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements Schnittstellen.iDRANETRA_Type.DRANETRA_Beenden
        Try
            EVENT_THREAD_beenden = True


            If MulticastFlag = True Then StopMulticast()

            For i = 0 To 255
                If IsNothing(SK(i).UDPclient) = False Then StopClient(i)
            Next
            DebugMode = False
            Sleep(100)
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a seconds-like count from the current date and time, counting every month as 31 days.
    ''' The result is not the time elapsed since any fixed point; GoForGold uses only the difference
    ''' between two results. For example, 10:00:05 and 10:00:16 on the same day differ by 11.
    ''' </summary>
    Public Function GetSeconds() As Long
        Dim lYear, lMonth, lDay, lHour, lMinute, lSecond, lmSecond As Long
        Try
            lYear = Date.Now.Year
            lDay = Date.Now.Day
            lMonth = Date.Now.Month
            lHour = Date.Now.Hour
            lMinute = Date.Now.Minute
            lSecond = Date.Now.Second
            GetSeconds = 0
            ' Only years after 2000 are reduced by 2000. The year multiplier is larger than the
            ' biggest month, day and time sum of any year, so a later year always gives a larger
            ' value.
            If lYear > 2000 Then lYear = lYear - 2000
            GetSeconds = lYear * 980294400
            GetSeconds = GetSeconds + (lMonth * 2678400)

            GetSeconds = GetSeconds + (lDay * 86400)
            GetSeconds = GetSeconds + (lHour * 3600)
            GetSeconds = GetSeconds + (lMinute * 60)
            GetSeconds = GetSeconds + lSecond
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        End Try
    End Function
    ''' <summary>
    ''' Processes the order in gAuftrag. It chooses multicast or tunnel mode from the server name,
    ''' prepares the station's client and connection, splits a comment off the global name and
    ''' registers the order. The pseudo-variables status, dranetra_error_status and
    ''' dranetra_error_count are served locally. Otherwise it may ping the station on Windows CE,
    ''' then sends a read request or a typed write and reports completion through
    ''' DRANETRA_AuftragFertig. A read sent to the bus reports a count of -1 at once, and the actual
    ''' value arrives later through DatenAuswerten.
    ''' </summary>
    Public Sub GoForGold()
        Dim i As Int16
        Try
            If IsRunning = True Then Exit Sub
            IsRunning = True


            Dim sServerName$
            Dim sTopicName$
            'Funktion: Variable lesen / schreiben / multiwrite
            'eVKKData(1)=1 Liest 60 Any Variablen aus Array10
            ' In der Topicliste wird nach dem Topicname gesucht
            'Server und Topic sind die Adresse der Steuerung
            Dim port As Integer = 0


            ' Source UDP zusammensetzen
            sServerName = gAuftrag.ServerName
            sTopicName = gAuftrag.TopicName
            port = 0
            ' Gruppenserver, platzhalter für Anmeldung bei Multicast IP 224.0.23.12
            If sServerName = "224.0.23.12" Then
                ' A server name equal to the multicast group address selects routing mode for the
                ' whole instance. The group is joined only once, and MulticastInit turns True only
                ' when a receiving client exists, so a failed join is tried again with the next
                ' order.
                MulticastFlag = True

                If MulticastInit = False Then
                    ' Anmeldung bei Gruppe
                    StartMulticast()
                    MulticastInit = (receivingUdpClient IsNot Nothing)
                End If
            End If


            If MulticastFlag = False Then
                ' Eigene IP und eigener Port aus dem Topicnamen
                If sTopicName.Length > 0 Then
                    If sTopicName = "3671" Then
                        sTopicName = ""
                    Else
                        Dim DoppelpunktPos As Integer = InStr(1, sTopicName, ":")
                        If DoppelpunktPos > 0 Then
                            ' Val returns 0 for a missing or non-numeric port, which falls through
                            ' to the default port below.
                            port = CInt(Val(Strings.Right(sTopicName, sTopicName.Length - DoppelpunktPos)))
                            sTopicName = Strings.Left(sTopicName, DoppelpunktPos - 1)
                        End If
                    End If
                    If port = 0 Then
                        port = 52000 + gAuftrag.Station
                    End If
                    SK(gAuftrag.Station).EigeneIP = sTopicName
                    SK(gAuftrag.Station).EigenerPort = port
                End If
                If SK(gAuftrag.Station).Adresse.Length < 1 Then
                    If gAuftrag.Station = 0 Then
                        sServerName = gAuftrag.ServerName
                    Else
                        ' Der erste Punkt in der Adresse steht vor dem Servernamen
                        Dim PunktPos As Int16 = InStr(1, gAuftrag.ServerName, ".")
                        If PunktPos > 0 Then
                            ' Der zweite Punkt in der Adresse, steht vor der Stationsnummer
                            PunktPos = InStr(PunktPos + 1, gAuftrag.ServerName, ".")
                            If PunktPos > 0 Then
                                '  Der dritte Punkt trennt den Index
                                PunktPos = InStr(PunktPos + 1, gAuftrag.ServerName, ".")
                                If PunktPos > 0 Then
                                    ' Ip Adresse ohne index
                                    Dim Adresse As String = Strings.Left(gAuftrag.ServerName, PunktPos)
                                    ' Index der IP Adresse
                                    Dim Index As String = Strings.Right(gAuftrag.ServerName, Strings.Len(gAuftrag.ServerName) - PunktPos)
                                    Dim IndexNr As Int16 = CShort(Index)

                                    sServerName = Adresse & CStr(CInt(IndexNr + gAuftrag.Station))

                                End If
                            End If
                        End If
                    End If
                    ' Stored so that later orders for this station skip the derivation.
                    SK(gAuftrag.Station).Adresse = sServerName
                End If
                ' Creates the station's UDP client only once. StartClient itself already sends a
                ' connect request.
                If SK(gAuftrag.Station).M_FlagListener = False Then StartClient(gAuftrag.Station)
                ' Until DatenAuswerten sees a successful connect response for this station, each
                ' order sends another connect request.
                If SK(gAuftrag.Station).ConnectedMessage = False Then
                    Init_Connection(gAuftrag.Station)
                End If
            End If

            ' Kommentar extrahieren
            gAuftrag.Kommentar = ""
            ' A trailing comment is split off the global name, first at the first "=", then at the
            ' first apostrophe, then at the first space; each step works on what the previous one
            ' left. For example, 1/2/10 'hall light becomes the name 1/2/10 with the comment hall
            ' light. The remaining name must match the address text that DatenAuswerten produces.
            Dim z1 As Integer = InStr(1, gAuftrag.GlobalName, "=", CompareMethod.Binary)
            If z1 > 0 Then
                gAuftrag.Kommentar = Strings.Right(gAuftrag.GlobalName, gAuftrag.GlobalName.Length - z1).Trim
                gAuftrag.GlobalName = Strings.Left(gAuftrag.GlobalName, z1 - 1).Trim
            End If
            z1 = InStr(1, gAuftrag.GlobalName, "'", CompareMethod.Binary)
            If z1 > 0 Then
                gAuftrag.Kommentar = Strings.Right(gAuftrag.GlobalName, gAuftrag.GlobalName.Length - z1).Trim
                gAuftrag.GlobalName = Strings.Left(gAuftrag.GlobalName, z1 - 1).Trim
            End If
            z1 = InStr(1, gAuftrag.GlobalName, " ", CompareMethod.Binary)
            If z1 > 0 Then
                gAuftrag.Kommentar = Strings.Right(gAuftrag.GlobalName, gAuftrag.GlobalName.Length - z1).Trim
                gAuftrag.GlobalName = Strings.Left(gAuftrag.GlobalName, z1 - 1).Trim
            End If

            ' Registers the cleaned name before the pseudo-variable checks, so pseudo-variable
            ' names are stored in lAuftrag as well. The structure is passed by value, so the table
            ' keeps the count as it is now, before a read sets it to -1.
            CheckGlobalName(gAuftrag)
            ' Event-mode read (refresh mode 2): nothing is sent. MyArray(30) is zeroed and the
            ' common block below reports completion. Later values come only from telegrams that
            ' DatenAuswerten forwards for this registration.
            If (gAuftrag.AuffrischModus = 2 And gAuftrag.Auftragstyp = 2) Then
                MyArray(30) = 0
                MyArray(25) = -1
            Else


                ' Names are compared in lower case, so the pseudo-variables match in any letter
                ' case.
                Select Case gAuftrag.GlobalName.ToLower

                    ' Reading status returns 1 in MyArray(30) while the station's connection is
                    ' confirmed, and 0 otherwise. Writing it in tunnel mode sends a disconnect
                    ' request followed by a new connect request.
                    Case "status"
                        If gAuftrag.Auftragstyp = 2 Then
                            If SK(gAuftrag.Station).ConnectedMessage = True Then
                                MyArray(30) = 1
                            Else
                                MyArray(30) = 0
                            End If
                        Else
                            Try

                                If MulticastFlag = False Then
                                    close_connection(gAuftrag.Station)
                                    Init_Connection(gAuftrag.Station)
                                End If
                            Catch ex As Exception

                            End Try

                        End If

                        BinNochDran = False
                        IsRunning = False
                        Exit Sub


                    ' Reading returns the station's error status. Writing stores the written value
                    ' as the new status. If that value has bit &H10, the station is first
                    ' disconnected, its client is stopped and both of its flags are cleared, so
                    ' the next order rebuilds the connection through StartClient. For example,
                    ' writing 17 (&H11) reconnects and leaves the status at 17.
                    Case "dranetra_error_status"
                        FlagErrorStatusAktiv = True
                        If gAuftrag.Auftragstyp = 2 Then
                            MyArray(30) = FehlerStation(gAuftrag.Station).Status
                        End If
                        If gAuftrag.Auftragstyp = 3 Then
                            If (MyArray(30) And &H10) > 0 Then
                                If SK(gAuftrag.Station).UDPclient IsNot Nothing Then
                                    Try
                                        If MulticastFlag = False Then
                                            close_connection(gAuftrag.Station)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If SK(gAuftrag.Station).UDPclient.IsConntected() Then
                                            SK(gAuftrag.Station).UDPclient.Stop()
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                SK(gAuftrag.Station).M_FlagListener = False
                                SK(gAuftrag.Station).ConnectedMessage = False
                            End If

                            FehlerStation(gAuftrag.Station).Status = MyArray(30)
                        End If



                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl

                        BinNochDran = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        IsRunning = False
                        Exit Sub

                    ' Reads or overwrites the station's error counter in place of a bus access.
                    Case "dranetra_error_count"

                        If gAuftrag.Auftragstyp = 2 Then
                            MyArray(30) = FehlerStation(gAuftrag.Station).Anzahl
                        End If
                        If gAuftrag.Auftragstyp = 3 Then
                            FehlerStation(gAuftrag.Station).Anzahl = MyArray(30)
                        End If

                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        MyArray(25) = gAuftrag.Anzahl

                        BinNochDran = False
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                        IsRunning = False
                        Exit Sub
                End Select
                ' Remembers the first order seen for a station. fAnz stays nonzero afterwards
                ' unless that order had a count of 0.
                If FehlerStation(gAuftrag.Station).fAnz = 0 Then
                    FehlerStation(gAuftrag.Station).fGR = gAuftrag.GR
                    FehlerStation(gAuftrag.Station).fPV = gAuftrag.PV
                    FehlerStation(gAuftrag.Station).fAnz = gAuftrag.Anzahl
                End If

                If MulticastFlag = True Then

                Else


                    ' On Windows CE the station is pinged before sending, at most once per more
                    ' than 10 GetSeconds units. lastTime starts at 0, so the first order always
                    ' pings. Because lastTime is static, one timer serves all stations of this
                    ' instance.
                    If Environment.OSVersion.Platform = PlatformID.WinCE Then
                        Static lastTime As Long = 0
                        Dim newTime As Long = GetSeconds()
                        If (newTime - lastTime) > 10 Then
                            lastTime = newTime
                            Dim gutesenden As Boolean = PingStation(SK(gAuftrag.Station).Adresse)
                            ' A failed ping sets the status to 0 and counts the failure, wrapping
                            ' to 1 above 32000. It also stops the client and clears both flags so
                            ' a later order reconnects, then reports the order as finished without
                            ' sending anything.
                            If gutesenden = False Then

                                FehlerStation(gAuftrag.Station).Status = 0
                                FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                                If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 1
                                If SK(gAuftrag.Station).UDPclient IsNot Nothing Then

                                    Try
                                        If SK(gAuftrag.Station).UDPclient.IsConntected Then
                                            SK(gAuftrag.Station).UDPclient.Stop()
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                SK(gAuftrag.Station).M_FlagListener = False
                                SK(gAuftrag.Station).ConnectedMessage = False
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "No Ping for " & SK(gAuftrag.Station).Adresse, -1, MyArray)
                                MyArray(13) = gAuftrag.GR
                                MyArray(14) = gAuftrag.PV
                                MyArray(25) = gAuftrag.Anzahl

                                BinNochDran = False
                                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                                IsRunning = False
                                Exit Sub
                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Ping ok " & SK(gAuftrag.Station).Adresse, -1, MyArray)

                            End If


                        End If
                    End If

                End If


                ' Read request from the broadcast source address to the order's address. The count
                ' is set to -1 so that the completion below reports -1; the value itself arrives
                ' later as an event.
                If gAuftrag.Auftragstyp = 2 Then

                    ReadValue(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName)


                    gAuftrag.Anzahl = -1
                End If

                ' Write orders log the first value word, then encode MyArray by variable type.
                ' Type 1 is a bit and 2 a byte; 0, 3 and 7 are words; 4 is a double word and 5 a
                ' real, both built from two words (30 low, 31 high); 6 is text. Other types send
                ' nothing.
                If gAuftrag.Auftragstyp = 3 Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write value for " & gAuftrag.GlobalName & "  " & MyArray(30).ToString, -1, MyArray)
                    Select Case gAuftrag.VarTyp

                        Case 1
                            WriteValueBit(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, MyArray(30))
                        Case 2
                            WriteValueByte(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, MyArray(30))
                        Case 0, 3, 7 ' Word
                            WriteValueWord(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, MyArray(30))
                        Case 4 ' Doppelwort
                            ' I2Dint puts MyArray(30) in the low half and MyArray(31) in the high
                            ' half, so 1 and 2 give 131073.
                            WriteValueDint(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, I2Dint(MyArray(30), MyArray(31)))
                        Case 5 ' Realvariable
                            WriteValueSingle(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, I2Single(MyArray(30), MyArray(31)))
                        ' Text is unpacked from Anzahl words starting at MyArray(30), two
                        ' characters per word, high byte first, and zero bytes become spaces. For
                        ' example, word &H4142 gives AB and word &H4100 gives A followed by a
                        ' space. A positive data range then shortens the text, so a range of 3
                        ' turns ABCD into ABC.
                        Case 6 ' Text

                            Dim Byte_Array_Text As Byte()
                            Dim Text$ = ""
                            Dim iWort%
                            Dim DByte(1) As Char
                            ' 2 Zeichen per Word
                            For iWort = 1 To gAuftrag.Anzahl
                                Byte_Array_Text = BitConverter.GetBytes(MyArray(29 + iWort))
                                DByte(0) = Strings.Chr(Byte_Array_Text(0))
                                If Byte_Array_Text(0) = 0 Then
                                    DByte(0) = " "
                                End If
                                DByte(1) = Strings.Chr(Byte_Array_Text(1))
                                If Byte_Array_Text(1) = 0 Then
                                    DByte(1) = " "
                                End If

                                If DByte(0) <> Chr(0) Then
                                    Text$ = Text$ + DByte(1)
                                End If


                                If DByte(1) <> Chr(0) Then
                                    Text$ = Text$ + DByte(0)
                                End If
                            Next
                            If gAuftrag.Datenbereich > 0 Then
                                Text$ = Strings.Left(Text$, gAuftrag.Datenbereich)
                            End If
                            WriteValueString(gAuftrag.Station, "&HFFFF", gAuftrag.GlobalName, Text$)
                    End Select
                End If

                ' When the station's status has bit &H8, completion is reported here and the
                ' clearing of bit &H2 below is skipped.
                If (FehlerStation(gAuftrag.Station).Status And &H8) > 0 Then
                    MyArray(13) = gAuftrag.GR
                    MyArray(14) = gAuftrag.PV
                    MyArray(25) = gAuftrag.Anzahl

                    BinNochDran = False
                    m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

                    IsRunning = False
                    Exit Sub
                End If

            End If



            ' Common completion: GR, PV and the count go back into MyArray for the host.
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            MyArray(25) = gAuftrag.Anzahl

            Dim gotessegen As Boolean = True

            IsRunning = False


            If gotessegen = True Then
                ' Clears bit &H2 by subtraction only when it is set, so the other bits survive: a
                ' status of 3 becomes 1.
                If (FehlerStation(gAuftrag.Station).Status And &H2) > 0 Then FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status - 2
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)

            Else
                FehlerStation(gAuftrag.Station).Status = FehlerStation(gAuftrag.Station).Status Or &H2
                FehlerStation(gAuftrag.Station).Anzahl = FehlerStation(gAuftrag.Station).Anzahl + 1
                If FehlerStation(gAuftrag.Station).Anzahl > 32000 Then FehlerStation(gAuftrag.Station).Anzahl = 0
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR", 10000 + i, MyArray)

            End If

        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
            IsRunning = False
            If m_DRANETRA_Status IsNot Nothing Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR " & ex.Message, -1, MyArray)
        End Try
    End Sub

    ''' <summary>
    ''' Registers an order under station#name. An existing entry is replaced, so the most recent
    ''' order for an address decides how telegrams for it are treated. If a write order (type 3) was
    ''' registered last, DatenAuswerten only logs incoming telegrams for that address instead of
    ''' forwarding them. Empty names are skipped, and a failure is reported with code -2.
    ''' </summary>
    Public Sub CheckGlobalName(ByVal gauftrag As Auftrag_Structure)
        Try
            If gauftrag.GlobalName.Length = 0 Then Exit Sub
            Dim add As Boolean
            Dim varname As String = gauftrag.Station.ToString & "#" & gauftrag.GlobalName
            ' Auftragsdaten zum Auftag addieren
            add = True

            If lAuftrag.Count > 0 Then
                If lAuftrag.ContainsKey(varname) Then
                    lAuftrag(varname) = gauftrag
                    Exit Sub
                End If
            End If
            If add = True Then

                lAuftrag.Add(varname, gauftrag)

            End If
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "fehler CheckGlobalname", -2, MyArray)
        End Try

    End Sub
    ''' <summary>
    ''' Looks an order up by station and address text. A miss returns an empty structure whose
    ''' GlobalName is an empty string, and callers test for that.
    ''' </summary>
    Private Function GetAuftrag(ByVal iStation As Integer, ByVal GlobalName As String) As Auftrag_Structure
        Dim gast As Auftrag_Structure
        gast = Nothing
        gast.GlobalName = ""
        If lAuftrag.Count = 0 Then Return gast
        If IsNothing(GlobalName) = False Then
            If GlobalName.Length > 0 Then
                Dim varname As String = iStation.ToString & "#" & GlobalName
                If lAuftrag.ContainsKey(varname) Then
                    Dim mo As Object = lAuftrag.Item(varname)

                    ' Unboxes a copy, so changing m does not change the stored entry.
                    Dim m As Auftrag_Structure = mo

                    gast = m
                    Return gast
                End If
            End If
        End If
        Return gast
    End Function


    ''' <summary>
    ''' Creates and starts the station's UDP client with Proc_NeueDaten as its data callback, binds
    ''' it to EigenerPort (or to 3671 when that is 0), and sends the connect request. The listener
    ''' flag is set first, so a second call does nothing until StopClient or GoForGold clears it.
    ''' </summary>
    Public Sub StartClient(ByVal iStation As Integer)

        If SK(iStation).M_FlagListener = False Then
            SK(iStation).M_FlagListener = True
            Dim newMessageEvent As NeueDaten = New NeueDaten(AddressOf Me.Proc_NeueDaten)
            SK(iStation).UDPclient = New TinyClient(iStation, newMessageEvent)
            SK(iStation).UDPclient.Station = iStation
            SK(iStation).Port = SK(iStation).EigenerPort
            If SK(iStation).Port = 0 Then
                SK(iStation).UDPclient.ClientPort = 3671
            Else
                SK(iStation).UDPclient.ClientPort = SK(iStation).Port
            End If
            SK(iStation).UDPclient.Encode = EncodingType.ASCII
            SK(iStation).UDPclient.Protocol = System.Net.Sockets.ProtocolType.Udp
            SK(iStation).UDPclient.Start()
            Init_Connection(iStation)
        End If

    End Sub
    ''' <summary>
    ''' Sends a disconnect request, ignoring errors, and raises the shared stop flag. It then stops
    ''' the client, waits 100 ms and drops the reference, so StartClient can build a new client.
    ''' ConnectedMessage is left as it is.
    ''' </summary>
    Public Sub StopClient(ByVal iStation As Integer)
        Try
            Try
                close_connection(iStation)
            Catch ex As Exception

            End Try
            EVENT_THREAD_beenden = True
            SK(iStation).UDPclient.Stop()
            Sleep(100)
            SK(iStation).UDPclient = Nothing ' Die Referenz löschen

            SK(iStation).M_FlagListener = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Data callback from one station's TinyClient. It copies the received bytes into a newly
    ''' allocated 4097-byte buffer, starting at the station's current buffer length, which
    ''' LeereBuffer resets to 0 after each parsed frame. It then parses the buffer with
    ''' DatenAuswerten.
    ''' </summary>
    Public Sub Proc_NeueDaten(ByVal sstation As Integer)
        '18 00 f0 AC 42 00 01 02 03 04 30 0D 31 2D 02 58 00 00 0D 0A
        Try
            Dim i As Integer = 0
            Dim length As Integer
            length = (SK(sstation).UDPclient.GetBytes).Length
            i = sstation

            If length > 0 Then
                SK(i).Status = 1
                SK(i).UDPBuffer = New Byte(4096) {}

                ' Copies only when the datagram fits into the space behind the bytes already
                ' counted.
                If length < SK(i).UDPBuffer.Length - SK(i).UDPBufferLength Then
                    Dim Zeiger As Integer = SK(i).UDPBufferLength
                    Array.Copy(CType(SK(i).UDPclient.GetBytes, [Byte]()), 0, SK(i).UDPBuffer, Zeiger, length)
                    SK(i).UDPBufferLength = Zeiger + length

                    If SK(i).UDPBufferLength > SK(i).UDPBuffer.Length Then
                        SK(i).UDPBufferLength = SK(i).UDPBuffer.Length
                    End If
                End If
                DatenAuswerten(i)
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends one echo request over a raw socket and waits for readable data, up to 0.5 s on Windows
    ''' CE and 0.2 s elsewhere, since Socket.Select takes microseconds. A reply counts only if bytes
    ''' 12 to 15 of the received IPv4 header, written as dotted decimal, equal ipAddr. ipAddr must
    ''' therefore be plain dotted decimal such as 192.168.1.20. No reply, a mismatch or a packet
    ''' shorter than 24 bytes gives False.
    ''' </summary>
    Public Function PingStation(ByVal ipAddr As String) As Boolean
        Dim SendenOK As Boolean = False
        Const PROTOCOL As Int32 = 1 'ProtocolType.Icmp
        Dim retcode As Int32

        Dim timeout As Int32
        If Environment.OSVersion.Platform = PlatformID.WinCE Then
            timeout = 500000
        Else
            timeout = 100000 'microseconds 
            timeout = 200000 'microseconds 
        End If

        Dim packet(240) As Byte

        Dim ICMP_Echo_request_Packet() As Byte = _
        {&H8, &H0, &HF7, &HFF, &H0, &H0, &H0, &H0, _
         &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Dim icmp_socket As Socket = Nothing
        Try

            Dim listSockets As New ArrayList
            Dim IPep As New IPEndPoint(IPAddress.Parse(ipAddr), 7)
            icmp_socket = New Socket(AddressFamily.InterNetwork, SocketType.Raw, PROTOCOL)
            listSockets.Add(icmp_socket)

            retcode = icmp_socket.SendTo(ICMP_Echo_request_Packet, _
                                         ICMP_Echo_request_Packet.GetLength(0), _
                                         SocketFlags.None, IPep)

            'select returns 
            'positive if the connection is successful, 
            'zero if the Time-Out limit is reached, 
            'negative on error. 
            Socket.Select(listSockets, Nothing, Nothing, timeout)

            ' Socket.Select removes sockets that are not readable from the list, so a non-empty
            ' list means a packet is waiting.
            If listSockets.Count > 0 Then
                Dim recvd As Integer = icmp_socket.Receive(packet, 240, SocketFlags.None)
                icmp_socket.Close()
                icmp_socket = Nothing

                If recvd >= 24 Then
                    Dim checkAddr As String = packet(12).ToString & "." & _
                                             packet(13).ToString & "." & _
                                             packet(14).ToString & "." & _
                                             packet(15).ToString
                    If checkAddr = ipAddr Then
                        Return True
                    End If
                End If
            Else
                icmp_socket.Close()
                icmp_socket = Nothing
                Return False
            End If

        Catch e As SocketException
            Return True
        Catch e As Exception
            MsgBox("allgemein=" & e.ToString)
        Finally
            If icmp_socket IsNot Nothing Then icmp_socket.Close()
        End Try
    End Function
    ''' <summary>
    ''' Splits the first control byte bit by bit, with bits 2 and 3 forming a priority from 0 to 3.
    ''' For example, &amp;HBC (1011 1100) gives Fehler 0, Bestätigung 0, Priorität 3,
    ''' SystemBroadcast 1, Wiederholung 1 and Telegramtyp 1. Bit 6 is not read.
    ''' </summary>
    Private Function GetSTRG1(ByVal strg As Byte) As STRG_type1
        Dim myBefehl As STRG_type1
        myBefehl = Nothing
        If (strg And 1) > 0 Then myBefehl.Fehler = 1 Else myBefehl.Fehler = 0
        If (strg And 2) > 0 Then myBefehl.Bestätigung = 1 Else myBefehl.Bestätigung = 0
        If (strg And 4) > 0 Then myBefehl.Priorität = 1
        If (strg And 8) > 0 Then myBefehl.Priorität = myBefehl.Priorität + 2
        If (strg And &H10) > 0 Then myBefehl.SystemBroadcast = 1 Else myBefehl.SystemBroadcast = 0
        If (strg And &H20) > 0 Then myBefehl.Wiederholung = 1 Else myBefehl.Wiederholung = 0
        If (strg And &H80) > 0 Then myBefehl.Telegramtyp = 1 Else myBefehl.Telegramtyp = 0
        Return myBefehl
    End Function
    ''' <summary>
    ''' Splits the second control byte: bits 0 to 3 give a value from 0 to 15, bits 4 to 6 a value
    ''' from 0 to 7, and bit 7 the address type. For example, &amp;HE0 gives 0, 6 and 1.
    ''' </summary>
    Private Function GetSTRG2(ByVal strg As Byte) As STRG_type2
        Dim myBefehl As STRG_type2
        myBefehl = Nothing
        If (strg And 1) > 0 Then myBefehl.ErweitertesTelegrammFormat = 1
        If (strg And 2) > 0 Then myBefehl.ErweitertesTelegrammFormat = myBefehl.ErweitertesTelegrammFormat + 2
        If (strg And 4) > 0 Then myBefehl.ErweitertesTelegrammFormat = myBefehl.ErweitertesTelegrammFormat + 4
        If (strg And 8) > 0 Then myBefehl.ErweitertesTelegrammFormat = myBefehl.ErweitertesTelegrammFormat + 8

        If (strg And &H10) > 0 Then myBefehl.Routingzähler = 1
        If (strg And &H20) > 0 Then myBefehl.Routingzähler = myBefehl.Routingzähler + 2
        If (strg And &H40) > 0 Then myBefehl.Routingzähler = myBefehl.Routingzähler + 4

        If (strg And &H80) > 0 Then myBefehl.Adresstyp = 1
        Return myBefehl
    End Function
    ''' <summary>
    ''' Turns an address text into two address bytes. Any text containing &amp;HFFFF becomes FF FF
    ''' with B2 set to 0. Text with a slash is a group address and adds &amp;H80 to B2, and anything
    ''' else is parsed as a physical address. For group addresses B2 is added to rather than
    ''' assigned, so callers rely on the earlier source call having set it to 0.
    ''' </summary>
    Private Sub To_Adress(ByVal Adresse As String, ByRef B0 As Byte, ByRef B1 As Byte, ByRef B2 As Byte)
        If InStr(Adresse, "&HFFFF") > 0 Then
            B0 = 255
            B1 = 255
            B2 = 0
        ElseIf InStr(Adresse, "/") > 0 Then
            To_Grup_Adress(Adresse, B0, B1)
            B2 = B2 + &H80
        Else
            To_Phys_Adress(Adresse, B0, B1)
        End If
    End Sub
    ''' <summary>
    ''' Packs a physical address a.b.c: the low four bits of a go into the high nibble of B0, the
    ''' low four bits of b into its low nibble, and c into B1. For example, 1.1.5 gives &amp;H11 and
    ''' 5. Exactly three parts are expected.
    ''' </summary>
    Private Sub To_Phys_Adress(ByVal Adresse As String, ByRef B0 As Byte, ByRef B1 As Byte)
        Dim teile() As String = Split(Adresse, ".")
        Dim erg As Integer = 0
        If teile.Length = 3 Then
            Dim v As Integer
            v = teile(0)
            If (v And 1) > 0 Then erg = erg + &H10
            If (v And 2) > 0 Then erg = erg + &H20
            If (v And 4) > 0 Then erg = erg + &H40
            If (v And 8) > 0 Then erg = erg + &H80

            v = teile(1)
            If (v And 1) > 0 Then erg = erg + &H1

            If (v And 2) > 0 Then erg = erg + &H2
            If (v And 4) > 0 Then erg = erg + &H4
            If (v And 8) > 0 Then erg = erg + &H8

        End If
        B0 = erg
        B1 = CByte(teile(2))
    End Sub
    ''' <summary>
    ''' Renders a 16-bit source value as a physical address from bits 12 to 15, bits 8 to 11 and the
    ''' low byte, joined with dots. For example, &amp;H1105 gives 1.1.5, the inverse of
    ''' To_Phys_Adress. Values from B2I above &amp;H7FFF arrive negative, but the sign-extended
    ''' Integer keeps bits 0 to 15, so the masks still work.
    ''' </summary>
    Private Function Get_Phys_Adress(ByVal Wert As Integer) As String
        Dim Re1 As Integer ' Hauptgruppe
        Dim Re2 As Integer ' Mittelgruppe
        Dim Re3 As Integer ' Untergruppe
        Dim erg As String
        Re1 = 0
        Re2 = 0
        Re3 = 0
        If (Wert And &H1) > 0 Then Re1 = Re1 + 1 ' Bit 0
        If (Wert And &H2) > 0 Then Re1 = Re1 + 2 ' Bit 1
        If (Wert And &H4) > 0 Then Re1 = Re1 + 4 ' Bit 2
        If (Wert And &H8) > 0 Then Re1 = Re1 + 8 ' Bit 3
        If (Wert And &H10) > 0 Then Re1 = Re1 + 16 ' Bit 4
        If (Wert And &H20) > 0 Then Re1 = Re1 + 32 ' Bit 5
        If (Wert And &H40) > 0 Then Re1 = Re1 + 64 ' Bit 6
        If (Wert And &H80) > 0 Then Re1 = Re1 + 128 ' Bit 7
        If (Wert And &H100) > 0 Then Re2 = Re2 + 1 ' Bit 8
        If (Wert And &H200) > 0 Then Re2 = Re2 + 2 ' Bit 9
        If (Wert And &H400) > 0 Then Re2 = Re2 + 4 ' Bit 10
        If (Wert And &H800) > 0 Then Re2 = Re2 + 8 ' Bit 11
        If (Wert And &H1000) > 0 Then Re3 = Re3 + 1 ' Bit 12
        If (Wert And &H2000) > 0 Then Re3 = Re3 + 2 ' Bit 13
        If (Wert And &H4000) > 0 Then Re3 = Re3 + 4 ' Bit 14
        If (Wert And &H8000) > 0 Then Re3 = Re3 + 8 ' Bit 15
        erg = Re3.ToString & "." & Re2.ToString & "." & Re1.ToString
        Return erg
    End Function
    ''' <summary>
    ''' Packs a three-level group address m/n/s: bits 0 to 3 of m go to bits 3 to 6 of B0, bits 0 to
    ''' 2 of n to bits 0 to 2, and s into B1. For example, 1/2/10 gives &amp;H0A and 10. Higher bits
    ''' of m and n are dropped, and an s above 255 makes CByte throw.
    ''' </summary>
    Private Sub To_Grup_Adress(ByVal Adresse As String, ByRef B0 As Byte, ByRef B1 As Byte)
        Dim teile() As String = Split(Adresse, "/")
        Dim erg As Integer = 0
        If teile.Length = 3 Then
            Dim v As Integer
            v = teile(0)
            If (v And 1) > 0 Then erg = erg + &H8 ' Bit 0
            If (v And 2) > 0 Then erg = erg + &H10 ' Bit 1
            If (v And 4) > 0 Then erg = erg + &H20 ' Bit 2
            If (v And 8) > 0 Then erg = erg + &H40 ' Bit 3

            v = teile(1)
            If (v And 1) > 0 Then erg = erg + &H1 ' Bit 0
            If (v And 2) > 0 Then erg = erg + &H2 ' Bit 1
            If (v And 4) > 0 Then erg = erg + &H4 ' Bit 2

            B0 = erg
            B1 = CByte(teile(2))

        ElseIf teile.Length = 2 Then

        End If
    End Sub
    ''' <summary>
    ''' Renders a value as a two-level group address, with bits 11 to 14 before the slash and bits 0
    ''' to 10 after it; bit 15 is ignored. For example, &amp;H0A0A gives 1/522.
    ''' </summary>
    Private Function Get_Grupp_Adress_2Ebenen(ByVal Wert As Integer) As String
        Dim Re1 As Integer ' Hauptgruppe
        Dim Re2 As Integer ' Mittelgruppe
        Dim Re3 As Integer ' Untergruppe
        Dim erg As String
        Re1 = 0
        Re2 = 0
        Re3 = 0
        If (Wert And &H1) > 0 Then Re1 = Re1 + 1               ' Bit 0
        If (Wert And &H2) > 0 Then Re1 = Re1 + 2               ' Bit 1
        If (Wert And &H4) > 0 Then Re1 = Re1 + 4               ' Bit 2
        If (Wert And &H8) > 0 Then Re1 = Re1 + 8               ' Bit 3
        If (Wert And &H10) > 0 Then Re1 = Re1 + 16             ' Bit 4
        If (Wert And &H20) > 0 Then Re1 = Re1 + 32             ' Bit 5
        If (Wert And &H40) > 0 Then Re1 = Re1 + 64             ' Bit 6
        If (Wert And &H80) > 0 Then Re1 = Re1 + 128            ' Bit 7
        If (Wert And &H100) > 0 Then Re1 = Re1 + 256           ' Bit 8
        If (Wert And &H200) > 0 Then Re1 = Re1 + 512           ' Bit 9
        If (Wert And &H400) > 0 Then Re1 = Re1 + 1024          ' Bit 10

        If (Wert And &H800) > 0 Then Re2 = Re2 + 1             ' Bit 11
        If (Wert And &H1000) > 0 Then Re2 = Re2 + 2            ' Bit 12
        If (Wert And &H2000) > 0 Then Re2 = Re2 + 4            ' Bit 13
        If (Wert And &H4000) > 0 Then Re2 = Re2 + 8            ' Bit 14

        erg = Re2.ToString & "/" & Re1.ToString
        Return erg

    End Function
    ''' <summary>
    ''' Renders a value as a three-level group address from bits 11 to 14, bits 8 to 10 and the low
    ''' byte. For example, &amp;H0A0A gives 1/2/10, the inverse of To_Grup_Adress. DatenAuswerten
    ''' uses this text as the lookup key.
    ''' </summary>
    Private Function Get_Grupp_Adress_3Ebenen(ByVal Wert As Integer) As String
        Dim Re1 As Integer ' Hauptgruppe
        Dim Re2 As Integer ' Mittelgruppe
        Dim Re3 As Integer ' Untergruppe
        Dim erg As String
        Re1 = 0
        Re2 = 0
        Re3 = 0
        If (Wert And &H1) > 0 Then Re1 = Re1 + 1               ' Bit 0
        If (Wert And &H2) > 0 Then Re1 = Re1 + 2               ' Bit 1
        If (Wert And &H4) > 0 Then Re1 = Re1 + 4               ' Bit 2
        If (Wert And &H8) > 0 Then Re1 = Re1 + 8               ' Bit 3
        If (Wert And &H10) > 0 Then Re1 = Re1 + 16             ' Bit 4
        If (Wert And &H20) > 0 Then Re1 = Re1 + 32             ' Bit 5
        If (Wert And &H40) > 0 Then Re1 = Re1 + 64             ' Bit 6
        If (Wert And &H80) > 0 Then Re1 = Re1 + 128            ' Bit 7

        If (Wert And &H100) > 0 Then Re2 = Re2 + 1             ' Bit 8
        If (Wert And &H200) > 0 Then Re2 = Re2 + 2             ' Bit 9
        If (Wert And &H400) > 0 Then Re2 = Re2 + 4             ' Bit 10

        If (Wert And &H800) > 0 Then Re3 = Re3 + 1             ' Bit 11
        If (Wert And &H1000) > 0 Then Re3 = Re3 + 2            ' Bit 12
        If (Wert And &H2000) > 0 Then Re3 = Re3 + 4            ' Bit 13
        If (Wert And &H4000) > 0 Then Re3 = Re3 + 8            ' Bit 14

        erg = Re3.ToString & "/" & Re2.ToString & "/" & Re1.ToString
        Return erg
    End Function
    ''' <summary>
    ''' Parses one frame held in the station's buffer. The frame must start with 06 10; bytes 2 and
    ''' 3 give the service type and bytes 4 and 5 the total length, both big-endian. If fewer bytes
    ''' are buffered than the length says, it returns without clearing the buffer; otherwise it
    ''' handles the service and clears the buffer. Connection responses update the station's
    ''' connection state, and tunnelling requests and routing indications are decoded into a value
    ''' that goes to the host when the destination address is registered.
    ''' </summary>
    Public Sub DatenAuswerten(ByVal iStation As Integer)
        Try

            ' Always True, so the dumps and event messages below are logged regardless of
            ' DebugMode.
            Dim debug As Boolean = True
            If SK(iStation).UDPBuffer(0) = &H6 And SK(iStation).UDPBuffer(1) = &H10 Then
                If debug = True Then
                    If SK(iStation).UDPBufferLength > 0 Then
                        Dim tmp$ = "<- ["
                        tmp = tmp & SK(0).Adresse & "] "
                        For i As Integer = 1 To SK(iStation).UDPBufferLength
                            tmp = tmp & Hex(SK(iStation).UDPBuffer(i - 1)) & ";"
                        Next
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, tmp, -1, MyArray)
                    End If
                End If
                Dim lLength As Integer = B2I(SK(iStation).UDPBuffer(4), SK(iStation).UDPBuffer(5))

                If SK(iStation).UDPBufferLength >= lLength Then
                    Dim ZeigerNext As Integer = 0

                    Dim PackageType As Integer = B2I(SK(iStation).UDPBuffer(ZeigerNext + 2), SK(iStation).UDPBuffer(ZeigerNext + 3))
                    Select Case CType(PackageType, ServiceType)
                        Case ServiceType.SearchRequest
                        Case ServiceType.SearchResponse           '&H202
                        Case ServiceType.DescriptionRequest       '&H203
                        Case ServiceType.DescriptionResponse      '&H204
                        Case ServiceType.ConnectRequest           '&H205
                        Case ServiceType.DisconnectRequest
                            ' A disconnect request from the gateway marks the station as not
                            ' connected, so the next order sends a new connect request.
                            SK(iStation).DisConnectedMessage = True
                            SK(iStation).ConnectedMessage = False
                        Case ServiceType.TunnelingAck
                        Case ServiceType.RoutingLostMessage
                        Case ServiceType.ConnectResponse          '&H206
                            ' A status byte 7 of 0 means accepted. Byte 6 then becomes the channel
                            ' ID used in every later tunnelling frame, a state request is sent,
                            ' and the shared sequence counter restarts at 0. The station is also
                            ' marked connected and its error status becomes 1. Any other status
                            ' only logs an error.
                            Dim Antwort As Integer = CInt(SK(iStation).UDPBuffer(7))
                            If Antwort = 0 Then
                                SK(iStation).Channel_ID = SK(iStation).UDPBuffer(6)

                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Conection Okay, ID " & SK(iStation).Channel_ID.ToString, -2, MyArray)
                                ConnectionStateRequest(iStation)
                                SequenceCounter = 0
                                SK(iStation).DisConnectedMessage = False
                                SK(iStation).ConnectedMessage = True
                                FehlerStation(iStation).Status = 1


                            Else
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "-ERROR Socket", 10000, MyArray)
                            End If
                        Case ServiceType.DisconnectResponse      '&H20A

                            Dim Antwort As Integer = CInt(SK(iStation).UDPBuffer(7))

                            If Antwort = &H21 Then
                                'E_ID Nicht vergeben
                                If debug = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "unknown ID " & SK(iStation).UDPBuffer(6).ToString, -1, MyArray)
                            Else
                                If debug = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Disconnect OK !", -1, MyArray)
                            End If
                            SequenceCounter = 0
                        ' Tunnelling requests carry a 4-byte connection part before the payload,
                        ' so modus shifts every later offset by 4. Routing indications have no
                        ' such part and use offset 0. Byte 8 of a tunnelling request is the
                        ' sequence counter that the acknowledgement echoes.
                        Case ServiceType.TunnelingRequest, ServiceType.RoutingIndication '&H420
                            Dim X As Integer = 0
                            Dim e_id As Integer = 0
                            Dim SC As Byte = 0
                            Dim reserved As Integer = 0
                            Dim modus As Integer = 0
                            Select Case CType(PackageType, ServiceType)

                                Case ServiceType.TunnelingRequest
                                    e_id = SK(iStation).UDPBuffer(ZeigerNext + 6)
                                    X = SK(iStation).UDPBuffer(ZeigerNext + 7)
                                    SC = SK(iStation).UDPBuffer(ZeigerNext + 8)
                                    If SC = SequenceCounter Then

                                    End If
                                    reserved = SK(iStation).UDPBuffer(ZeigerNext + 9)
                                    modus = 4
                                Case ServiceType.RoutingIndication

                            End Select

                            Dim Ad_Low As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 6)

                            Dim Ad_High As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 7)
                            Dim Len_DL As Integer
                            ' The byte at modus+7 is a count of extra bytes that are skipped
                            ' before the control fields; 0 means none. For a tunnelling request
                            ' with 0 here, the control bytes are at 12 and 13, the source at 14
                            ' and 15, the destination at 16 and 17, the data length at 18, and the
                            ' data starts at 19.
                            If Ad_High = 0 Then
                            Else
                                Len_DL = Ad_High
                                ZeigerNext = ZeigerNext + Len_DL
                            End If

                            Dim MyBef1 As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 8)
                            Dim MyBef As STRG_type1 = GetSTRG1(MyBef1)
                            Dim MyBef2 As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 9)
                            Dim MyBef22 As STRG_type2 = GetSTRG2(MyBef2)
                            Dim Source As Integer = B2I(SK(iStation).UDPBuffer(ZeigerNext + modus + 10), SK(iStation).UDPBuffer(ZeigerNext + modus + 11))
                            Dim Ziel As Integer = B2I(SK(iStation).UDPBuffer(ZeigerNext + modus + 12), SK(iStation).UDPBuffer(ZeigerNext + modus + 13))

                            Dim slader As String = Get_Phys_Adress(Source)
                            Dim sladed As String = ""
                            ' The destination is rendered as a physical address or as three-level
                            ' group text, depending on bit 7 of the second control byte.
                            If MyBef22.Adresstyp = 0 Then
                                sladed = Get_Phys_Adress(Ziel)
                            Else
                                sladed = Get_Grupp_Adress_3Ebenen(Ziel)
                            End If

                            ' The length byte counts the data after its first byte, so one is
                            ' added. The frame is discarded when the result is below 2 or when its
                            ' data would run past the buffered bytes.
                            Dim len_NPDU As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 14) + 1
                            If len_NPDU < 2 OrElse ZeigerNext + modus + 14 + len_NPDU >= SK(iStation).UDPBufferLength Then
                                LeereBuffer(iStation)
                                Exit Sub
                            End If
                            Dim NPDU() As Byte
                            ReDim NPDU(len_NPDU - 1)
                            Dim i As Integer
                            For i = 1 To len_NPDU
                                Dim datum As Integer = SK(iStation).UDPBuffer(ZeigerNext + modus + 14 + i)
                                NPDU(i - 1) = datum
                            Next

                            ' 1056 is &H420, a tunnelling request; only those are acknowledged,
                            ' and routing indications are not.
                            If PackageType = 1056 Then
                                SendACK(iStation, SC)
                            End If
                            Dim read_request As Boolean = False
                            Dim write_request As Boolean = False
                            ' Bit &H40 of the second data byte is taken as a reply marker and
                            ' removed, and bit &H80 marks a write. For example, data 00 41 gives
                            ' read_request True and the value 1, while 00 81 keeps the value &H81,
                            ' that is 129.
                            If (NPDU(1) And &H40) > 0 Then
                                read_request = True
                                NPDU(1) = NPDU(1) - &H40
                            End If
                            If (NPDU(1) And &H80) > 0 Then
                                write_request = True
                            End If
                            Dim teststring As String = ""
                            Dim eventvalue As Int32
                            Dim eventvalueint As Int32
                            Dim eventvaluesingle As Single
                            Dim Unti As String
                            ' Values depend on the data length. With 2 bytes the value comes from
                            ' the second byte and with 3 bytes from the third; 4 bytes are read as
                            ' a big-endian 16-bit value (0C 1A gives 3098). With 6 or more bytes,
                            ' four bytes are read big-endian as Integer and Single (41 20 00 00
                            ' gives 10.0 as Single), and a length of 5 places three bytes in the
                            ' upper three bytes of a 32-bit value. Unti collects the data bytes
                            ' from the third one on as characters for text variables.
                            If len_NPDU < 3 Then
                                teststring = teststring & "0x" & Hex(NPDU(1))
                                eventvalue = NPDU(1)
                            Else
                                teststring = ""
                                For i = 2 To NPDU.Length - 1
                                    teststring = teststring & "0x" & Hex(NPDU(i)) & " , "
                                    Unti = Unti & Chr(NPDU(i))
                                Next
                                Select Case len_NPDU
                                    Case 3
                                        eventvalue = NPDU(2)
                                        eventvalueint = eventvalue
                                    Case 4
                                        eventvalue = B2I(NPDU(2), NPDU(3))
                                        eventvalueint = eventvalue
                                    Case 5
                                        ' Float Wert
                                        ' Zeichen vertauscht               
                                        Dim bytem2(3) As Byte
                                        bytem2(0) = 0
                                        bytem2(1) = NPDU(4)
                                        bytem2(2) = NPDU(3)
                                        bytem2(3) = NPDU(2)
                                        eventvalueint = BitConverter.ToInt32(bytem2, 0)
                                        eventvaluesingle = BitConverter.ToSingle(bytem2, 0)


                                    Case 6
                                        Dim bytem2 As Byte() = New Byte(3) {}
                                        bytem2(0) = NPDU(5)
                                        bytem2(1) = NPDU(4)
                                        bytem2(2) = NPDU(3)
                                        bytem2(3) = NPDU(2)
                                        eventvalueint = BitConverter.ToInt32(bytem2, 0)
                                        eventvaluesingle = BitConverter.ToSingle(bytem2, 0)


                                    Case Else
                                        Dim bytem2(3) As Byte
                                        bytem2(0) = NPDU(5)
                                        bytem2(1) = NPDU(4)
                                        bytem2(2) = NPDU(3)
                                        bytem2(3) = NPDU(2)
                                        eventvalueint = BitConverter.ToInt32(bytem2, 0)
                                        eventvaluesingle = BitConverter.ToSingle(bytem2, 0)
                                End Select
                            End If
                            If debug = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, slader & " -> " & sladed & " , Len=" & len_NPDU.ToString & " Values= " & teststring, -1, MyArray)

                            ' Only telegrams whose destination text matches a registered name for
                            ' this station are used. The name in the order must therefore be
                            ' written exactly as rendered here, for example 1/2/10 and not
                            ' 01/2/10.
                            Dim gast As Auftrag_Structure
                            gast = GetAuftrag(iStation, sladed)
                            If gast.GlobalName IsNot Nothing Then
                                If gast.GlobalName.Length > 0 Then
                                    ' Entries from read orders are forwarded when the telegram is
                                    ' a reply, or when the order uses refresh mode 2, which passes
                                    ' every telegram for the address, writes included. Entries
                                    ' from write orders are only logged.
                                    If gast.Auftragstyp <> 3 Then
                                        If read_request = True Or gast.AuffrischModus = 2 Then
                                            If debug = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Event at VDF= " & gast.GR.ToString & "/" & gast.PV.ToString & " =" & teststring, -1, MyArray)
                                            ' A fresh array is sent so events do not touch the
                                            ' shared MyArray. It is marked as order type 2 and
                                            ' carries the registered GR, PV and count.
                                            Dim MypData(299) As Short
                                            MypData(1) = 2
                                            MypData(25) = gast.Anzahl
                                            MypData(13) = gast.GR
                                            MypData(14) = gast.PV
                                            ' Word-like types take the 8- or 16-bit value. Types 4
                                            ' and 5 split the 32-bit value into the low word at 30
                                            ' and the high word at 31, the same layout that I2Dint
                                            ' and I2Single read for writes.
                                            Select Case gast.VarTyp
                                                Case 0, 1, 2, 3, 7
                                                    MypData(30) = Convert.ToInt16(eventvalue)
                                                Case 4
                                                    Dim w1, w2 As Short
                                                    Int32ToInt16(eventvalueint, w1, w2)
                                                    MypData(30) = w1
                                                    MypData(31) = w2
                                                Case 5
                                                    Dim daten As Byte() = BitConverter.GetBytes(eventvaluesingle)
                                                    MypData(30) = BitConverter.ToInt16(daten, 0)
                                                    MypData(31) = BitConverter.ToInt16(daten, 2)

                                                ' Text is packed two characters per word, with the
                                                ' first character in the high byte, so AB becomes
                                                ' &H4142 at MypData(30). This matches the unpacking
                                                ' that GoForGold uses for text writes.
                                                Case 6
                                                    Dim p1%
                                                    Dim p2%
                                                    Dim Daten0 As String
                                                    If Left(teststring, 1) = """" Then teststring = Strings.Right(teststring, teststring.Length - 1)

                                                    If Strings.Right(teststring, 1) = """" Then teststring = Strings.Left(teststring, teststring.Length - 1)
                                                    Daten0 = ""
                                                    Daten0 = Strings.Left(teststring & Strings.Space(gast.Anzahl * 2), gast.Anzahl * 2)
                                                    Daten0 = Unti
                                                    Dim p7%
                                                    Dim Teil As String
                                                    For p1 = 1 To Daten0.Length Step 2
                                                        Teil = Strings.Right("00" & Hex(Strings.Asc(Strings.Mid(Daten0, p1, 1))), 2)
                                                        Teil = Teil & Strings.Right("00" & Hex(Strings.Asc(Strings.Mid(Daten0, p1 + 1, 1))), 2)

                                                        p7 = Val("&H" & Teil)
                                                        MypData(30 + p2) = p7
                                                        p2 = p2 + 1

                                                    Next p1
                                            End Select
                                            ' Reported under the current order number, as
                                            ' described at m_AuftragNR.
                                            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MypData)
                                        Else


                                        End If
                                    Else
                                        If debug = True Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Schreibantwort Event at VDF= " & gast.GR.ToString & "/" & gast.PV.ToString & " =" & teststring, -1, MyArray)

                                    End If
                                End If
                            End If

                    End Select
                Else
                    Exit Sub
                End If
                If SK(iStation).UDPBufferLength > lLength Then
                End If
                ' Every handled frame is cleared here, whatever its service type.
                LeereBuffer(iStation)

            Else
                If debug = True Then
                    If SK(iStation).UDPBufferLength > 0 Then
                        Dim tmp$ = "<- ["
                        tmp = tmp & SK(0).Adresse & "] "
                        For i As Integer = 1 To SK(iStation).UDPBufferLength
                            tmp = tmp & Hex(SK(iStation).UDPBuffer(i - 1)) & ";"
                        Next

                    End If

                End If
                ' Datagrams that do not start with 06 10 are dropped.
                LeereBuffer(iStation)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Splits a 32-bit value into its low word w1 and its high word w2; for example, 131073 gives 1
    ''' and 2. On an error both are left unchanged.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Dim Bytes(3) As Byte
        Try
            Bytes = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(Bytes, 0)
            w2 = BitConverter.ToInt16(Bytes, 2)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Acknowledges a tunnelling request with 10 bytes: service type &amp;H0421 (TunnelingAck),
    ''' total length 10, the station's channel ID, the sequence counter taken from the request, and
    ''' status 0. The frame goes to the station's gateway on port 3671.
    ''' </summary>
    Public Sub SendACK(ByVal iStation As Integer, ByVal SequenceCounter As Integer)
        Dim bytes(9) As Byte
        bytes(0) = 6
        bytes(1) = &H10
        bytes(2) = 4
        bytes(3) = &H21
        bytes(4) = 0
        bytes(5) = 10
        bytes(6) = 4
        bytes(7) = CByte(SK(iStation).Channel_ID)
        bytes(8) = CByte(SequenceCounter)
        bytes(9) = 0
        SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
    End Sub
    ''' <summary>
    ''' Returns the current shared counter and then advances it, wrapping after 255: a counter of
    ''' 255 returns 255 and leaves 0 for the next frame.
    ''' </summary>
    Public Function GetSequenceCounter() As Byte
        Dim erg As Byte
        erg = SequenceCounter
        If SequenceCounter + 1 = 256 Then
            SequenceCounter = 0
        Else
            SequenceCounter = SequenceCounter + 1
        End If
        Return erg
    End Function

    ''' <summary>
    ''' Builds and sends a read request for Destination. Multicast mode gives a 17-byte routing
    ''' frame (service &amp;H0530, length 17). Tunnel mode gives a 21-byte tunnelling frame (service
    ''' &amp;H0420, length 21) with the station's channel ID and the next sequence number, and the
    ''' address bytes move 4 places further. The last three bytes carry a data length of 1 and two
    ''' zero bytes.
    ''' </summary>
    Public Sub ReadValue(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String)
        Dim bytes(20) As Byte
        If MulticastFlag = True Then ReDim bytes(16)
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If

        bytes(4) = 0
        If MulticastFlag = True Then
            bytes(5) = 17
        Else
            bytes(5) = 21
        End If
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
            Dim ad0, ad1, ad2 As Byte
            To_Adress(Source, ad0, ad1, ad2)
            bytes(10) = ad0
            bytes(11) = ad1
            To_Adress(Destination, ad0, ad1, ad2)
            bytes(12) = ad0
            bytes(13) = ad1
            bytes(14) = 1
            bytes(15) = 0
            bytes(16) = 0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            Dim ad0, ad1, ad2 As Byte
            To_Adress(Source, ad0, ad1, ad2)
            bytes(14) = ad0
            bytes(15) = ad1
            To_Adress(Destination, ad0, ad1, ad2)
            ' Adds the destination's address-type bit from To_Adress to this byte, so a group
            ' destination turns &H50 into &HD0 and a physical one leaves &H50.
            bytes(13) = bytes(13) + ad2

            bytes(16) = ad0
            bytes(17) = ad1
            bytes(18) = 1
            bytes(19) = 0
            bytes(20) = 0

        End If

        If DebugMode = True Then
            Dim tmp As String
            tmp = """"
            Dim i As Integer
            For i = 0 To bytes.Length - 1
                tmp = tmp & Hex(bytes(i)) & ";"
            Next


            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read from " & Destination & "  -> " & tmp & "  " & Source, -1, MyArray)

        End If

        ' Multicast frames go to the group, and tunnel frames go through the station's client to
        ' its gateway on port 3671.
        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        End If


    End Sub


    ''' <summary>
    ''' Sends one datagram to the group on port 3671 using a short-lived UdpClient. It joins the
    ''' group with a time-to-live of 12, connects, sends, leaves and closes. Failures are swallowed,
    ''' so the caller never learns of a send error.
    ''' </summary>
    Private Sub SendMultiCast(ByVal Adress As String, ByRef b As Byte())
        Dim sock As UdpClient = Nothing
        Try
            sock = New UdpClient()
            Dim group As IPAddress = IPAddress.Parse(Adress)

            ' Enter the multicast group. This tells the network interface card driver
            ' to pass to receive data form that IP address.
            sock.JoinMulticastGroup(group, 12)
            Dim hostadr As IPAddress = IPAddress.Parse(Adress)
            Dim port As Integer = 3671
            sock.Connect(hostadr, port)

            Dim gesendet As Integer = sock.Send(b, b.Length)
            sock.DropMulticastGroup(group)
            sock.Close()
            sock = Nothing
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        Finally
            If sock IsNot Nothing Then sock.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Turns text into one byte per character using each character's Asc code; an empty string
    ''' gives an empty array.
    ''' </summary>
    Private Function dranetra_String2Array(ByVal Instring As String) As Byte()
        Dim i As Integer
        Dim byteArray(Instring.Length - 1) As Byte
        For i = 1 To Instring.Length
            byteArray(i - 1) = Strings.Asc(Strings.Mid(Instring, i, 1))
        Next
        Return byteArray
    End Function
    ''' <summary>
    ''' Sends text as a write. The frame has 17 plus n bytes in multicast mode and 21 plus n in
    ''' tunnel mode, where n is the text length. The data-length byte is n plus 1, followed by 0,
    ''' &amp;H80 and the text bytes. For example, Hi in tunnel mode gives a 23-byte frame with a
    ''' data length of 3 and the text in the last two positions. Byte 5 holds the whole frame
    ''' length, so a frame longer than 255 bytes makes that assignment throw.
    ''' </summary>
    Public Sub WriteValueString(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal value As String)
        Dim bytes() As Byte
        Dim bytes2() As Byte

        bytes2 = dranetra_String2Array(value)
        If MulticastFlag = True Then
            ReDim bytes(17 + bytes2.Length - 1)
        Else
            ReDim bytes(21 + bytes2.Length - 1)
        End If
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length

        ' errAdd shifts the address and data bytes past the 4-byte connection part of the tunnel
        ' frame.
        Dim errAdd As Integer = 0

        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            bytes(13) = &HE0
            errAdd = 4
        End If
        Dim ad0, ad1, ad2 As Byte
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = bytes2.Length + 1                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        bytes(16 + errAdd) = &H80

        For i As Integer = 0 To bytes2.Length - 1
            bytes(17 + i + errAdd) = bytes2(i)
        Next
        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)

        End If


    End Sub
    ''' <summary>
    ''' Sends a Single as its four BitConverter bytes in reverse order, which is big-endian: 10.0
    ''' goes out as 41 20 00 00. The data-length byte is 5.
    ''' </summary>
    Public Sub WriteValueSingle(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal value As Single)
        Dim bytes() As Byte
        Dim bytes2() As Byte
        bytes2 = BitConverter.GetBytes(value)
        If MulticastFlag = True Then
            ReDim bytes(20)
        Else
            ReDim bytes(20 + 4)
        End If
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length
        Dim errAdd As Integer = 0
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            bytes(13) = &HE0
            errAdd = 4
        End If
        Dim ad0, ad1, ad2 As Byte
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = 5                                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        bytes(16 + errAdd) = &H80

        bytes(17 + errAdd) = bytes2(3)
        bytes(18 + errAdd) = bytes2(2)
        bytes(19 + errAdd) = bytes2(1)
        bytes(20 + errAdd) = bytes2(0)
        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)

        End If
    End Sub
    ''' <summary>
    ''' Uses the same frame layout as WriteValueSingle for a 32-bit Integer, so 131073 goes out as
    ''' 00 02 00 01.
    ''' </summary>
    Public Sub WriteValueDint(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal value As Integer)
        Dim bytes() As Byte
        Dim bytes2() As Byte
        bytes2 = BitConverter.GetBytes(value)
        If MulticastFlag = True Then
            ReDim bytes(20)
        Else
            ReDim bytes(20 + 4)
        End If
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length
        Dim errAdd As Integer = 0
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            bytes(13) = &HE0
            errAdd = 4
        End If
        Dim ad0, ad1, ad2 As Byte
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = 5                                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        bytes(16 + errAdd) = &H80

        bytes(17 + errAdd) = bytes2(3)
        bytes(18 + errAdd) = bytes2(2)
        bytes(19 + errAdd) = bytes2(1)
        bytes(20 + errAdd) = bytes2(0)
        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)

        End If
    End Sub
    ''' <summary>
    ''' Sends a 16-bit value high byte first, since I2B returns the low byte in wert1. For example,
    ''' 3098 (&amp;H0C1A) goes out as 0C 1A with a data length of 3.
    ''' </summary>
    Public Sub WriteValueWord(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal value As Short)
        Dim bytes() As Byte
        Dim wert1, wert2 As Byte
        I2B(value, wert1, wert2)
        If MulticastFlag = True Then
            ReDim bytes(20)
        Else
            ReDim bytes(20 + 2)
        End If
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length

        Dim errAdd As Integer = 0
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            bytes(13) = &HE0
            errAdd = 4
        End If
        Dim ad0, ad1, ad2 As Byte
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = 3                                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        bytes(16 + errAdd) = &H80

        bytes(17 + errAdd) = wert2
        bytes(18 + errAdd) = wert1
        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)

        End If
    End Sub

    ''' <summary>
    ''' Sends one data byte with a data length of 2. CByte throws for values outside 0 to 255, and
    ''' that exception ends the order in GoForGold's handler. The debug dump is written after
    ''' sending.
    ''' </summary>
    Public Sub WriteValueByte(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal Value As Short)
        Dim bytes() As Byte
        If MulticastFlag = True Then
            ReDim bytes(17)
        Else
            ReDim bytes(17 + 4)
        End If

        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length
        Dim ad0, ad1, ad2 As Byte
        Dim errAdd As Integer = 0
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC ' Control Field
            bytes(13) = &H50
            bytes(13) = &HE0
            errAdd = 4
        End If
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = 2                                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        bytes(16 + errAdd) = &H80

        bytes(17 + errAdd) = CByte(Value)

        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        End If

        If DebugMode = True Then

            Dim tmp As String
            tmp = ""
            Dim i As Integer
            For i = 0 To bytes.Length - 1
                tmp = tmp & Hex(bytes(i)) & ";"
            Next
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "write to " & Destination & "  -> " & tmp, -1, MyArray)
        End If
    End Sub
    ''' <summary>
    ''' Sends a switch value in the data byte with a data length of 1: 0 gives &amp;H80 and any
    ''' other value gives &amp;H81.
    ''' </summary>
    Public Sub WriteValueBit(ByVal iStation As Integer, ByVal Source As String, ByVal Destination As String, ByVal value As Short)
        Dim bytes() As Byte
        If MulticastFlag = True Then
            ReDim bytes(17)
        Else
            ReDim bytes(17 + 3)
        End If
        bytes(0) = 6
        bytes(1) = &H10
        If MulticastFlag = True Then
            bytes(2) = 5
            bytes(3) = &H30
        Else
            bytes(2) = 4
            bytes(3) = &H20
        End If
        bytes(4) = 0
        bytes(5) = bytes.Length
        Dim ad0, ad1, ad2 As Byte
        Dim errAdd As Integer = 0
        If MulticastFlag = True Then
            bytes(6) = 41
            bytes(7) = 0
            bytes(8) = &H8C
            bytes(9) = &HE0
        Else
            bytes(6) = 4
            bytes(7) = CByte(SK(iStation).Channel_ID)
            bytes(8) = GetSequenceCounter()
            bytes(9) = 0
            bytes(10) = &H11
            bytes(11) = 0
            bytes(12) = &HBC
            bytes(13) = &HE0
            errAdd = 4
        End If
        To_Adress(Source, ad0, ad1, ad2)
        bytes(10 + errAdd) = ad0
        bytes(11 + errAdd) = ad1
        To_Adress(Destination, ad0, ad1, ad2)
        bytes(12 + errAdd) = ad0
        bytes(13 + errAdd) = ad1

        bytes(14 + errAdd) = 1                                  ' Anzahl der folgenden Bytes

        bytes(15 + errAdd) = 0                                  ' reserved DPCI
        If value = 0 Then
            bytes(16 + errAdd) = &H80 ' - ausschalten
        Else
            bytes(16 + errAdd) = &H81 ' - einschalten
        End If


        If MulticastFlag = True Then
            SendMultiCast(sMultiCastAdresse, bytes)
        Else
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        End If
    End Sub
    ''' <summary>
    ''' Sent after a successful connect response: 16 bytes with service &amp;H0207
    ''' (ConnectionStateRequest), the channel ID, and the local endpoint from EigeneIP and
    ''' EigenerPort. The port goes high byte first, so 52003 (&amp;HCB23) becomes CB 23. Errors,
    ''' such as a missing client, are swallowed.
    ''' </summary>
    Public Sub ConnectionStateRequest(ByVal iStation As Integer)
        Dim bytes(15) As Byte
        Dim ip0, ip1, ip2, ip3 As Byte
        Try


            bytes(0) = 6
            bytes(1) = &H10
            bytes(2) = 2
            bytes(3) = 7
            bytes(4) = 0
            bytes(5) = 16                                  ' Anzahl der folgenden Bytes
            bytes(6) = CByte(SK(iStation).Channel_ID)
            bytes(7) = 0                                  ' reserved DPCI
            bytes(8) = 8
            bytes(9) = 1
            IP2B(SK(iStation).EigeneIP, ip0, ip1, ip2, ip3)
            bytes(10) = ip0
            bytes(11) = ip1
            bytes(12) = ip2
            bytes(13) = ip3       ' IP Adresse UDP Socket eigener Port
            Dim bytesPort() As Byte = BitConverter.GetBytes(SK(iStation).EigenerPort)
            bytes(14) = bytesPort(1)
            bytes(15) = bytesPort(0)       ' IP Port UDP Socket eigener Port

            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        End Try
    End Sub
    ''' <summary>
    ''' Connect request of 26 bytes with service &amp;H0205 (ConnectRequest). The local endpoint is
    ''' written twice, in the same form as in ConnectionStateRequest, followed by four fixed bytes.
    ''' When EigeneIP has no dot, IP2B sets nothing and the IP bytes stay 0. DatenAuswerten handles
    ''' the gateway's answer as a ConnectResponse.
    ''' </summary>
    Public Sub Init_Connection(ByVal iStation As Integer)
        Dim bytes(25) As Byte
        Dim ip0, ip1, ip2, ip3 As Byte
        Try
            bytes(0) = 6
            bytes(1) = &H10
            bytes(2) = 2
            bytes(3) = 5
            bytes(4) = 0
            bytes(5) = 26
            bytes(6) = 8
            bytes(7) = 1
            IP2B(SK(iStation).EigeneIP, ip0, ip1, ip2, ip3)

            bytes(8) = ip0
            bytes(9) = ip1
            bytes(10) = ip2
            bytes(11) = ip3
            Dim bytesPort() As Byte = BitConverter.GetBytes(SK(iStation).EigenerPort)
            bytes(12) = bytesPort(1)
            bytes(13) = bytesPort(0)       ' IP Port UDP Socket eigener Port
            bytes(14) = 8
            bytes(15) = 1
            bytes(16) = ip0
            bytes(17) = ip1
            bytes(18) = ip2
            bytes(19) = ip3
            bytes(20) = bytesPort(1)
            bytes(21) = bytesPort(0)       ' IP Port UDP Socket eigener Port
            bytes(22) = 4
            bytes(23) = 4
            bytes(24) = 2
            bytes(25) = 0
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        End Try
    End Sub
    ''' <summary>
    ''' Disconnect request of 16 bytes with service &amp;H0209 (DisconnectRequest) for the station's
    ''' channel ID; the endpoint fields are sent as zeros. DatenAuswerten only logs the reply.
    ''' </summary>
    Public Sub close_connection(ByVal iStation As Integer)
        Try

            Dim bytes(15) As Byte
            bytes(0) = 6
            bytes(1) = &H10
            bytes(2) = 2
            bytes(3) = 9
            bytes(4) = 0
            bytes(5) = 16                                  ' Anzahl der folgenden Bytes
            bytes(6) = CByte(SK(iStation).Channel_ID)
            bytes(7) = 0                                  ' reserved DPCI
            bytes(8) = 8
            bytes(9) = 1
            bytes(10) = 0
            bytes(11) = 0
            bytes(12) = 0
            bytes(13) = 0       ' IP Adresse UDP Socket eigener Port
            bytes(14) = 0
            bytes(15) = 0       ' IP Port UDP Socket eigener Port
            SK(iStation).UDPclient.Send(bytes, SK(iStation).Adresse, 3671)
        Catch ex As Exception
            Dim erg$
            erg = ex.ToString
            erg = erg
        End Try
    End Sub
    ''' <summary>
    ''' Binds a receiving UdpClient to port 3671, joins the group with a time-to-live of 32, and
    ''' starts ReceiveMessages on its own thread. On failure the client is closed and set to
    ''' Nothing, which keeps MulticastInit False.
    ''' </summary>
    Private Sub StartMulticast()


        Try
            receivingUdpClient = New UdpClient(3671)
            groupAddress = IPAddress.Parse("224.0.23.12")
            receivingUdpClient.JoinMulticastGroup(groupAddress, 32)
            ThreadReceive = New Thread(AddressOf ReceiveMessages)
            ThreadReceive.Start()


        Catch ex As Exception
            If receivingUdpClient IsNot Nothing Then receivingUdpClient.Close()
            receivingUdpClient = Nothing
            If m_DRANETRA_Status IsNot Nothing Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Multicast " & ex.Message, -1, MyArray)
        End Try


    End Sub
    ''' <summary>
    ''' Leaves the group and closes the receiving client. Errors, such as a client that was never
    ''' created, are ignored.
    ''' </summary>
    Private Sub StopMulticast()
        Try
            receivingUdpClient.DropMulticastGroup(groupAddress)
            receivingUdpClient.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Receive loop of the multicast thread. It polls the socket until data is available or the
    ''' stop flag is raised, then receives one datagram and records the sender as SK(0).Adresse. It
    ''' copies the datagram into a fresh SK(0) buffer and parses it through DatenAuswerten, passing
    ''' the Station field as the station number. Any exception ends the thread.
    ''' </summary>
    Public Sub ReceiveMessages()
        Try
            While True
                Dim nicodaten As Integer = 0
                While nicodaten = 0 And Not EVENT_THREAD_beenden

                    If receivingUdpClient.Client.Available > 0 Then
                        nicodaten = receivingUdpClient.Client.Available
                    End If

                End While
                If EVENT_THREAD_beenden = True Then Exit Sub


                Dim data As Byte() = receivingUdpClient.Receive(RemoteIpEndPoint)
                Dim server_name As String = RemoteIpEndPoint.Address.ToString()


                SK(0).Adresse = server_name

                Dim Zeiger As Integer = SK(0).UDPBufferLength
                SK(0).UDPBuffer = New Byte(4096) {}
                ' A datagram is taken only if it fits behind the bytes already counted; otherwise
                ' the buffer is cleared.
                If data.Length <= SK(0).UDPBuffer.Length - Zeiger Then
                    Array.Copy(CType(data, [Byte]()), 0, SK(0).UDPBuffer, Zeiger, data.Length)
                    SK(0).UDPBufferLength = Zeiger + data.Length

                    If SK(0).UDPBufferLength > SK(0).UDPBuffer.Length Then
                        SK(0).UDPBufferLength = SK(0).UDPBuffer.Length
                    End If
                    DatenAuswerten(Station)
                Else
                    LeereBuffer(0)
                End If

            End While

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Marks the buffer empty and zeroes its first 1024 bytes. The buffer must already be
    ''' allocated.
    ''' </summary>
    Private Sub LeereBuffer(ByVal Station As Integer)
        SK(Station).UDPBufferZeiger = 0
        SK(Station).UDPBufferLength = 0
        For i As Integer = 0 To 1023
            SK(Station).UDPBuffer(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Joins two words into an Integer, with i1 as the low half and i2 as the high half, so 1 and 2
    ''' give 131073. Double-word writes use it for MyArray(30) and MyArray(31).
    ''' </summary>
    Public Function I2Dint(ByVal i1 As Short, ByVal i2 As Short) As Integer
        Dim bytes1() As Byte
        Dim bytes2() As Byte
        Dim bytesN(3) As Byte
        Dim rErg As Integer
        bytes1 = BitConverter.GetBytes(i1)
        bytes2 = BitConverter.GetBytes(i2)
        bytes1.CopyTo(bytesN, 0)
        bytes2.CopyTo(bytesN, 2)
        rErg = BitConverter.ToInt32(bytesN, 0)
        Return rErg
    End Function
    ''' <summary>
    ''' Reinterprets the two words as the bytes of a Single, with i1 low and i2 high, so 0 and
    ''' &amp;H4120 give 10.0.
    ''' </summary>
    Public Function I2Single(ByVal i1 As Short, ByVal i2 As Short) As Single
        Dim bytes1() As Byte
        Dim bytes2() As Byte
        Dim bytesN(3) As Byte
        Dim rErg As Single
        bytes1 = BitConverter.GetBytes(i1)
        bytes2 = BitConverter.GetBytes(i2)
        bytes1.CopyTo(bytesN, 0)
        bytes2.CopyTo(bytesN, 2)
        rErg = BitConverter.ToSingle(bytesN, 0)
        Return rErg
    End Function
    ''' <summary>
    ''' Reads two bytes as a big-endian 16-bit value, with Byte1 high and Byte2 low: 0C 1A gives
    ''' 3098 and FF FF gives -1.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim rErg As Short
        Dim meinbyte(2) As Byte
        meinbyte(0) = Byte2
        meinbyte(1) = Byte1
        rErg = BitConverter.ToInt16(meinbyte, 0)
        Return rErg
    End Function
    ''' <summary>
    ''' Splits a 16-bit value into its low byte bWert1 and its high byte bWert2, so 3098 gives
    ''' &amp;H1A and &amp;H0C.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim meinbyte(2) As Byte
        meinbyte = BitConverter.GetBytes(iWert)
        bWert1 = meinbyte(0)
        bWert2 = meinbyte(1)
    End Sub
    ''' <summary>
    ''' Parses dotted-decimal text into four bytes with Val, from left to right. Text with fewer
    ''' than three dots sets only the parts that are followed by a dot and leaves the other outputs
    ''' as they were passed in.
    ''' </summary>
    Private Sub IP2B(ByRef iP As String, ByRef bWert1 As Byte, ByRef bWert2 As Byte, ByRef bWert3 As Byte, ByRef bWert4 As Byte)
        Dim SP As Int32
        SP = InStr(1, iP, ".")
        If SP > 0 Then
            bWert1 = Val(Strings.Mid(iP, 1, SP - 1))
            iP = Strings.Right(iP, iP.Length - SP)
            SP = InStr(1, iP, ".")
            If SP > 0 Then
                bWert2 = Val(Strings.Mid(iP, 1, SP - 1))
                iP = Strings.Right(iP, iP.Length - SP)
                SP = InStr(1, iP, ".")
                If SP > 0 Then
                    bWert3 = Val(Strings.Mid(iP, 1, SP - 1))
                    iP = Strings.Right(iP, iP.Length - SP)
                    bWert4 = Val(iP)
                End If
            End If
        End If
    End Sub
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    Public Sub Doevents()
        Application.DoEvents()
    End Sub


    ' Telegrammtyp CEMI
    Public Enum ServiceType
        ''' <summary>
        ''' Service type values, as DatenAuswerten reads them from bytes 2 and 3 of a frame and as
        ''' outgoing frames write them, high byte first.
        ''' </summary>
        TypeUndefined = -1
        SearchRequest = &H201
        SearchResponse = &H202
        DescriptionRequest = &H203
        DescriptionResponse = &H204
        ConnectRequest = &H205
        ConnectResponse = &H206
        ConnectionStateRequest = &H207
        ConnectionStateResponse = &H208
        DisconnectRequest = &H209
        DisconnectResponse = &H20A
        DeviceConfigurationRequest = &H310
        DeviceConfigurationAck = &H311
        TunnelingRequest = &H420
        TunnelingAck = &H421
        RoutingIndication = &H530
        RoutingLostMessage = &H531
    End Enum

    Public Enum Priorität As Byte
        Niedrig = 0
        Normal = 1
        Alarm = 2
        Alarm_Hoch = 3
    End Enum
    Public Structure STRG_type1
        Dim Fehler As Byte                                      ' Bit 0 0= kein Fehler 1= Fehler
        Dim Bestätigung As Byte                                 ' Bit 1 0= normales Frame 1= Bestätigung
        Dim Priorität As Byte                                   ' Bit 2 + 3 0= Systemnetzwerk/ 1 = Normal / 2 = Dringend / 3 = Niedrig
        Dim SystemBroadcast As Byte                             ' Bit 4 0= Systembroadcast 1= Broadcast
        Dim Wiederholung As Byte                                ' Bit 5 0 = zulässig 1 = nicht Wiederholen
        Dim Telegramtyp As Byte                                 ' Bit 7 0= Erweiterter Rahmen 1= Standardrahmen
    End Structure
    ''' <summary>
    ''' DatenAuswerten reads only Adresstyp from this structure, to choose between group and
    ''' physical rendering of the destination.
    ''' </summary>
    Public Structure STRG_type2
        Dim ErweitertesTelegrammFormat As Byte                  ' Bit 0 1 + 2 = Zielbits
        Dim Routingzähler As Byte                               ' Bit 4 5 6
        Dim Adresstyp As Byte                                   ' Bit 7 0 = Installation 1 = Gruppe
    End Structure
End Class
