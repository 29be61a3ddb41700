' Provides an SNMP client channel for a host that sends jobs as arrays of 16-bit words and
' receives results through the iDRANETRA_Status object stored in HostCallBack. DRANETRA_INIT takes
' the channel settings and loads the per-station SNMP table from Dranetra_snmp.ini. Each
' DRANETRA_Auftrag call then copies the job words into the shared MyArray buffer and answers the
' two error-bookkeeping pseudo-variables itself; any other job is read through SNMP_GET or written
' through SNMP_SET. Both methods choose SNMP v3 or v1 per station using the SnmpSharpNet library,
' except that a v1 read on Windows CE or with the useplainvb switch goes through SNMP_Get_CE,
' which builds and parses the BER packet by hand over a UdpClient and a background receive thread.
' Results travel as text where a leading ERR marks a failure, and they are turned back into words
' from 30 on before DRANETRA_AuftragFertig or DRANETRA_Fehler is called.
Imports Schnittstellen

Public Class DRANETRA_Type : Implements iDRANETRA_Type

    Dim m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Callback object that receives every result, error and debug text of the channel. Nothing
    ''' checks it for Nothing, so it must be assigned before DRANETRA_INIT; until then every call
    ''' that reports something throws.
    ''' </summary>
    Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        Get
            Return m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Message prefix rebuilt at each job as SNMP (GR/PV) so that log lines name the variable; it
    ''' stays empty until the first job arrives.
    ''' </summary>
    Private sVDF As String = ""

    ''' <summary>
    ''' Holds 301 words, 0 to 300. Words 0 to 29 are the job header and word 30 onward is the data
    ''' block. The same buffer is passed to every callback, debug messages included, so a debug text
    ''' carries whatever the current job left in it.
    ''' </summary>
    Dim MyArray(300) As Short  'wird immer zum lesen und schreibdaten an die steuerung verwendet

    Private m_AuftragNR As Short
    Private Const Version As String = "V1.10 SNMP Client"
    Private Const DRANETRA_DATBLOCKPOS As Short = 30 ' erstes Datenwort im Auftrag
    Private Const NUMVKMPARAS As Short = 300 ' letztes Wort im Auftrag
    Private m_KanalNR As Short

    ''' <summary>
    ''' Set by a line reading exactly useplainvb, in any letter case, in the ini file; it makes v1
    ''' reads use the hand-built packet code of SNMP_Get_CE instead of SimpleSnmp.
    ''' </summary>
    Private useplainvb As Boolean = False
    ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            Return Version
        End Get
    End Property

    ''' <summary>
    ''' Per-station status words for stations 0 to 255. A write to dranetra_error_status with bit
    ''' &amp;H10 set clears an entry here when it is above zero.
    ''' </summary>
    Private SK_Status(255) As Short
    Private SK_Adresse(255) As String

    ''' <summary>
    ''' Retry setting taken from init word 4 and raised to at least 1. Only a value above 1 changes
    ''' the retry count and timeout of the SimpleSnmp reads and writes.
    ''' </summary>
    Dim Fehlertoleranz As Short
    Dim z1 As Integer
    Dim Ergebnis As String

    Dim Zeit0 As Long
    Dim Zeit1 As Long
    Dim Zeit2 As Long
    Dim Zeit3 As Long

    Private gsServerName As String
    Private gsTopicName As String
    Private gsGlobalName As String

    ''' <summary>
    ''' Fields of the job now running. SNMP_GET reads VarTyp, Anzahl, Station and ServerName from
    ''' here rather than from its parameters, so DRANETRA_Auftrag fills it before any SNMP call.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' Per-station SNMP settings indexed by station number, with 257 slots of which Load_Ini resets
    ''' and fills 0 to 255.
    ''' </summary>
    Private GETSET_Security(256) As GETSET_Security_struct

    Private RefNR As Short
    Private GlbAnzahl As Short
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    ''' <summary>
    ''' True while a job is in progress. Each path of DRANETRA_Auftrag that reports a result or an
    ''' error sets it back to False.
    ''' </summary>
    Private BinNochDran As Boolean

    ''' <summary>
    ''' Error bookkeeping per station, read and written by the dranetra_error_status and
    ''' dranetra_error_count pseudo-variables and consulted before every SNMP job.
    ''' </summary>
    Public FehlerStation(256) As FehlerStationType
    ''' <summary>
    ''' Becomes True the first time either pseudo-variable is used and is never reset here; only
    ''' after that can status bit value 8 make DRANETRA_Auftrag skip a station.
    ''' </summary>
    Public FlagErrorStatusAktiv As Boolean
    ''' <summary>
    ''' Link table per station; only VerweisAufStation is read, to point the status reset at another
    ''' station.
    ''' </summary>
    Public Verbindung(255) As VerbindungType

    'args[0] = request ID 
    'args[1] = request number 
    'args[2] = object ID 
    'args[3] = value type 
    'args[4] = value 

    Private Data(10240) As Byte
    ''' <summary>
    ''' Socket of the hand-built v1 path. SNMP_Get_CE creates a new one for each request, and the
    ''' receive thread closes it when it ends.
    ''' </summary>
    Private listener As Net.Sockets.UdpClient
    ''' <summary>
    ''' UdpClient.Receive overwrites this with the sender of the last datagram, which
    ''' IsExpectedSender then checks.
    ''' </summary>
    Private RemoteIpEndPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
    Private ReceiveThread As Threading.Thread
    ''' <summary>
    ''' Value passed from the receive thread back to SNMP_Get_CE; it stays empty on timeout or when
    ''' the reply cannot be decoded.
    ''' </summary>
    Private SNMP_Back As String = ""
    ''' <summary>
    ''' Set before the receive thread starts and cleared in its Finally block; SNMP_Get_CE waits in
    ''' a loop until it turns False.
    ''' </summary>
    Private ThreadStateRunning As Boolean
    ''' <summary>
    ''' Request ID of the packet in flight. Replies that carry another ID are ignored and waiting
    ''' goes on.
    ''' </summary>
    Private ExpectedReqID As Double
    ''' <summary>
    ''' Addresses a reply may come from, set for each request. An empty array makes every reply be
    ''' rejected, so the request runs into its timeout.
    ''' </summary>
    Private ExpectedAddresses() As System.Net.IPAddress = New System.Net.IPAddress() {}
    Private ExpectedPort As Integer

#Region "INIT"

    ''' <summary>
    ''' Rebuilds the station table from scratch and then fills it from the ini file. DRANETRA_INIT
    ''' calls it, so calling it again discards any community that jobs have set through their topic
    ''' name.
    ''' </summary>
    Sub Load_Ini()

        Dim scTemp As String = ""
        Dim DatenString As String
        Dim FullpathAndName As String = ""

        'Load INI OF DLL or EXE
        scTemp = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName
        ' The ini file is searched in the folder of this assembly's module, not in the working
        ' directory, and a separator is appended only when it is missing so that joining the file
        ' name gives exactly one.
        FullpathAndName = System.IO.Path.GetDirectoryName(scTemp)
        If FullpathAndName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then FullpathAndName = FullpathAndName & IO.Path.DirectorySeparatorChar

        ' Resets slots 0 to 255 to empty strings and Version 0, with NR holding the slot number;
        ' slot 256 keeps its default values.
        For n = 0 To 255
            GETSET_Security(n).Adresse = ""
            GETSET_Security(n).Username = ""
            GETSET_Security(n).PrivMethode = ""
            GETSET_Security(n).PrivPW = ""
            GETSET_Security(n).AuthMethode = ""
            GETSET_Security(n).AuthPW = ""
            GETSET_Security(n).Description = ""
            GETSET_Security(n).Name = ""
            GETSET_Security(n).NR = n
            GETSET_Security(n).Version = 0
            GETSET_Security(n).Community = ""
        Next


        FullpathAndName = FullpathAndName & "Dranetra_snmp.ini"
        DRANETRADebugMeldung(" search for " & FullpathAndName)

        ' Without the file every slot keeps its empty values, so the pass at the end makes each of
        ' them a v1 station that uses the job's server name and the community public.
        If IO.File.Exists(FullpathAndName) Then

            ' One Try covers the whole read. Any exception, such as an index outside 0 to 256 or a
            ' Version field that is not a number, stops reading at that line and keeps the slots
            ' filled so far.
            Try
                Dim MyStreamReader As New System.IO.StreamReader(FullpathAndName)

                'Einlesen der Dranetra-Regeln

                While Not MyStreamReader.EndOfStream

                    DatenString = MyStreamReader.ReadLine

                    If DatenString.Trim.Length > 0 Then

                        ' The whole untrimmed line is compared, so spaces around the word prevent
                        ' the match. This line has no equals sign and is not parsed further.
                        If LCase(DatenString) = "useplainvb" Then
                            useplainvb = True
                            DRANETRADebugMeldung(" use plainvb method for V1 Get")
                        End If

                        Dim EqualsPos, IDX As Integer
                        ' Line layout is index=fields//description. A line without an equals sign
                        ' is ignored from here on.
                        EqualsPos = InStr(1, DatenString, "=")
                        If EqualsPos > 0 Then
                            ' Val reads the leading number of the text before the equals sign, so
                            ' a prefix that is not numeric selects slot 0.
                            IDX = Val(Left(DatenString, EqualsPos - 1))
                            DatenString = Right(DatenString, Len(DatenString) - EqualsPos)
                            ' The description is cut off before the fields are split, so a field
                            ' cannot contain a double slash.
                            EqualsPos = InStr(1, DatenString, "//")
                            If EqualsPos > 0 Then
                                ' With the first slash at position p in a text of length L, the
                                ' last L - p - 1 characters are the ones after both slashes; for
                                ' a;b//xy, L is 7 and p is 4, so the description is xy.
                                GETSET_Security(IDX).Description = Right(DatenString, DatenString.Length - EqualsPos - 1)
                                DatenString = Left(DatenString, EqualsPos - 1)
                            End If

                            If DatenString.Trim.Length > 0 Then

                                ' Fields are separated by semicolons. A line with fewer than six
                                ' fields is rejected, while field seven, Community, and field
                                ' eight, Version, are optional.
                                Dim myTempArray() As String = Split(DatenString, ";")
                                If myTempArray.Length >= 6 Then
                                    For zz = 0 To myTempArray.Length - 1
                                        If myTempArray(zz) IsNot Nothing Then
                                            If myTempArray(zz).Length > 0 Then
                                                ' A field written as key=value keeps only the part
                                                ' after its first equals sign, so user=op and op
                                                ' both set Username to op.
                                                EqualsPos = InStr(1, myTempArray(zz), "=")
                                                If EqualsPos > 0 Then
                                                    myTempArray(zz) = Right(myTempArray(zz), myTempArray(zz).Length - EqualsPos)
                                                End If
                                                If myTempArray(zz) IsNot Nothing Then
                                                    If myTempArray(zz).Length > 0 Then
                                                        ' Position alone gives the meaning: 0 Adresse, 1
                                                        ' Username, 2 AuthMethode, 3 AuthPW, 4 PrivMethode,
                                                        ' 5 PrivPW, 6 Community, 7 Version. An empty field
                                                        ' keeps the reset value and fields past position 7
                                                        ' are ignored; so 5=a;b;c;d;e;f//rack fills slot 5
                                                        ' from a to f and sets Description to rack.
                                                        Select Case zz
                                                            Case 0
                                                                GETSET_Security(IDX).Adresse = myTempArray(zz).Trim
                                                            Case 1
                                                                GETSET_Security(IDX).Username = myTempArray(zz).Trim
                                                            Case 2
                                                                GETSET_Security(IDX).AuthMethode = myTempArray(zz).Trim
                                                            Case 3
                                                                GETSET_Security(IDX).AuthPW = myTempArray(zz).Trim
                                                            Case 4
                                                                GETSET_Security(IDX).PrivMethode = myTempArray(zz).Trim
                                                            Case 5
                                                                GETSET_Security(IDX).PrivPW = myTempArray(zz).Trim
                                                            Case 6
                                                                GETSET_Security(IDX).Community = myTempArray(zz).Trim
                                                            Case 7
                                                                ' Version is taken from the text by implicit
                                                                ' conversion; text that is not a number throws and
                                                                ' ends the read.
                                                                GETSET_Security(IDX).Version = myTempArray(zz).Trim
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    ' DebugMode already reflects init word 19 here, because
                                    ' DRANETRA_INIT sets it before calling this method.
                                    If DebugMode Then DRANETRADebugMeldung("INI FILE LINE ????  " & DatenString)
                                End If
                            End If
                        End If
                    End If
                End While

                MyStreamReader.Close()
            Catch Err As Exception
                Dim zTemp As String = Err.ToString
                zTemp = zTemp
                If DebugMode Then DRANETRADebugMeldung("ERR INI FILE:  " & zTemp)
            End Try
        Else
            DRANETRADebugMeldung(" missing " & FullpathAndName)
        End If

        ' Slots whose Version is still 0 get one from the user name: an empty name, or noone,
        ' none, nouser or no compared ignoring case, gives v1 community access, and any other name
        ' gives v3. A nonzero Version from the file is kept as it is.
        For n = 0 To 255
            If GETSET_Security(n).Version = 0 Then
                If GETSET_Security(n).Username IsNot Nothing AndAlso GETSET_Security(n).Username.Length > 0 Then

                    Select Case GETSET_Security(n).Username.ToLower
                        Case "noone", "none", "nouser", "no"
                            GETSET_Security(n).Version = 1
                        Case Else
                            If GETSET_Security(n).Version = 0 Then GETSET_Security(n).Version = 3
                    End Select


                Else
                    GETSET_Security(n).Version = 1
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares the channel before the first job: it stores the channel number, reads the debug and
    ''' retry settings from the init words, reloads the station table and reports the result to the
    ''' host. An exception, including one caused by an unset HostCallBack, is shown in a message box
    ''' and not passed on to the caller.
    ''' </summary>
    Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT

        Try
            'Hier konnen alle beim Start benotigten Funktionen aufgerufen werden
            'INIT_PARAMETER
            '[0] Int16:
            '    Bit0 = SIMATIC lauft im UR2-Modus
            '    Bit1 = SinecL2 (Ethernet statt MPI USE Tcp it)
            '    Bit3 = MMS
            '    Bit4 = Modbus
            '    Bit5 = BBUS SAE J1708

            '[1]-[3] reserviert fur Projektierung Auftragsdauer
            '[4] Int16: Fehlertolleranz
            '       Wert #( NUR 1 2 3) : Bedeutet wie oft versucht wird
            '[5]-[18] Reserviert
            '[19] Int16: Init-Debug
            '[20] Int16 Bit0= ModeL1, Bit1=Use_Win2000:normal PLC not connected =1
            '[21] Int16 Read/write_flag=Bit0 AttachedModule Bit1=DeviceSimulation
            '[22] Int16 channel function Bit 0-3 (1,3 used by simatic)
            '			Bit 15: Reziverbetrieb =Mortec 1 = normal

            m_KanalNR = KanalNR                 'nr der VKS Kanalnummer

            ' Bit 0 of word 19 switches debug output on during init; each job sets the flag again
            ' from its own word 29.
            If (iVKKInit(19) And 1) Then
                DebugMode = True
            End If

            iVKKInit(9) = 0                     'Debudmodus löschen
            IsRunning = False
            BinNochDran = False

            Fehlertoleranz = iVKKInit(4)            'Schreibt die Fehlertolleranz, die in der dranetra.ini festgelegt wird
            ' A value of 0 or below becomes 1. With 1 the SimpleSnmp paths keep the library's own
            ' retry and timeout settings.
            If Fehlertoleranz < 1 Then
                Fehlertoleranz = 1
            End If
            Load_Ini() 'Ladet unsere Ini mit den Server Usernames und Auth & Privpasswords

            ' Fehlertoleranz is at least 1 at this point, so the fault tolerance message is sent
            ' on every init that gets this far.
            If Fehlertoleranz > 0 Then
                'Error Meldung mit Serverwert
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "fault tolerance = " & Fehlertoleranz.ToString, 0, MyArray)
            End If
            'Error Meldung mit Serverwert 0 = Startmeldung INIT OK 
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "init " & DRANETRA_Version & " ok", 0, MyArray)

        Catch ex As Exception 'Fehler Starten von DRANETRA
            MsgBox("Error Init dranetra : " & ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Runs one job described by the word array: it records the job, answers the two error
    ''' pseudo-variables, skips stations marked by status bit value 8 and otherwise performs an SNMP
    ''' read or write. An error from SNMP_GET goes to DRANETRA_Fehler with code 10080 and one from
    ''' SNMP_SET with code 10090, in both cases without a DRANETRA_AuftragFertig call; an exception
    ''' inside the Try is reported with code 10010.
    ''' </summary>
    Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag

        ' *****
        ' *****  Note:  Does Not distinguish between ASCII and UNICODE strings.
        ' *****         Only useful for ASCII   
        ' *****


        If BinNochDran Then
            Exit Sub
        End If

        BinNochDran = True

        ' Debug output follows bit 0 of word 29 for each job, replacing the init setting.
        If iVKKDat(29) And 1 Then
            DebugMode = True
        Else
            DebugMode = False
        End If

        Dim i As Short
        Dim station As Integer

        Dim z99 As Integer

        Dim fTemp As Single
        Dim zr1 As Short
        Dim zr2 As Short

        ' station is an Integer copy of word 22 used to index FehlerStation; the same word is also
        ' stored in gAuftrag.Station.
        station = iVKKDat(22)
        m_AuftragNR = AuftragNR

        'Auftragswerte merken
        gAuftrag.Station = iVKKDat(22)
        ' Header words used by the job: 1 type, 13 GR, 14 PV, 15 variable type, 22 station, 23
        ' data area, 24 offset and 25 count; the three names are trimmed before they are stored.
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = Trim(sTopicName)
        gAuftrag.GlobalName = Trim(sGlobalName)


        ' A topic name becomes the station's community only while that station has none. It then
        ' stays for all later jobs, reads and writes alike; the station number must lie between 0
        ' and 256 for this index.
        If gAuftrag.TopicName.Length > 0 Then
            If GETSET_Security(gAuftrag.Station).Community.Trim.Length = 0 Then
                GETSET_Security(gAuftrag.Station).Community = gAuftrag.TopicName
                If DebugMode Then DRANETRADebugMeldung(sVDF & "Set Community for Station: " & gAuftrag.Station.ToString & " to " & gAuftrag.TopicName)
            End If
        End If


        gAuftrag.Auftragstyp = iVKKDat(1)
        ' With GR 2 and PV 7 the prefix becomes SNMP (2/7) followed by a space.
        sVDF = "SNMP (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") "


        Select Case (gAuftrag.Auftragstyp)

            ' A read keeps header words 0 to 29 and zeros the data block from 30 to 300, so result
            ' words that are not set below reach the host as 0.
            Case 2 ' READ
                For n = 0 To DRANETRA_DATBLOCKPOS - 1
                    MyArray(n) = iVKKDat(n)
                Next

                For n = DRANETRA_DATBLOCKPOS To NUMVKMPARAS

                    MyArray(n) = 0
                Next

            ' A write copies the whole incoming array, which therefore must not have more than 301
            ' words. For any job type other than 2 or 3, MyArray keeps the previous job's
            ' contents.
            Case 3 'WRITE
                For n = 0 To UBound(iVKKDat)
                    MyArray(n) = iVKKDat(n)
                Next

        End Select

        '####################################################################################################################################################################################################################
        ' ******* Aktive Statusmeldung abfangen
        Select Case gAuftrag.GlobalName.ToLower
            ' The global name dranetra_error_status, in any letter case, addresses the status word
            ' kept for this station instead of an SNMP variable. The job's GR and PV are stored so
            ' that SendErrorChanges can report the value there later.
            Case "dranetra_error_status"

                FlagErrorStatusAktiv = True
                FehlerStation(station).GR_Status = gAuftrag.GR
                FehlerStation(station).PV_Status = gAuftrag.PV
                FehlerStation(station).Status_active = True


                ' A read returns the stored status in word 30.
                If gAuftrag.Auftragstyp = 2 Then
                    MyArray(30) = FehlerStation(station).Status
                End If

                If gAuftrag.Auftragstyp = 3 Then

                    ' On a write, bit &H10 of word 30 is a reset request: the status is cleared
                    ' only when SK_Status of the station, or of the station named in
                    ' VerweisAufStation, is above zero. Any other written value replaces the
                    ' status as it is; writing 16 while SK_Status is 2 clears both, and writing 8
                    ' sets the status to 8, which makes later jobs skip the station.
                    If (iVKKDat(30) And &H10) Then
                        Dim zVerbindungsStation As Integer = 0 'Wenn Verbindung benötigt, dann diese vorkriegen
                        If Verbindung(gAuftrag.Station).VerweisAufStation > 0 Then
                            zVerbindungsStation = Verbindung(gAuftrag.Station).VerweisAufStation
                        Else
                            zVerbindungsStation = gAuftrag.Station
                        End If

                        If SK_Status(zVerbindungsStation) > 0 Then
                            SK_Status(zVerbindungsStation) = 0
                            FehlerStation(station).Status = 0 ' Status löschen
                        End If
                    Else
                        FehlerStation(station).Status = MyArray(30)
                    End If

                End If

                ' A pseudo-variable job always reports one word and its own GR and PV, for reads
                ' and writes alike, and ends before any SNMP traffic.
                MyArray(25) = 1
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                BinNochDran = False
                Exit Sub

            ' Same pattern for the error counter: a read returns FehlerStation.Anzahl in word 30
            ' and a write stores word 30 there.
            Case "dranetra_error_count"

                FlagErrorStatusAktiv = True
                FehlerStation(station).GR_Counter = gAuftrag.GR
                FehlerStation(station).PV_counter = gAuftrag.PV
                FehlerStation(station).Counter_active = True


                If gAuftrag.Auftragstyp = 2 Then
                    MyArray(30) = FehlerStation(station).Anzahl
                End If

                If gAuftrag.Auftragstyp = 3 Then
                    FehlerStation(station).Anzahl = MyArray(30)
                End If

                MyArray(25) = 1
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                BinNochDran = False

                Exit Sub

        End Select

        '####################################################################################################################################################################################################################

        If FehlerStation(station).fAnz = 0 Then
            ' The first SNMP job for a station, recognised by fAnz being 0, records its GR, PV and
            ' count and clears the status. A job with count 0 leaves fAnz at 0, so the next job
            ' records again.
            FehlerStation(station).fGR = gAuftrag.GR
            FehlerStation(station).fPV = gAuftrag.PV
            FehlerStation(station).fAnz = gAuftrag.Anzahl
            FehlerStation(station).Status = 0 'sicherstellen da ja auch andere werte drin sind 
        End If

        ' The error counter wraps from above 30000 back to 10.
        If FehlerStation(station).Anzahl > 30000 Then
            FehlerStation(station).Anzahl = 10
        End If

        ' Boolean And Integer: True acts as -1, so the result is nonzero only when
        ' FlagErrorStatusAktiv is True and the status contains bit value 8. The job is then
        ' answered with count 0 and a Skip Station message, and the agent is never contacted.
        If ((FlagErrorStatusAktiv And (FehlerStation(station).Status And 8)) <> 0) Then
            MyArray(25) = 0
            MyArray(13) = gAuftrag.GR
            MyArray(14) = gAuftrag.PV
            BinNochDran = False
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVDF & "Skip Station", 0, MyArray)
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
            Exit Sub
        End If

        If DebugMode Then Zeit0 = Environment.TickCount

        Try
            Dim GlobalVar As String
            GlobalVar = Trim(sGlobalName)

            If (iVKKDat(1)) = 2 Then 'READ
                i = 0
                Dim MTemp1 As Integer
                Dim sErg As String
                sErg = ""
                ' SNMP_GET receives the trimmed global name as OID text. An answer starting with
                ' ERR is an error, and an empty answer falls through to the end of the Try, which
                ' completes the job with count 0.
                sErg = SNMP_GET(gAuftrag.Station, gAuftrag.GR, gAuftrag.PV, GlobalVar)
                If DebugMode Then DRANETRADebugMeldung(sVDF & "READ Result = " & sErg)

                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                    If sErg.StartsWith("ERR") Then
                        MyArray(25) = 0
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sVDF & sErg, 10080, MyArray)
                        BinNochDran = False
                        Exit Sub
                    Else

                        ' The answer text is stored in the data block by variable type: 0 and 3 as
                        ' Int16, 1 as 0 or 1, 2 as byte, 4 and 5 across two words, 6 as packed
                        ' characters and 7 as the bit pattern of a UInt16. A failing conversion
                        ' leaves the Try and is reported with code 10010.
                        Select Case gAuftrag.VarTyp
                            Case 0, 3 'Short
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    MyArray(30) = Convert.ToInt16(sErg)
                                End If
                            Case 1 'Bool
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    ' Only the exact text 0 counts as false; any other answer,
                                    ' even FALSE, stores 1.
                                    If sErg = "0" Then
                                        MyArray(30) = 0
                                    Else
                                        MyArray(30) = 1
                                    End If
                                End If

                            Case 2 'Byte
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    MyArray(30) = Convert.ToByte(sErg)
                                End If

                            Case 4 'Int32
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    MTemp1 = Convert.ToInt32(sErg)
                                End If
                                ' Int32ToInt16 puts the low half into word 30 and the high half
                                ' into word 31, so 70000, which is &H11170, gives 4464 and 1.
                                Int32ToInt16(MTemp1, zr1, zr2)
                                MyArray(30) = zr1
                                MyArray(31) = zr2

                            Case 5 'Float
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    ' Val reads the leading number with a dot as decimal separator
                                    ' regardless of culture, and text that is not a number gives
                                    ' 0.
                                    fTemp = Val(sErg)
                                End If
                                SingleToInt16(fTemp, zr1, zr2)
                                MyArray(30) = zr1
                                MyArray(31) = zr2

                            Case 6
                                Dim CharString As String = ""
                                Try
                                    Dim sTemp As String
                                    Dim Buffer As Byte()

                                    ' LSet pads the answer with spaces, or cuts it, to exactly two
                                    ' characters per word requested in Anzahl.
                                    CharString = LSet(sErg, gAuftrag.Anzahl * 2)

                                    Buffer = String2Bytes(CharString)
                                    ' Each word takes two characters with the first one in the
                                    ' high byte, so AB becomes &H4142 in word 30 and the next pair
                                    ' goes into word 31.
                                    For ii = 1 To gAuftrag.Anzahl
                                        sTemp = ""
                                        z99 = ii * 2 - 1
                                        If z99 < Buffer.Length Then
                                            sTemp = Right("00" & Hex(Buffer(z99)), 2)
                                        Else
                                            sTemp = "00"
                                        End If
                                        z99 = ii * 2 - 2
                                        If z99 < Buffer.Length Then
                                            sTemp = Right("00" & Hex(Buffer(z99)), 2) & sTemp
                                        Else
                                            sTemp = "00" & sTemp
                                        End If
                                        MyArray((DRANETRA_DATBLOCKPOS - 1) + ii) = Convert.ToInt16(Val("&H" & sTemp))
                                    Next
                                Catch err As Exception
                                    ' Any failure while packing, such as String2Bytes returning
                                    ' Nothing, ends the loop and leaves the words not yet filled
                                    ' at 0.
                                    Dim zTemp As String = err.ToString
                                    zTemp = zTemp
                                End Try

                            Case 7
                                'UInt16
                                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                                    ' Accepts values from 0 to 65535; the value passes through its
                                    ' hex text so that its 16-bit pattern is stored in the signed
                                    ' word.
                                    MTemp1 = Convert.ToUInt16(sErg)
                                    Dim MString As String = Hex(MTemp1)
                                    MyArray(30) = Convert.ToInt16(Val("&H" & MString))
                                End If

                        End Select

                        BinNochDran = False
                        ' A successful read reports the job's Anzahl as the word count in word 25.
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        Exit Sub

                    End If

                End If


            End If

            ' A write first turns the words from 30 on into text in the form SNMP_SET expects for
            ' the variable type.
            If iVKKDat(1) = 3 Then 'WRITE

                DRANETRADebugMeldung(sVDF & " WRITE to " & GlobalVar)

                Dim sVal As String = ""

                Select Case gAuftrag.VarTyp
                    Case 1 'Bool
                        ' Any nonzero word is written as TRUE.
                        If MyArray(30) = 0 Then
                            sVal = "FALSE"
                        Else
                            sVal = "TRUE"
                        End If
                    Case 2 'Byte
                        ' Convert.ToByte throws for words outside 0 to 255, which ends the job
                        ' with code 10010.
                        sVal = Convert.ToByte(MyArray(30)).ToString
                    Case 0, 3, 7 'Short, uint16
                        sVal = MyArray(30).ToString
                    Case 4
                        'word
                        Dim iTemp As Integer
                        ' Word 30 is the low half, so words 4464 and 1 give 70000.
                        Int16ToInt32(iTemp, MyArray(30), MyArray(31))
                        sVal = iTemp.ToString

                    Case 5
                        'single
                        Dim Buffer(3) As Byte
                        ' The two words are laid out low byte first and read back as one Single,
                        ' the reverse of SingleToInt16 on the read side; words 0 and 16256 give 1.
                        I_2B(MyArray(30), Buffer(0), Buffer(1))
                        I_2B(MyArray(31), Buffer(2), Buffer(3))
                        sVal = B_2F(Buffer(0), Buffer(1), Buffer(2), Buffer(3)).ToString
                    Case 6
                        sVal = ""
                        ' Each word yields two characters, high byte first, so &H4142 writes AB.
                        ' The Trim below then removes leading and trailing spaces of the padded
                        ' text.
                        For ii As Integer = 0 To gAuftrag.Anzahl - 1
                            Dim bb1 As Byte = 0
                            Dim bb2 As Byte = 0
                            I_2B(MyArray(30 + ii), bb1, bb2)
                            sVal = sVal & Chr(bb2) & Chr(bb1)
                        Next
                End Select

                Dim sErg As String = ""

                sVal = Trim(sVal)
                sErg = ""
                sErg = SNMP_SET(gAuftrag.Station, gAuftrag.GR, gAuftrag.PV, GlobalVar, sVal)

                If DebugMode Then DRANETRADebugMeldung(sVDF & " write Result= " & sErg)

                ' An empty answer counts as success; SNMP_SET returns Nothing when a v1 Set answer
                ' contains no variables.
                If sErg IsNot Nothing AndAlso sErg.Length > 0 Then
                    If sErg.StartsWith("ERR") Then
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        BinNochDran = False

                        ' Unlike the read error, this error text is sent without the sVDF prefix.
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, sErg, 10090, MyArray)
                        Exit Sub
                    End If

                End If


                BinNochDran = False
                'Bestätigung des Write an das VKF 
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                Exit Sub

            End If

            ' ******* Unbekannter Auftrag

            MyArray(25) = 0
            ' Reached for a job type other than 2 or 3 and for a read with an empty answer: the
            ' job completes with count 0 and MyArray as it stands.
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, AuftragNR, MyArray)
            BinNochDran = False

        Catch ex As Exception 'Fehler beim Auftrag holen
            ' The exception text goes to the host together with the buffer as it was when the
            ' failure happened.
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, ex.ToString, 10010, MyArray)
            BinNochDran = False
        End Try

    End Sub

    ''' <summary>
    ''' Called by the host at shutdown; it releases nothing and leaves the station table and buffers
    ''' untouched.
    ''' </summary>
    Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        'im folgendem einfach alle Treiberanforderungen
        'wieder freigeben.... 
    End Sub

    ''' <summary>
    ''' Writes sValue to the variable OID at the station's agent and returns a text starting with
    ''' OK, or one starting with ERR. Both protocol paths first read the variable to learn its SNMP
    ''' type and then send the value encoded with that type, so the variable must be readable as
    ''' well as writable.
    ''' </summary>
    Private Function SNMP_SET(ByVal Station As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal OID As String, ByVal sValue As String) As String

        Dim ret_Value As String
        Dim Adresse As String = ""
        Dim sTemp As String = ""

        If Station > -1 AndAlso Station < 256 Then
            Adresse = GETSET_Security(Station).Adresse
            sTemp = GETSET_Security(Station).Community
        End If
        If Adresse Is Nothing OrElse Adresse.Length < 1 Then Adresse = gAuftrag.ServerName
        If sTemp Is Nothing OrElse sTemp.Length < 1 Then sTemp = "public"

        ' An address of the form host:port is split at the colon; otherwise port 161 is used, so
        ' agent:1161 gives host agent and port 1161.
        Dim MyArr() As String = Split(Adresse, ":")
        Dim snmpSetPort As String = "161"
        If MyArr.Length > 1 Then
            snmpSetPort = MyArr(1)
            Adresse = MyArr(0)
        End If

        If DebugMode Then DRANETRADebugMeldung(sVDF & " write to " & Adresse & " = " & OID & " with " & sValue)

        ' Version 3 in the station table selects SNMPv3; every other value, including the 1 that
        ' Load_Ini assigns, uses the v1 path.
        If GETSET_Security(Station).Version = 3 Then
            '########## SNMP V3 BEGIN ##############################################################################################################
            Try
                Dim IP = New SnmpSharpNet.IpAddress(Adresse)

                Dim Target = New SnmpSharpNet.UdpTarget(IP)
                Dim securityParams = New SnmpSharpNet.SecureAgentParameters()
                '// Make a request to the agent to see if it supports the SNMP v.3 protocol
                '// and to find out it's EngineID   
                Try
                    ' Discovery asks the agent for its engine ID and timing values, which
                    ' SecureAgentParameters must hold before an authenticated request can be
                    ' built.
                    If (Not Target.Discovery(securityParams)) Then
                        '// Discovery failed.
                        Target.Close()

                        Return "ERR V3 Discovery failed. Unable to continue..."

                    End If
                Catch ex As SnmpSharpNet.SnmpAuthenticationException
                    Return "ERR 1V3 " & ex.ToString

                Catch ex As Exception
                    Dim errorMsg = ex.ToString
                    errorMsg = errorMsg


                    Return "ERR 2V3 " & ex.ToString
                End Try

                '// Build a request
                Dim pdu = New SnmpSharpNet.Pdu()
                ' This Get serves only as a probe: its answer supplies the type that the value is
                ' encoded with in the Set below.
                pdu.Type = SnmpSharpNet.PduType.Get
                pdu.VbList.Add(OID)

                '// Authentication: MD5/SHA1, privacy: DES/AES128/AES192/AES256/TripleDES.
                '// Users must exist in your agent.

                '// Create a SNMP v.3 parameter set and set user authentication and privacy information to it

                Dim zAuth = SnmpSharpNet.AuthenticationDigests.None
                ' Authentication names are compared ignoring case; anything other than md5 or sha1
                ' leaves authentication off.
                If GETSET_Security(Station).AuthMethode IsNot Nothing AndAlso GETSET_Security(Station).AuthMethode.Length > 0 Then
                    If GETSET_Security(Station).AuthMethode.ToLower = "md5" Then
                        zAuth = SnmpSharpNet.AuthenticationDigests.MD5
                    End If
                    If GETSET_Security(Station).AuthMethode.ToLower = "sha1" Then
                        zAuth = SnmpSharpNet.AuthenticationDigests.SHA1
                    End If
                End If

                ' Privacy works the same way: aes128, aes192, aes256, des and tripledes are
                ' recognised, and anything else means no privacy.
                Dim zPriv = SnmpSharpNet.PrivacyProtocols.None
                If GETSET_Security(Station).PrivMethode IsNot Nothing AndAlso GETSET_Security(Station).PrivMethode.Length > 0 Then
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes128" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES128
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes192" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES192
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes256" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES256
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "des" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.DES
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "tripledes" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.TripleDES
                    End If
                End If

                ' Both passwords are shown as *** in the debug text.
                If DebugMode Then DRANETRADebugMeldung(sVDF & " writing User=" & GETSET_Security(Station).Username & " Auth: " & GETSET_Security(Station).AuthMethode & " : " & "***" & "  Priv: " & GETSET_Security(Station).PrivMethode & " : " & "***")

                securityParams.authPriv(GETSET_Security(Station).Username, zAuth, GETSET_Security(Station).AuthPW, zPriv, GETSET_Security(Station).PrivPW)

                Dim result As SnmpSharpNet.SnmpV3Packet

                ' // Try to make an SNMP v.3 request.
                ' // An exception will be thrown if we receive a report from the agent
                ' // because of invalid security parameters
                Try
                    result = CType(Target.Request(pdu, securityParams), SnmpSharpNet.SnmpV3Packet)
                Catch ex As Exception
                    Return "ERR 3V3 " & ex.ToString
                End Try

                '// Check for report. Most errors will generate a report to be sent back
                '// instead of a regular response. 
                Dim state As String = ""
                ' Report variables are collected into state, but the ErrorStatus test that follows
                ' decides what is finally returned.
                If Not result Is Nothing Then
                    If CType(result.ScopedPdu, SnmpSharpNet.Pdu).Type = SnmpSharpNet.PduType.Report Then
                        state = "ERR SNMPv3 report:"
                        '// Report can contain multiple variables describing the
                        '// nature of the problem
                        For Each vb As SnmpSharpNet.Vb In CType(result.ScopedPdu, SnmpSharpNet.Pdu).VbList
                            state &= vb.Oid.ToString() + "  " + SnmpSharpNet.SnmpConstants.GetTypeName(vb.Value.Type) + "," + vb.Value.ToString()
                        Next
                    End If
                    ' After a probe answer without error the same Pdu object is reused: its type
                    ' becomes Set and its list is refilled with one variable.
                    If CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus = 0 Then

                        '// We have a valid response from the agent - we are authenticated.
                        '// This response will be encrypted if privacy protocol was used.

                        pdu.Type = SnmpSharpNet.PduType.Set
                        pdu.VbList.Clear()
                        For Each vb As SnmpSharpNet.Vb In CType(result.ScopedPdu, SnmpSharpNet.Pdu).VbList

                            ' The value type comes from the first variable of the probe answer
                            ' only, as the Exit For shows: an INTEGER variable and sValue 42 send
                            ' Integer32 42, a string variable sends an OctetString. Most
                            ' conversions catch a failure and only log it in debug mode.
                            Select Case vb.Value.Type
                                Case SnmpSharpNet.SnmpConstants.SMI_UNSIGNED32
                                    Dim ai32 As SnmpSharpNet.UInteger32
                                    Try
                                        ai32 = New SnmpSharpNet.UInteger32(Convert.ToUInt32(sValue))
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING UNSIGNED32 " & sValue)
                                    End Try

                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), ai32)

                                Case SnmpSharpNet.SnmpConstants.SMI_TIMETICKS
                                    Dim ati As SnmpSharpNet.TimeTicks
                                    Try
                                        ati = New SnmpSharpNet.TimeTicks(Convert.ToUInt32(sValue))
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING TimeTicks " & sValue)
                                    End Try

                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), ati)
                                Case SnmpSharpNet.SnmpConstants.SMI_GAUGE32
                                    Dim ag32 As SnmpSharpNet.Gauge32
                                    ag32 = New SnmpSharpNet.Gauge32(Convert.ToUInt32(sValue))
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), ag32)
                                Case SnmpSharpNet.SnmpConstants.SMI_COUNTER64
                                    Dim ac64 As SnmpSharpNet.Counter64
                                    Try
                                        ac64 = New SnmpSharpNet.Counter64(sValue)
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING Counter64 " & sValue)
                                    End Try
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), ac64)
                                Case SnmpSharpNet.SnmpConstants.SMI_INTEGER, SnmpSharpNet.SnmpConstants.SMI_COUNTER32
                                    Dim aint As SnmpSharpNet.Integer32
                                    Try
                                        aint = New SnmpSharpNet.Integer32(Convert.ToInt32(sValue))
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING Integer32 " & sValue)
                                    End Try
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), aint)

                                Case SnmpSharpNet.SnmpConstants.SMI_IPADDRESS
                                    Dim ai As SnmpSharpNet.IpAddress
                                    Try
                                        ai = New SnmpSharpNet.IpAddress(sValue)
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING IpAddress " & sValue)
                                    End Try
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), ai)
                                ' An OBJECT IDENTIFIER variable is sent as an OctetString holding
                                ' the text of sValue.
                                Case SnmpSharpNet.SnmpConstants.SMI_OBJECTID
                                    Dim os As SnmpSharpNet.OctetString
                                    Try
                                        os = New SnmpSharpNet.OctetString(sValue)
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING IpAddress " & sValue)
                                    End Try
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), os)
                                Case SnmpSharpNet.SnmpConstants.SMI_STRING, SnmpSharpNet.SnmpConstants.SMI_APPSTRING
                                    Dim os As SnmpSharpNet.OctetString
                                    Try
                                        os = New SnmpSharpNet.OctetString(sValue)
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING string " & sValue)
                                    End Try
                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), os)

                                Case Else
                                    Dim os As SnmpSharpNet.OctetString
                                    Try
                                        os = New SnmpSharpNet.OctetString(sValue)
                                    Catch ex As Exception
                                        If DebugMode Then DRANETRADebugMeldung(sVDF & " ERR CASTING else string " & sValue & " Type=" & vb.Type.ToString)
                                    End Try


                                    pdu.VbList.Add(New SnmpSharpNet.Oid(OID), os)
                            End Select
                            Exit For
                        Next

                        Try
                            result = CType(Target.Request(pdu, securityParams), SnmpSharpNet.SnmpV3Packet)
                        Catch ex As Exception
                            Return "ERR 3V3 " & ex.ToString
                        End Try


                        ' The Set answer yields OK :) unless it is a report, in which case the
                        ' last report variable forms the ERR text.
                        If Not result Is Nothing Then
                            If CType(result.ScopedPdu, SnmpSharpNet.Pdu).Type = SnmpSharpNet.PduType.Report Then
                                For Each vb As SnmpSharpNet.Vb In CType(result.ScopedPdu, SnmpSharpNet.Pdu).VbList
                                    state = "ERR 3V3 " & vb.Oid.ToString() + "  " + SnmpSharpNet.SnmpConstants.GetTypeName(vb.Value.Type) + "," + vb.Value.ToString()
                                Next
                            Else
                                state = "OK :)"
                            End If
                        End If

                    Else
                        ' A probe answer with an error status returns the library's message
                        ' followed by the status and index numbers.
                        state = "ERR 5V3: " & SnmpSharpNet.SnmpError.ErrorMessage(CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus).ToString & "," & CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus.ToString & "," & CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorIndex.ToString
                    End If
                End If
                Target.Close()
                Return state

            Catch ex As Exception
                Return "ERR 6V3: " & ex.ToString
            End Try
            '########## SNMP V3 END ################################################################################################################

        Else 'V1

            ' The v1 path also probes with a Get through SimpleSnmp and then sends one Set
            ' variable built from the type of the answer.
            Dim snmpSetOid = New String() {OID}
            Dim reply As SnmpSharpNet.SimpleSnmp
            Dim snmpOid As SnmpSharpNet.Oid
            Dim vbc As SnmpSharpNet.Vb
            Dim results As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType)

            reply = New SnmpSharpNet.SimpleSnmp(Adresse, sTemp)

            If (Not reply.Valid) Then
                ret_Value = "ERR Invalid hostname/community."
                Return ret_Value
            End If
            '-------------------------------------------

            If Fehlertoleranz > 1 Then
                ' These settings apply only when Fehlertoleranz is above 1: a value of 3 gives
                ' Retry 4 and Timeout 4000 ms.
                reply.Retry = Fehlertoleranz + 1  ' Set retry
                reply.Timeout = 1000 + (Fehlertoleranz * 1000)
            End If

            '--------------------------------------------------------------------------------------------

            snmpOid = New SnmpSharpNet.Oid(OID)
            reply.PeerPort = CInt(snmpSetPort)
            results = reply.Get(SnmpSharpNet.SnmpVersion.Ver1, snmpSetOid)

            If (results Is Nothing) = False Then
                For Each keyValue As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In results
                    Try
                    Catch ex As Exception
                    End Try
                    ' For INTEGER, Counter32 and Gauge32 the value is sent as Integer32, unsigned
                    ' variables get UInteger32, and TimeTicks and Counter64 variables get no value
                    ' built here.
                    Select Case keyValue.Value.Type
                        Case SnmpSharpNet.SnmpConstants.SMI_UNSIGNED32
                            Dim ai32 As SnmpSharpNet.UInteger32
                            ai32 = New SnmpSharpNet.UInteger32(Convert.ToUInt32(sValue))
                            vbc = New SnmpSharpNet.Vb(snmpOid, ai32)
                        Case SnmpSharpNet.SnmpConstants.SMI_TIMETICKS, SnmpSharpNet.SnmpConstants.SMI_COUNTER64
                            Continue For
                        Case SnmpSharpNet.SnmpConstants.SMI_INTEGER, SnmpSharpNet.SnmpConstants.SMI_COUNTER32, SnmpSharpNet.SnmpConstants.SMI_GAUGE32
                            Dim aint As SnmpSharpNet.Integer32
                            aint = New SnmpSharpNet.Integer32(Convert.ToInt32(sValue))
                            vbc = New SnmpSharpNet.Vb(snmpOid, aint)
                            Continue For
                        Case SnmpSharpNet.SnmpConstants.SMI_STRING, SnmpSharpNet.SnmpConstants.SMI_APPSTRING
                            Dim os As SnmpSharpNet.OctetString
                            os = New SnmpSharpNet.OctetString(sValue)

                            vbc = New SnmpSharpNet.Vb(snmpOid, os)
                        Case Else
                            Dim os As SnmpSharpNet.OctetString
                            os = New SnmpSharpNet.OctetString(sValue)

                            vbc = New SnmpSharpNet.Vb(snmpOid, os)
                    End Select
                Next
            End If
            Dim parameters = New SnmpSharpNet.Vb() {vbc}
            '--------------------------------------------
            results = reply.[Set](SnmpSharpNet.SnmpVersion.Ver1, parameters)
            ' Any variable in the Set answer yields OK. An answer with no variables reaches the
            ' end of the function, which returns Nothing, and DRANETRA_Auftrag counts that as
            ' success.
            If (results Is Nothing) = False Then
                '-----------------------------
                For Each keyValue As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In results
                    Return "OK"
                Next
                '------------------------------------------
            Else
                Return "ERR Set operation failed."
            End If


        End If

    End Function

    ''' <summary>
    ''' Turns a job's global name into an OID: text after a double slash is cut off and the rest
    ''' trimmed, and names of the standard MIB-II system group, compared ignoring case, become their
    ''' numeric instance OIDs. So sysName // host gives 1.3.6.1.2.1.1.5.0; any other text is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetCleanOID(ByVal IN_OID As String) As String
        If InStr(1, IN_OID, "//") > 0 Then
            IN_OID = Left(IN_OID, InStr(1, IN_OID, "//") - 1).Trim
        End If

        Select Case IN_OID.ToLower
            Case "sysdescr", "sysdescription"
                IN_OID = "1.3.6.1.2.1.1.1.0"
            Case "sysobjectid"
                IN_OID = "1.3.6.1.2.1.1.2.0"
            Case "sysuptime"
                IN_OID = "1.3.6.1.2.1.1.3.0"
            Case "syscontact"
                IN_OID = "1.3.6.1.2.1.1.4.0"
            Case "sysname"
                IN_OID = "1.3.6.1.2.1.1.5.0"
            Case "syslocation"
                IN_OID = "1.3.6.1.2.1.1.6.0"
            Case "sysservices"
                IN_OID = "1.3.6.1.2.1.1.7.0"
            Case "sysorlastchange"
                IN_OID = "1.3.6.1.2.1.1.8.0"
            Case "sysortable"
                IN_OID = "1.3.6.1.2.1.1.9.0"
        End Select

        Return IN_OID
    End Function

    ''' <summary>
    ''' Reads one variable and returns its value as text, or a text starting with ERR. The station's
    ''' table entry selects address, community and protocol version, while gAuftrag decides how the
    ''' value is rendered: VarTyp 6 gets the library's text, TimeTicks are rebuilt as a number of
    ''' the job's type, and other values give their own text.
    ''' </summary>
    Private Function SNMP_GET(ByVal Station As Integer, ByVal GR As Integer, ByVal PV As Integer, ByVal OID As String) As String

        Dim Adresse As String = ""
        Dim sTemp As String = ""
        Dim sOrgOID As String = OID
        OID = GetCleanOID(OID)

        ' sOrgOID keeps the name as written, in braces, only when GetCleanOID changed it; it
        ' appears only in debug messages.
        If OID = sOrgOID Then
            sOrgOID = ""
        Else
            sOrgOID = " {" & sOrgOID & "}"
        End If

        If Station > -1 AndAlso Station < 256 Then
            Adresse = GETSET_Security(Station).Adresse
            sTemp = GETSET_Security(Station).Community
        End If

        If Adresse Is Nothing OrElse Adresse.Length < 1 Then

            Adresse = gAuftrag.ServerName

            '#####
            '##### Port je Station hochzählen
            '#####
            If Station > 0 Then
                ' With no address in the table and a station above 0, the text after the third dot
                ' of the server name is read as a number and the station number is added, so
                ' server name w.x.y.10 with station 5 gives w.x.y.15. A server name with fewer
                ' than three dots is used unchanged.
                Dim CheckHack As Short = InStr(1, gAuftrag.ServerName, ".")
                If CheckHack > 0 Then
                    CheckHack = InStr(CheckHack + 1, gAuftrag.ServerName, ".")
                    If CheckHack > 0 Then
                        CheckHack = InStr(CheckHack + 1, gAuftrag.ServerName, ".")
                        If CheckHack > 0 Then
                            Dim ipPort1 As String = Left(gAuftrag.ServerName, CheckHack)
                            Dim ipPort2 As String = Right(gAuftrag.ServerName, Len(gAuftrag.ServerName) - CheckHack)
                            Dim iPort As Short = CInt(ipPort2)
                            Adresse = ipPort1 & (iPort + gAuftrag.Station)
                        End If
                    End If
                End If
            End If

        End If

        ' Without a community in the table, public is used.
        If sTemp Is Nothing OrElse sTemp.Length < 1 Then sTemp = "public"

        Dim MyArr() As String = Split(Adresse, ":")
        Dim snmpGetPort As String = "161"
        If MyArr.Length > 1 Then
            snmpGetPort = MyArr(1)
            Adresse = MyArr(0)
        End If


        ' Protocol selection as in SNMP_SET: Version 3 uses SNMPv3 and any other value uses v1.
        If GETSET_Security(Station).Version = 3 Then
            '########## SNMP V3 BEGIN ##############################################################################################################
            Try
                Dim IP = New SnmpSharpNet.IpAddress(Adresse)
                Dim Target = New SnmpSharpNet.UdpTarget(IP)
                Dim securityParams = New SnmpSharpNet.SecureAgentParameters()
                '// Make a request to the agent to see if it supports the SNMP v.3 protocol
                '// and to find out its EngineID

                If DebugMode Then
                    DRANETRADebugMeldung(sVDF & "Try Get V3 from " & Adresse & " = " & OID & sOrgOID)
                End If


                Try
                    If (Not Target.Discovery(securityParams)) Then
                        '// Discovery failed.

                        Target.Close()
                        Return "ERR V3 Discovery failed. Unable to continue..."

                    End If
                Catch ex As SnmpSharpNet.SnmpAuthenticationException
                    Return "ERR 1V3 " & ex.ToString
                Catch ex As Exception
                    Dim errorMsg = ex.ToString
                    errorMsg = errorMsg

                    Return "ERR 2V3 " & ex.ToString
                End Try


                '// Build a request
                Dim pdu = New SnmpSharpNet.Pdu()
                pdu.Type = SnmpSharpNet.PduType.Get
                pdu.VbList.Add(OID)

                '// Create a SNMP v.3 parameter set and set user authentication and privacy information to it
                Dim zAuth = SnmpSharpNet.AuthenticationDigests.None
                If GETSET_Security(Station).AuthMethode IsNot Nothing AndAlso GETSET_Security(Station).AuthMethode.Length > 0 Then
                    If GETSET_Security(Station).AuthMethode.ToLower = "md5" Then
                        zAuth = SnmpSharpNet.AuthenticationDigests.MD5
                    End If
                    If GETSET_Security(Station).AuthMethode.ToLower = "sha1" Then
                        zAuth = SnmpSharpNet.AuthenticationDigests.SHA1
                    End If
                End If

                Dim zPriv = SnmpSharpNet.PrivacyProtocols.None
                If GETSET_Security(Station).PrivMethode IsNot Nothing AndAlso GETSET_Security(Station).PrivMethode.Length > 0 Then
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes128" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES128
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes192" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES192
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "aes256" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.AES256
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "des" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.DES
                    End If
                    If GETSET_Security(Station).PrivMethode.ToLower = "tripledes" Then
                        zPriv = SnmpSharpNet.PrivacyProtocols.TripleDES
                    End If
                End If

                securityParams.authPriv(GETSET_Security(Station).Username, zAuth, GETSET_Security(Station).AuthPW, zPriv, GETSET_Security(Station).PrivPW)

                Dim result As SnmpSharpNet.SnmpV3Packet

                '// Try to make an SNMP v.3 request.
                '// An exception will be thrown if we receive a report from the agent
                '// because of invalid security parameters

                Try
                    result = CType(Target.Request(pdu, securityParams), SnmpSharpNet.SnmpV3Packet)

                Catch ex As Exception
                    Return "ERR 3V3 " & ex.ToString
                End Try

                Dim state As String = ""

                '// Check for report. Most errors will generate a report to be sent back
                '// instead of a regular response. 

                If Not result Is Nothing Then
                    ' The PDU type is only logged; state is emptied again before the answer is
                    ' evaluated.
                    state = sVDF & CType(result.ScopedPdu, SnmpSharpNet.Pdu).Type.ToString
                    If DebugMode Then DRANETRADebugMeldung(state)
                    state = ""

                    If CType(result.ScopedPdu, SnmpSharpNet.Pdu).Type = SnmpSharpNet.PduType.Report Then
                        state = "ERR SNMPv3 report:"
                        '// Report can contain multiple variables describing the
                        '// nature of the problem

                        For Each vb As SnmpSharpNet.Vb In CType(result.ScopedPdu, SnmpSharpNet.Pdu).VbList
                            state &= (vb.Oid.ToString() + "  " + SnmpSharpNet.SnmpConstants.GetTypeName(vb.Value.Type) + "," + vb.Value.ToString())
                        Next
                        If DebugMode Then DRANETRADebugMeldung(state)

                    End If
                    '// Reply variables are returned in the same order as they were added
                    '//  to the VbList

                    If CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus = 0 Then

                        '// We have a valid response from the agent - we are authenticated.
                        '// This response will be encrypted if privacy protocol was used.

                        For Each vb As SnmpSharpNet.Vb In CType(result.ScopedPdu, SnmpSharpNet.Pdu).VbList
                            If DebugMode Then DRANETRADebugMeldung("V3 " & vb.Oid.ToString() + "  " + SnmpSharpNet.SnmpConstants.GetTypeName(vb.Value.Type) + "," + vb.Value.ToString())

                            ' Only the variable whose OID text equals the requested OID is used.
                            ' If none matches, the result stays empty, or holds the report text
                            ' when a report arrived.
                            If vb.Oid.ToString = OID Then
                                If gAuftrag.VarTyp = 6 Then
                                    state = vb.Value.ToString
                                Else
                                    '// Set Target Variable
                                    Dim sResult As String = ""
                                    Select Case (vb.Value.Type)
                                        Case SnmpSharpNet.SnmpConstants.SMI_COUNTER32, SnmpSharpNet.SnmpConstants.SMI_COUNTER64, SnmpSharpNet.SnmpConstants.SMI_INTEGER, SnmpSharpNet.SnmpConstants.SMI_GAUGE32, SnmpSharpNet.SnmpConstants.SMI_UNSIGNED32
                                            sResult = vb.Value.ToString
                                        Case SnmpSharpNet.SnmpConstants.SMI_TIMETICKS
                                            Try
                                                ' TimeTicks are rebuilt from their BER encoding:
                                                ' z(0) is the tag, z(1) the length, and the value
                                                ' bytes follow with the most significant first, so
                                                ' they are copied in reverse into an eight-byte
                                                ' buffer that BitConverter reads low byte first. The
                                                ' encoding 43 02 01 2C fills the buffer with 2C 01,
                                                ' which read as Int16 gives 300.
                                                Dim myTimeTicks() As Byte = New Byte(7) {}
                                                Dim i0 As Integer
                                                For i0 = 0 To myTimeTicks.Length - 1
                                                    myTimeTicks(i0) = 0 'Erst mal auffüllen
                                                Next
                                                Dim z As SnmpSharpNet.MutableByte
                                                z = New SnmpSharpNet.MutableByte
                                                vb.Value.encode(z)
                                                Dim sZAB As String = ""

                                                Dim ii As Integer
                                                Dim ib As Integer
                                                Dim ss As String

                                                If z.Length > 1 Then
                                                    For ii = 0 To z.Length - 1
                                                        sZAB = sZAB & z(ii).ToString & ";"
                                                    Next
                                                End If
                                                If z.Length > 1 Then
                                                    ss = ""
                                                    For i = 2 + CInt(z(1)) - 1 To 2 Step -1
                                                        If ib < myTimeTicks.Length Then
                                                            myTimeTicks(ib) = z(i)
                                                        End If
                                                        ss = ss & myTimeTicks(ib).ToString & ";"
                                                        ib = ib + 1
                                                    Next
                                                End If

                                                z = Nothing

                                                ' The buffer is read as the job's type: VarTyp 0
                                                ' reads two bytes, or eight when Anzahl is 2 or
                                                ' more, 4 reads four bytes, 5 a Single and 2 only
                                                ' the lowest byte.
                                                Select Case (gAuftrag.VarTyp)

                                                    Case 0 'Short
                                                        If gAuftrag.Anzahl < 2 Then
                                                            sResult = BitConverter.ToInt16(myTimeTicks, 0).ToString
                                                        Else
                                                            sResult = BitConverter.ToInt64(myTimeTicks, 0).ToString
                                                        End If

                                                    Case 1 'Bool
                                                        sResult = BitConverter.ToBoolean(myTimeTicks, 0).ToString
                                                    Case 2 'Byte
                                                        sResult = myTimeTicks(0).ToString
                                                    Case 3 'UInt16
                                                        sResult = BitConverter.ToInt16(myTimeTicks, 0).ToString
                                                    Case 7 'UInt16
                                                        sResult = BitConverter.ToUInt16(myTimeTicks, 0).ToString

                                                    Case 4 'Int32
                                                        sResult = BitConverter.ToInt32(myTimeTicks, 0).ToString
                                                    Case 5 'Float
                                                        sResult = BitConverter.ToSingle(myTimeTicks, 0).ToString
                                                    Case 6 '#### Char ### HANDLED BEFORE
                                                        sResult = vb.Value.ToString
                                                    Case Else 'Default Char
                                                        sResult = vb.Value.ToString
                                                End Select


                                            Catch err As Exception

                                            End Try
                                        Case Else
                                            sResult = vb.Value.ToString
                                    End Select
                                    ' After a failed TimeTicks conversion sResult is still empty,
                                    ' so the read returns an empty answer and the job completes
                                    ' with count 0.
                                    state = sResult

                                End If

                                Exit For
                            End If
                        Next


                    Else
                        'Fehler Response
                        state = "ERR 5V3: " & SnmpSharpNet.SnmpError.ErrorMessage(CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus).ToString & "," & CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorStatus.ToString & "," & CType(result.ScopedPdu, SnmpSharpNet.Pdu).ErrorIndex.ToString

                    End If

                End If

                Target.Close()
                Return state

            Catch ex As Exception
                Return "ERR 6V3: " & ex.ToString
            End Try
        Else 'V1

            '# Basic flow:
            '  1. Create new SimpleSnmp object to specified host  (uses V1 community)
            '  2. Check validity 
            '  3. Make SNMP request(s).
            '  4. Process results
            Dim snmpGetOid = New String() {OID}
            Dim reply As SnmpSharpNet.SimpleSnmp
            Dim results As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType)

            ' Windows CE or the useplainvb switch send v1 reads through the hand-built packet
            ' code, which uses the port but not Fehlertoleranz and waits for a reply about four
            ' seconds at most.
            If Environment.OSVersion.Platform = PlatformID.WinCE OrElse useplainvb Then
                Dim sPlain As String = ""
                If DebugMode Then
                    DRANETRADebugMeldung(sVDF & "Try Get V1 plain from " & Adresse & " = " & OID & sOrgOID)
                End If
                sPlain = SNMP_Get_CE(Adresse, CInt(snmpGetPort), OID, sTemp)
                Return sPlain
            Else

                If DebugMode Then
                    DRANETRADebugMeldung(sVDF & "Try Get V1 c# from " & Adresse & " = " & OID & sOrgOID)
                End If

                '# Create a new SimpleSnmp object for agent|community string
                reply = New SnmpSharpNet.SimpleSnmp(Adresse, sTemp)

                '# Check if this is a valid SimpleSnmp settings

                If (Not reply.Valid) Then
                    Return "ERR Invalid hostname/community:" & Adresse & "/" & sTemp
                End If

                reply.PeerPort = CInt(snmpGetPort)

                If Fehlertoleranz > 1 Then
                    reply.Retry = Fehlertoleranz + 1  ' Set retry
                    reply.Timeout = 1000 + (Fehlertoleranz * 1000)
                End If

                results = reply.Get(SnmpSharpNet.SnmpVersion.Ver1, snmpGetOid)

                '# Process SNMP Get results     

                '# Check if results are present
                If (results Is Nothing) = False Then

                    '# Results are returned encapsulated as AsnTypes, in the order
                    '# received from the agent.
                    For Each keyValue As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In results

                        ' Only the first result is used: VarTyp 6 gets the library's text, and
                        ' other types go through the same conversion as the v3 path.
                        If gAuftrag.VarTyp = 6 Then
                            Return keyValue.Value.ToString
                        Else
                            Dim sResult As String = ""
                            Select Case (keyValue.Value.Type)
                                Case SnmpSharpNet.SnmpConstants.SMI_COUNTER32, SnmpSharpNet.SnmpConstants.SMI_COUNTER64, SnmpSharpNet.SnmpConstants.SMI_INTEGER, SnmpSharpNet.SnmpConstants.SMI_GAUGE32, SnmpSharpNet.SnmpConstants.SMI_UNSIGNED32
                                    sResult = keyValue.Value.ToString
                                Case SnmpSharpNet.SnmpConstants.SMI_TIMETICKS
                                    Try
                                        Dim myTimeTicks() As Byte = New Byte(7) {}
                                        Dim i0 As Integer
                                        For i0 = 0 To myTimeTicks.Length - 1
                                            myTimeTicks(i0) = 0 'Erst mal auffüllen
                                        Next

                                        Dim z As SnmpSharpNet.MutableByte
                                        z = New SnmpSharpNet.MutableByte
                                        keyValue.Value.encode(z)
                                        Dim sZAB As String = ""

                                        Dim ii As Integer
                                        Dim ib As Integer
                                        Dim ss As String

                                        If z.Length > 1 Then
                                            For ii = 0 To z.Length - 1
                                                sZAB = sZAB & z(ii).ToString & ";"
                                            Next
                                        End If
                                        If z.Length > 1 Then
                                            ss = ""
                                            For i = 2 + CInt(z(1)) - 1 To 2 Step -1
                                                If ib < myTimeTicks.Length Then
                                                    myTimeTicks(ib) = z(i)
                                                End If
                                                ss = ss & myTimeTicks(ib).ToString & ";"
                                                ib = ib + 1
                                            Next
                                        End If

                                        z = Nothing

                                        Select Case (gAuftrag.VarTyp)

                                            Case 0 'Short
                                                If gAuftrag.Anzahl < 2 Then
                                                    sResult = BitConverter.ToInt16(myTimeTicks, 0).ToString
                                                Else
                                                    sResult = BitConverter.ToInt64(myTimeTicks, 0).ToString
                                                End If

                                            Case 1 'Bool
                                                sResult = BitConverter.ToBoolean(myTimeTicks, 0).ToString
                                            Case 2 'Byte
                                                sResult = myTimeTicks(0).ToString
                                            Case 3 'UInt16
                                                sResult = BitConverter.ToInt16(myTimeTicks, 0).ToString
                                            Case 7 'UInt16
                                                sResult = BitConverter.ToUInt16(myTimeTicks, 0).ToString

                                            Case 4 'Int32
                                                sResult = BitConverter.ToInt32(myTimeTicks, 0).ToString
                                            Case 5 'Float
                                                sResult = BitConverter.ToSingle(myTimeTicks, 0).ToString
                                            Case 6 '#### Char ### HANDLED BEFORE
                                                sResult = keyValue.Value.ToString
                                            Case Else 'Default Char
                                                sResult = keyValue.Value.ToString
                                        End Select

                                    Catch err As Exception

                                    End Try


                                Case Else
                                    sResult = keyValue.Value.ToString

                            End Select

                            Return sResult

                        End If

                    Next
                    ' A result set without entries gives plain ERR, a missing result set ERR no
                    ' response.
                    Return "ERR"

                Else

                    Return "ERR no response"

                End If

            End If

        End If

    End Function

#Region "Debug"

    ''' <summary>
    ''' Sends the text to the host as an error message with code 0 together with the current
    ''' MyArray; HostCallBack must already be set.
    ''' </summary>
    Public Sub DRANETRADebugMeldung(ByVal Instring As String)
        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, Instring, 0, MyArray)
    End Sub

    ''' <summary>
    ''' Pushes a station's current status and error counter to the host as if they had been read,
    ''' using the GR and PV stored when the pseudo-variables were last used. Each value is sent only
    ''' after its pseudo-variable has been used, and the method fills its own buffer so that MyArray
    ''' stays unchanged; the job number is the one of the last job.
    ''' </summary>
    Private Sub SendErrorChanges(ByVal Station As Integer)
        'nachricht an Master
        Dim iTemp(300) As Short

        ' Word 1 set to 2 marks a read result, word 22 carries the station and word 25 a count of
        ' one word.
        iTemp(1) = 2
        iTemp(22) = Station 'Globaler Error ID 
        iTemp(25) = 1

        iTemp(25) = 1
        If (FehlerStation(Station).Status_active) Then
            iTemp(13) = FehlerStation(Station).GR_Status
            iTemp(14) = FehlerStation(Station).PV_Status
            iTemp(30) = FehlerStation(Station).Status
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iTemp)
        End If

        If (FehlerStation(Station).Counter_active) Then
            iTemp(13) = FehlerStation(Station).GR_Counter
            iTemp(14) = FehlerStation(Station).PV_counter
            iTemp(30) = FehlerStation(Station).Anzahl
            m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, iTemp)
        End If


    End Sub

#End Region

#Region "Konvertierung"

    ''' <summary>
    ''' Joins two words into one Int32 with w1 as the low half, stores it in s and also returns it;
    ''' words 4464 and 1 give 70000.
    ''' </summary>
    Private Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer
        Dim Bytes1() As Byte = BitConverter.GetBytes(w1)
        Dim Bytes2() As Byte = BitConverter.GetBytes(w2)
        Dim Bytes(3) As Byte
        Bytes1.CopyTo(Bytes, 0)
        Bytes2.CopyTo(Bytes, 2)
        s = BitConverter.ToInt32(Bytes, 0)
        Return s
    End Function

    ''' <summary>
    ''' Splits an Int32 into its low half w1 and high half w2, so 70000 gives 4464 and 1; on an
    ''' exception both words keep their previous values.
    ''' </summary>
    Private Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim Bytes(3) As Byte
            Bytes = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(Bytes, 0)
            w2 = BitConverter.ToInt16(Bytes, 2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Splits a Single into its two halves, low first: 1.0, whose bits are &amp;H3F800000, gives 0
    ''' and 16256.
    ''' </summary>
    Private Sub SingleToInt16(ByVal s As Single, ByRef w1 As Short, ByRef w2 As Short)
        Dim Bytes(3) As Byte
        Bytes = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(Bytes, 0)
        w2 = BitConverter.ToInt16(Bytes, 2)
    End Sub

    ''' <summary>
    ''' Builds a Short from the high byte Byte1 and the low byte Byte2, so B2I(1, 44) gives 300; the
    ''' array holds three bytes, of which the first two are read.
    ''' </summary>
    Private Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Dim Bytes(2) As Byte
        Bytes(0) = Byte2
        Bytes(1) = Byte1
        B2I = BitConverter.ToInt16(Bytes, 0)
    End Function

    ''' <summary>
    ''' Rebuilds a Single from four bytes given lowest first, the order I_2B produces them in for
    ''' words 30 and 31.
    ''' </summary>
    Private Function B_2F(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Single
        Dim Bytes(3) As Byte
        Bytes(0) = Byte1
        Bytes(1) = Byte2
        Bytes(2) = Byte3
        Bytes(3) = Byte4
        B_2F = BitConverter.ToSingle(Bytes, 0)
    End Function

    ''' <summary>
    ''' Splits a Short into its low byte bWert1 and high byte bWert2, so &amp;H4142 gives &amp;H42
    ''' and &amp;H41.
    ''' </summary>
    Private Sub I_2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Dim Bytes(2) As Byte
        Bytes = BitConverter.GetBytes(iWert)
        bWert1 = Bytes(0)
        bWert2 = Bytes(1)
    End Sub

    ''' <summary>
    ''' Turns each character into one byte through the code Asc returns for it; an empty string
    ''' gives an empty array, and any failure, such as a code above 255, makes the function return
    ''' Nothing.
    ''' </summary>
    Private Function String2Bytes(ByVal Instring As String) As Byte()
        Dim iLen As Integer
        Dim Buffer() As Byte
        Dim iAsc, iPos As Integer
        Try
            iLen = Instring.Length
            ReDim Buffer(iLen - 1)
            For iPos = 1 To iLen
                iAsc = Asc(Mid(Instring, iPos, 1))
                Buffer(iPos - 1) = CByte(iAsc)
            Next
            String2Bytes = Buffer
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the two lowest bytes of an Integer, low first, so 70000 gives &amp;H70 and
    ''' &amp;H11.
    ''' </summary>
    Private Sub L2B(ByRef iWert As Integer, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim Bytes(2) As Byte
            Bytes = BitConverter.GetBytes(iWert)
            bWert1 = Bytes(0)
            bWert2 = Bytes(1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same split as I_2B, low byte first, but an exception is shown in a message box.
    ''' </summary>
    Private Sub I2B(ByRef iWert As Short, ByRef bWert1 As Byte, ByRef bWert2 As Byte)
        Try
            Dim Bytes(2) As Byte
            Bytes = BitConverter.GetBytes(iWert)
            bWert1 = Bytes(0)
            bWert2 = Bytes(1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Sleep / Doevents"
    ''' <summary>
    ''' Blocks the calling thread for ms milliseconds.
    ''' </summary>
    Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Lets the Windows Forms message queue process pending messages.
    ''' </summary>
    Sub Doevents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

    ''' <summary>
    ''' Waits on the listener for the reply to the request SNMP_Get_CE has just sent, for about four
    ''' seconds at most, and stores the decoded value in SNMP_Back. It runs on its own background
    ''' thread and signals its end by closing the socket and clearing ThreadStateRunning.
    ''' </summary>
    Sub MyThreadRoutine()
        Dim zMinute As Integer
        Dim zAbbruch As Boolean
        Dim zZaehler As Integer
        Dim ZS As String = ""
        Dim RecvData() As Byte
        ' zMinute holds the second of the clock. The counter rises at each change of second and
        ' the loop stops at the fourth change, which comes after more than three and at most four
        ' seconds.
        zMinute = System.DateTime.Now.Second
        zAbbruch = False
        Try
            While Not zAbbruch
                If zMinute <> System.DateTime.Now.Second Then
                    zMinute = System.DateTime.Now.Second
                    zZaehler += 1
                    If zZaehler > 3 Then 'diese Schleife nicht länger als 3 Sekunden laufen lassen Mehr wird das Programm sowieso nicht warten
                        zAbbruch = True
                    End If
                End If
                ' Polling Available with 1 ms pauses keeps Receive from blocking past the
                ' deadline.
                If listener.Client.Available > 0 Then
                    RecvData = Me.listener.Receive(RemoteIpEndPoint)
                    ' Datagrams from any other address or port are read and dropped, and waiting
                    ' continues.
                    If IsExpectedSender(RemoteIpEndPoint) Then
                        ' Bytes become characters through the ANSI code page, the same one used to
                        ' encode the request, so DecodePacket sees exactly one character per byte.
                        ZS = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetString(RecvData, 0, RecvData.Length)
                        Dim RetFromDecode() As String = DecodePacket(ZS)
                        ' A decoded reply with the expected request ID ends the wait with its
                        ' value, and a reply with another ID keeps it going; a reply that fails to
                        ' decode ends the wait with SNMP_Back still empty.
                        If RetFromDecode(0) = 255 Then
                            If CDbl(RetFromDecode(1)) = ExpectedReqID Then
                                SNMP_Back = ConvertSnmpValue(RetFromDecode(3), RetFromDecode(4))
                                zAbbruch = True
                            End If
                        Else
                            zAbbruch = True
                        End If
                    End If
                Else
                    System.Threading.Thread.Sleep(1)
                End If
            End While
        Catch ex As Exception

        Finally
            ' Closing in Finally releases the socket on every exit, exceptions included, and
            ' clearing the flag lets SNMP_Get_CE return.
            Me.listener.Close()
            ThreadStateRunning = False
        End Try

    End Sub

    ''' <summary>
    ''' Accepts a sender only if its port equals the request's destination port and its address is
    ''' one of the addresses the destination resolved to; a Nothing sender is rejected.
    ''' </summary>
    Private Function IsExpectedSender(ByVal Sender As System.Net.IPEndPoint) As Boolean
        If Sender Is Nothing OrElse Sender.Port <> ExpectedPort Then Return False
        For Each addr As System.Net.IPAddress In ExpectedAddresses
            If addr.Equals(Sender.Address) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Draws a request ID from four bytes of the system's cryptographic random generator.
    ''' </summary>
    Private Function NewRequestID() As Double
        Dim rnd(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(rnd)
        End Using
        ' The top byte is limited to 1 to 127, which keeps the ID positive and at least
        ' &H01000000. EnBNum therefore always writes four bytes whose first byte is below &H80, so
        ' the agent reads a positive INTEGER; a random top byte &HFE becomes &H7F.
        rnd(3) = CByte((rnd(3) And &H7F) Or &H1)
        Return BitConverter.ToInt32(rnd, 0)
    End Function
    ''' <summary>
    ''' Performs one SNMP v1 GetRequest without the library: it builds the packet with GenPacket,
    ''' sends it from a new UDP socket on any local port and blocks until the receive thread ends.
    ''' It returns the converted value, or an empty string when no matching reply arrived in time.
    ''' </summary>
    Public Function SNMP_Get_CE(ByVal DestIP As String, ByVal DestPort As Integer, ByVal SnmpOID As String, Optional ByVal SnmpCommunity As String = "public") As String

        RemoteIpEndPoint = New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
        Me.listener = New System.Net.Sockets.UdpClient(RemoteIpEndPoint)
        Dim iGetRequest As String

        'genPacket Regel     -----------------------------------------------------------

        Dim iReqID As Double = NewRequestID()
        ' &HA0 is the GetRequest PDU tag. The expected ID, port and addresses must be set before
        ' sending so that the receive thread can match the reply.
        iGetRequest = GenPacket(SnmpCommunity, SnmpOID, iReqID, &HA0)
        ExpectedReqID = iReqID
        ExpectedPort = DestPort

        Dim DestAddr As System.Net.IPAddress = Nothing
        ' A host name is resolved so that replies from its addresses are accepted; if resolution
        ' fails the list stays empty and the request can only time out.
        If System.Net.IPAddress.TryParse(DestIP, DestAddr) Then
            ExpectedAddresses = New System.Net.IPAddress() {DestAddr}
        Else
            Try
                ExpectedAddresses = System.Net.Dns.GetHostAddresses(DestIP)
            Catch ex As Exception
                ExpectedAddresses = New System.Net.IPAddress() {}
            End Try
        End If

        '-------------------------------------------------------------------------------


        ' The code page of Chr and Asc, which build and read the packet: one byte a character.
        Dim SendBuf() As Byte = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(iGetRequest)

        ' The thread starts before the send so that no reply is missed, and SNMP_Back is cleared
        ' before the send so that only a reply to this request can fill it.
        ReceiveThread = New Threading.Thread(AddressOf MyThreadRoutine)
        ReceiveThread.IsBackground = True
        ThreadStateRunning = True
        ReceiveThread.Start()
        SNMP_Back = ""

        Try
            ' A failed send is swallowed; the receive thread then runs until its timeout and the
            ' result stays empty.
            Me.listener.Send(SendBuf, SendBuf.Length, DestIP, DestPort)

        Catch ex As Exception
            Dim zABFangen As String = ex.ToString
            zABFangen = zABFangen
        End Try

        ' Waits in 1 ms steps for the flag the thread clears, so the caller blocks for up to about
        ' four seconds.
        While ThreadStateRunning
            System.Threading.Thread.Sleep(1)
        End While

        Return SNMP_Back
    End Function
    ''' <summary>
    ''' Parses an SNMP v1 GetResponse with exactly one variable, held as one character per byte, and
    ''' returns seven strings: 0 is 255 on success or 0 on error, 1 the request ID, 2 the OID, 3 the
    ''' value type, 4 the raw value or the error text, 5 zero or an error position, 6 the untouched
    ''' input. Each step checks a tag, reads a BER length with DeCRCNum and DeCRCNumLEN and cuts the
    ''' consumed part off AData, which is ByRef, so the caller's string is shortened as well.
    ''' </summary>
    Public Function DecodePacket(ByRef AData As String) As String()

        Dim RData As String = AData
        Dim AData_LEN As Double = Len(AData)
        Dim ErrTxt As String
        Dim ErrCode As Double
        Dim RetTemp(6) As String

        Dim SnmpReqID As Double
        Dim SnmpResponseOID As String
        Dim SnmpResponseType As Byte
        Dim SnmpResponseValue As String
        Dim TempStr As String
        Dim TempNum As Double
        Dim TempNum2 As Double

        'Begin
        If Asc(AData) <> &H30 Then
            ErrCode = 1
            ErrTxt = "Start byte must be H30!"
            GoTo SendError
        End If


        ' Each Mid(AData, 2) drops one tag byte that has just been checked.
        AData = Mid(AData, 1 + 1)

        ' L1
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)

        ' The outer length must equal exactly what remains after the length field, so trailing
        ' bytes or a cut-off datagram fail here.
        AData = Mid(AData, 1 + TempNum2)
        If Len(AData) <> TempNum Then
            ErrCode = AData_LEN - Len(AData) + 1
            ErrTxt = "Packet length error! Code: L1"
            GoTo SendError
        End If

        '# Check Packet Version

        TempStr = "" + Chr(&H2) + Chr(&H1) + Chr(&H0)

        ' The version must be INTEGER 0, encoded as 02 01 00, which is SNMP v1.
        If (Mid(AData, 1, Len(TempStr)) <> TempStr) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Error in packet version!"
            GoTo SendError
        End If

        AData = Mid(AData, 1 + Len(TempStr))


        ' The community must be an OCTET STRING; its length is read and the whole string skipped
        ' without comparing it to the one sent.
        If (Asc(AData) <> &H4) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Error in packet community!"
            GoTo SendError
        End If

        AData = Mid(AData, 1 + 1)

        ' L2
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)

        AData = Mid(AData, 1 + TempNum2)
        ' After the community comes the PDU, which must carry the GetResponse tag &HA2 and a
        ' length matching the rest of the message.
        AData = Mid(AData, 1 + TempNum)

        '#######################################################################################################################

        If Asc(AData) <> &HA2 Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Error in packet: HA2 - Response not found!"
            GoTo SendError
        End If
        AData = Mid(AData, 1 + 1)


        ' # HA2 Response Packet Length
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)


        AData = Mid(AData, 1 + TempNum2)
        If Len(AData) <> TempNum Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Packet length error! PDU Code: L2"
            GoTo SendError
        End If

        TempStr = ""

        '# Get Request ID

        If (Asc(AData) <> &H2) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Packet ID Error!"
            GoTo SendError

        End If
        AData = Mid(AData, 1 + 1)

        ' # Packet Id Length
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)

        AData = Mid(AData, 1 + TempNum2)
        '                    # Final PacketId
        SnmpReqID = DeBNum(Left(AData, TempNum))
        AData = Mid(AData, 1 + TempNum)

        ' # Error Status
        TempStr = "" + Chr(&H2) + Chr(&H1) + Chr(&H0)
        ' The error status must be 02 01 00; otherwise its third byte names the SNMP error, so a
        ' value of 2 gives noSuchName (2).
        If (Mid(AData, 1, Len(TempStr)) <> TempStr) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "SNMP Error Code: " + SnmpErrStatusDesc(Asc(Mid(AData, 3, 1)))
            GoTo SendError
        End If

        AData = Mid(AData, 1 + Len(TempStr))

        '# # Error Index
        TempStr = "" + Chr(&H2) + Chr(&H1) + Chr(&H0)
        ' The error index must be 0 as well; otherwise its value appears in the error text.
        If (Mid(AData, 1, Len(TempStr)) <> TempStr) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "SNMP Error Index Code: " & Asc(Mid(AData, 3, 1))
            GoTo SendError
        End If

        AData = Mid(AData, 1 + Len(TempStr))

        ' The variable binding list starts with a SEQUENCE whose length must match the rest
        ' exactly.
        If (Asc(AData) <> &H30) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Start byte VarBindList must be H30! Code: V1"
            GoTo SendError
        End If
        AData = Mid(AData, 1 + 1)

        ' # VarBindList Length
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)
        AData = Mid(AData, 1 + TempNum2)

        If Len(AData) <> TempNum Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "VarBindList length error! Code: L3"
            GoTo SendError
        End If

        ' # Only reading one objectId (2nd level)

        If ((Asc(AData) <> &H30)) Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Start byte iVarBindList be H30! Code: V2"
            GoTo SendError
        End If

        AData = Mid(AData, 1 + 1)

        '# 2nd level VarBindList Length
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)
        AData = Mid(AData, 1 + TempNum2)

        ' The single binding's SEQUENCE must also span the whole rest, so a reply with more than
        ' one binding fails here.
        If Len(AData) <> TempNum Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "VarBindList length error! Code: L4"
            GoTo SendError
        End If

        ' # Beginning of vbList                            

        If Asc(AData) <> &H6 Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "OID error!"
            GoTo SendError
        End If

        AData = Mid(AData, 1 + 1)

        ' # ObjectId's OID Length bytes
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)
        AData = Mid(AData, 1 + TempNum2)

        ' DeOID expects the first subidentifier byte &H2B, meaning 1.3, and returns the dotted
        ' form with a leading dot, or an empty string otherwise.
        SnmpResponseOID = DeOID(Left(AData, TempNum))
        AData = Mid(AData, 1 + TempNum)

        ' # Process OID response value
        ' #  Get 'Object data type'
        SnmpResponseType = Asc(AData)
        ' The value's type tag, such as 2 INTEGER, 4 OCTET STRING or &H43 TimeTicks, is kept for
        ' ConvertSnmpValue.
        AData = Mid(AData, 1 + 1)

        ' #  Get 'Object length' 
        TempNum = DeCRCNum(AData)
        TempNum2 = DeCRCNumLEN(AData)

        AData = Mid(AData, 1 + TempNum2)

        If Len(AData) <> TempNum Then
            ErrCode = AData_LEN - Len(AData)
            ErrTxt = "Value length error!"
            GoTo SendError
        End If


        ' The value is the rest of the message, its raw bytes as characters.
        SnmpResponseValue = AData

        '' # Hier muss der Wert zurückgegeben werden
        '' #	Return value || errCode || ErrText || resID || ValueTypeID || ResponseOID || responseValue
        ''	255 => Ok
        ''	0 => Fehler
        RetTemp(0) = "255"
        RetTemp(1) = SnmpReqID
        RetTemp(2) = SnmpResponseOID
        RetTemp(3) = SnmpResponseType
        RetTemp(4) = SnmpResponseValue
        RetTemp(5) = 0
        RetTemp(6) = RData
        Return RetTemp

' Every failed check jumps here. ErrCode is mostly the number of characters consumed so far, an
' offset into the message.
SendError:

        RetTemp(0) = "0"
        RetTemp(1) = 0
        RetTemp(2) = "1.3"
        RetTemp(3) = 0
        RetTemp(4) = ErrTxt
        RetTemp(5) = ErrCode
        RetTemp(6) = RData
        Return RetTemp

    End Function

    ''' <summary>
    ''' Builds an SNMP message as a string of one-byte characters from the inside out: a binding of
    ''' the OID with a NULL value, two SEQUENCE wrappers, error index and error status 0, the
    ''' request ID, the PDU tag SnmpReqType with its length, the community, version 0 and the outer
    ''' SEQUENCE. EnCRCNum uses the long length form above 127, while the OID and community lengths
    ''' are written as one byte, so both stay below 128 bytes.
    ''' </summary>
    Public Function GenPacket(ByRef SnmpCommunity As String, ByRef SnmpOID As String, ByRef SnmpPacketID As Double, ByRef SnmpReqType As Double) As String

        Dim EnPacket As String
        Dim TempStr As String


        '# Begin Building Packet

        EnPacket = ""
        '# varBind
        EnPacket = "" + Chr(&H5) + Chr(&H0) + ""
        TempStr = EnOID(SnmpOID)
        EnPacket = "" + Chr(&H6) + Chr(Len(TempStr)) + TempStr + EnPacket


        '# Sequence Header
        Dim tmpLen As Double = Len(EnPacket)
        ' For OID 1.3.6.1.2.1.1.5.0 the binding becomes 30 0C 06 08 2B 06 01 02 01 01 05 00 05 00,
        ' and the list wrapper adds 30 0E in front.
        EnPacket = "" + Chr(&H30) + EnCRCNum(tmpLen) + EnPacket
        tmpLen = Len(EnPacket)
        EnPacket = "" + Chr(&H30) + EnCRCNum(tmpLen) + EnPacket

        ' # Error Stuff
        EnPacket = "" + Chr(&H2) + Chr(&H1) + Chr(&H0) + EnPacket
        EnPacket = "" + Chr(&H2) + Chr(&H1) + Chr(&H0) + EnPacket

        ' # Request ID
        TempStr = EnBNum(SnmpPacketID)
        tmpLen = (Len(TempStr))

        ' The request ID is an INTEGER tag 2 followed by its length and the four bytes from
        ' EnBNum.
        EnPacket = "" + Chr(&H2) + EnCRCNum(tmpLen) + TempStr + EnPacket

        '# SNMP Request
        tmpLen = Len(EnPacket)
        EnPacket = "" + Chr(SnmpReqType) + EnCRCNum(tmpLen) + EnPacket

        ' # Community
        TempStr = SnmpCommunity
        EnPacket = "" + Chr(&H4) + Chr(Len(TempStr)) + TempStr + EnPacket

        ' # Version
        EnPacket = "" + Chr(&H2) + Chr(&H1) + Chr(&H0) + EnPacket

        ' # Final Sequence
        tmpLen = Len(EnPacket)
        EnPacket = "" + Chr(&H30) + EnCRCNum(tmpLen) + EnPacket

        GenPacket = EnPacket

    End Function
    ''' <summary>
    ''' Encodes a dotted OID for the packet: a leading or trailing dot is dropped, the first two
    ''' arcs must be 1.3 and become the single byte &amp;H2B, and each later arc is appended by
    ''' EnOIDNum, so 1.3.6.1.2.1.1.5.0 gives 2B 06 01 02 01 01 05 00. Any OID not starting with 1.3.
    ''' gives an empty string, and because OIDIn is ByRef the caller's text is trimmed in place.
    ''' </summary>
    Public Function EnOID(ByRef OIDIn As String) As String

        OIDIn = Trim(OIDIn)

        If Left(OIDIn, 1) = "." Then
            OIDIn = Mid(OIDIn, 1 + 1)
        End If
        If Right(OIDIn, 1) = "." Then
            OIDIn = Left(OIDIn, Len(OIDIn) - 1)
        End If

        If OIDIn = "1.3" Then
            EnOID = "" + Chr(&H2B)
            Return EnOID
        End If

        If Left(OIDIn, 4) <> "1.3." Then
            EnOID = ""
            Return EnOID
        End If

        OIDIn = Mid(OIDIn, 1 + 4)


        'SubLevel
        EnOID = "" + Chr(&H2B)

        Dim OIDArr() As String
        OIDArr = Split(OIDIn, ".")
        Dim OIDArrUBound As Short = UBound(OIDArr)

        '    ' # Remove trailing zero
        If OIDArr(OIDArrUBound) = vbNullString Then OIDArrUBound = OIDArrUBound - 1

        '    ' # 2nd level OID
        Dim i As Short
        For i = 0 To OIDArrUBound
            EnOID = EnOID & EnOIDNum(Val(OIDArr(i)))
        Next


    End Function

    ''' <summary>
    ''' Reverses EnOID: the first byte must be &amp;H2B, read as .1.3, and each following
    ''' subidentifier of one or more bytes is appended in decimal, so 2B 06 01 82 2C gives
    ''' .1.3.6.1.300. The result always starts with a dot.
    ''' </summary>
    Public Function DeOID(ByRef OIDIn As String) As String

        If Left(OIDIn, 1) <> "+" Then
            DeOID = ""
            Return DeOID
        End If

        OIDIn = Mid(OIDIn, 1 + 1)
        DeOID = ".1.3" ' # Begin load of OID

        Dim CharPos As Short
        Dim valueLEN As Double
        Dim value As Double
        For CharPos = 1 To Len(OIDIn)

            valueLEN = DeOIDNumLEN(Mid(OIDIn, CharPos))
            value = DeOIDNum(Mid(OIDIn, CharPos, valueLEN))

            DeOID = DeOID & "." & value
            ' Skips the extra bytes of a subidentifier longer than one byte; the For step moves
            ' past the last one.
            If valueLEN > 1 Then CharPos = CharPos + valueLEN - 1
        Next

    End Function

    ''' <summary>
    ''' Encodes one OID arc in base 128, highest group first, with the high bit set on every byte
    ''' except the last. Values below 128 take one byte; larger ones are split into seven-bit groups
    ''' taken from the low end, each padded and flagged, and then reversed, so 300, binary
    ''' 100101100, gives &amp;H82 &amp;H2C.
    ''' </summary>
    Public Function EnOIDNum(ByRef NumTemp As Double) As String

        Dim NumRounded As Double
        Dim NumBin As String
        Dim EnTempPos As Short
        Dim BinPart As String
        Dim BinTemp As String

        NumRounded = Math.Round(NumTemp)

        If NumRounded < &H80 Then
            EnOIDNum = Chr(NumRounded)
            Return EnOIDNum
        End If

        NumBin = RevStr(_BIN(NumRounded))

        '# Build 7 bit numbers
        For EnTempPos = 1 To Len(NumBin) Step 7

            BinPart = Mid(NumBin, EnTempPos, 7)
            If EnTempPos = 1 Then  '# First Loop
                BinTemp = BinPart + "0"
            Else

                BinTemp = BinTemp + BinPart 'Push Bits
                ' A short last group is padded with zeros to seven bits before its continuation
                ' bit is added.
                If Len(BinPart) < 7 Then BinTemp = BinTemp & Space((7 - Len(BinPart)))
                BinTemp = Replace(BinTemp, " ", "0")
                BinTemp = BinTemp & "1"
            End If
        Next

        '# drop MSB padding (6 bit section is blank, and reverse string order
        '# also automatically handles dropping those last 0 values
        BinTemp = RevStr(BinTemp)

        EnTempPos = 1

        For EnTempPos = 1 To Len(BinTemp) Step 8
            Dim byteTemp As Double = BinaryToDouble(Mid(BinTemp, EnTempPos, 8))
            EnOIDNum = EnOIDNum & Chr(byteTemp)
        Next

    End Function

    ''' <summary>
    ''' Writes a number as bytes with the most significant first and no sign byte, so 300 gives
    ''' &amp;H01 &amp;H2C; Hex rounds a fractional value first.
    ''' </summary>
    Public Function EnBNum(ByRef NumTemp As Double) As String
        ' # Hex encoding method.

        Dim TempHex As String
        Dim vTemp As Short


        TempHex = Hex(NumTemp)

        If (Len(TempHex) Mod 2) = 1 Then TempHex = "0" + TempHex
        For vTemp = 1 To Len(TempHex) Step 2
            EnBNum = EnBNum + Chr(Val("&H" + Mid(TempHex, vTemp, 2)))
        Next

    End Function
    ''' <summary>
    ''' Reads bytes as one number with the most significant first, by way of their hex text; temp is
    ''' ByRef and ends up holding that hex text.
    ''' </summary>
    Public Function DeBNum(ByRef temp As String) As Double
        temp = StringToHex(temp)
        DeBNum = Val("&H" + temp)
    End Function


    ''' <summary>
    ''' Decodes one base-128 subidentifier: the low seven bits of each byte are joined until a byte
    ''' below 128 ends it, so &amp;H82 &amp;H2C gives 0000010 and 0101100, which is 300.
    ''' </summary>
    Public Function DeOIDNum(ByRef temp As String) As Double
        '	" # Extract OID value encoded in 7-bit and binary valued format

        Dim tempNumStr As String
        Dim TempStr As String
        Dim pos As Double

        For pos = 1 To Len(temp)
            TempStr = Right(_BIN(Asc(Mid(temp, pos, 1))), 7)

            If Not (Len(TempStr) >= 7) Then
                Dim v0 As Short
                For v0 = 1 To 7 - Len(TempStr)
                    TempStr = "0" + TempStr
                Next
            End If
            tempNumStr = tempNumStr + TempStr
            If (Asc(Mid(temp, pos, 1))) < 128 Then
                Exit For
            End If
        Next

        DeOIDNum = BinaryToDouble(tempNumStr)

    End Function
    ''' <summary>
    ''' Counts the bytes of the subidentifier at the start of temp, up to and including the first
    ''' byte below 128, so &amp;H82 &amp;H2C gives 2; when no byte ends it, pos leaves the loop one
    ''' past the length.
    ''' </summary>
    Public Function DeOIDNumLEN(ByRef temp As String) As Double

        Dim pos As Double

        '    ' # Find CRC length between current position and next 8bit byte
        For pos = 1 To Len(temp)
            If (Asc(Mid(temp, pos, 1))) < 128 Then ' # MSB is cleared so this isnt a CRC byte
                Exit For
            End If
        Next

        DeOIDNumLEN = pos

    End Function
    ''' <summary>
    ''' Decodes a BER length at the start of temp: a first byte below &amp;H80 is the length itself;
    ''' otherwise its low seven bits count the bytes that follow, which are read most significant
    ''' first, so 82 01 2C gives 300.
    ''' </summary>
    Public Function DeCRCNum(ByRef temp As String) As Double
        Dim tempLen As Short
        Dim tmpPos As Short
        Dim TempHex2 As String
        Dim TempHex As String
        Dim HexResult As String


        If (Asc(temp) < &H80) Then
            DeCRCNum = Asc(temp)

            Return DeCRCNum
        End If

        tempLen = Asc(temp) And &H7F

        TempHex = Mid(temp, 1 + 1, tempLen)
        For tmpPos = 1 To Len(TempHex)
            TempHex2 = Hex(Asc(Mid(TempHex, tmpPos, 1)))
            If (Len(TempHex2) = 1) Then TempHex2 = "0" + TempHex2
            HexResult = HexResult + TempHex2
        Next

        DeCRCNum = Val("&H" + HexResult)

    End Function
    ''' <summary>
    ''' Encodes a BER length: below 128 as one byte, otherwise as &amp;H80 plus the number of bytes
    ''' followed by those bytes, so 300 gives 82 01 2C.
    ''' </summary>
    Public Function EnCRCNum(ByRef NumTemp As Double) As String
        Dim tempPos As Short
        Dim TempHex As String

        If NumTemp < &H80 Then
            EnCRCNum = Chr(NumTemp)
            Return EnCRCNum
        End If

        TempHex = Hex(NumTemp)
        If (Len(TempHex) Mod 2) = 1 Then TempHex = "0" + TempHex
        EnCRCNum = Chr(128 + (Len(TempHex) / 2))
        For tempPos = 1 To Len(TempHex) Step 2
            EnCRCNum = EnCRCNum + Chr(Val("&H" + Mid(TempHex, tempPos, 2)))
        Next


    End Function
    ''' <summary>
    ''' Number of characters the length field takes: 1 in the short form, otherwise the byte count
    ''' plus one, so 82 01 2C gives 3.
    ''' </summary>
    Public Function DeCRCNumLEN(ByRef sTemp As String) As Double
        If Asc(sTemp) < &H80 Then
            DeCRCNumLEN = 1
        Else
            DeCRCNumLEN = (Asc(sTemp) And &H7F) + 1
        End If
    End Function
    ''' <summary>
    ''' Names the SNMPv1 error-status codes 0 to 5; any other code is shown as Other with its
    ''' number.
    ''' </summary>
    Public Function SnmpErrStatusDesc(ByRef TempNum As Byte) As String
        Select Case TempNum
            Case 0
                SnmpErrStatusDesc = "noError (0)"
            Case 1
                SnmpErrStatusDesc = "tooBig (1)"
            Case 2
                SnmpErrStatusDesc = "noSuchName (2)"
            Case 3
                SnmpErrStatusDesc = "badValue (3)"
            Case 4
                SnmpErrStatusDesc = "ReadOnly (4)"
            Case 5
                SnmpErrStatusDesc = "genErr (5)"
            Case Else
                SnmpErrStatusDesc = "Other (" + CStr(TempNum) + ")"
        End Select

    End Function
    ''' <summary>
    ''' Returns the text reversed, abc giving cba; EnOIDNum uses it to flip bit strings.
    ''' </summary>
    Public Function RevStr(ByRef InTmpStr As String) As String
        Dim TmpStrPos As Double
        Dim OutTmpStr As String

        For TmpStrPos = 1 To Len(InTmpStr)
            OutTmpStr = Mid(InTmpStr, TmpStrPos, 1) & OutTmpStr
        Next
        RevStr = OutTmpStr

    End Function

    ''' <summary>
    ''' Turns a raw value from DecodePacket into text by its type tag: INTEGER, Counter32, Gauge32
    ''' and unknown tags become decimal numbers, OCTET STRING becomes text or hex, NULL the word
    ''' Null, OBJECT IDENTIFIER the dotted form, IpAddress dotted decimal and TimeTicks a decimal
    ''' count.
    ''' </summary>
    Public Function ConvertSnmpValue(ByRef SnmpValueType As Byte, ByRef SnmpValueString As String) As String

        Select Case SnmpValueType
            Case &H2
                ConvertSnmpValue = ConvertNumber(SnmpValueString)
                ' An INTEGER is two's complement: a first byte of &H80 or more makes it negative, FB gives -5.
                If Asc(SnmpValueString) >= &H80 Then ConvertSnmpValue = CDbl(ConvertSnmpValue) - 2 ^ (8 * Len(SnmpValueString))
            Case &H4
                ConvertSnmpValue = ConvertOctetString(SnmpValueString)
            Case &H5
                ConvertSnmpValue = "Null"
            Case &H6
                ConvertSnmpValue = DeOID(SnmpValueString)
            Case &H40
                ConvertSnmpValue = ConvertIPAddress(SnmpValueString)
            Case &H41
                ' # counter32
                ConvertSnmpValue = ConvertNumber(SnmpValueString)
            Case &H42
                '# gauge32
                ConvertSnmpValue = ConvertNumber(SnmpValueString)
            Case &H43
                ' # timeTicks
                ConvertSnmpValue = ConvertTimeTicks(SnmpValueString) ' # Specially Formated String

            Case Else
                ConvertSnmpValue = ConvertNumber(SnmpValueString)
        End Select

    End Function

    ''' <summary>
    ''' Writes each byte in decimal followed by a dot and then removes the last dot, so four bytes
    ''' give four numbers separated by dots.
    ''' </summary>
    Public Function ConvertIPAddress(ByRef OctString As String) As String

        Dim X As Integer
        Dim StrHexTemp As String

        For X = 1 To Len(OctString)
            StrHexTemp = Hex(Asc(Mid(OctString, X, 1)))
            If Len(StrHexTemp) = 1 Then StrHexTemp = "0" + StrHexTemp
            ConvertIPAddress = ConvertIPAddress & Val("&H" + StrHexTemp) & "."
        Next

        ConvertIPAddress = Left(ConvertIPAddress, Len(ConvertIPAddress) - 1)

    End Function

    ''' <summary>
    ''' Joins the bytes as hex digits and reads the result with Val, so bytes 01 2C give 300.
    ''' </summary>
    Public Function ConvertTimeTicks(ByRef OctString As String) As String
        Dim X As Short
        Dim StrHexTemp As String
        '    ' # Convert TimeTicks ( milliseconds )
        Dim StrReturn As String
        StrReturn = "&H"
        For X = 1 To Len(OctString)
            StrHexTemp = Hex(Asc(Mid(OctString, X, 1)))
            If Len(StrHexTemp) = 1 Then StrHexTemp = "0" + StrHexTemp
            StrReturn = StrReturn + StrHexTemp
        Next

        Dim DOUBLEREturn As Double

        DOUBLEREturn = Val(StrReturn)

        StrReturn = DOUBLEREturn.ToString

        ConvertTimeTicks = StrReturn
    End Function
    ''' <summary>
    ''' Returns the text unchanged unless a character below 32 occurs; then every byte is shown as
    ''' two hex digits separated by spaces, so A followed by a zero byte gives 41 00.
    ''' </summary>
    Public Function ConvertOctetString(ByRef OctString As String) As String
        Dim IsText As Short
        Dim X As Object
        Dim StrHexTemp As String

        '# Convert OctetString (!ToStr)
        For X = 1 To Len(OctString)
            If Asc(Mid(OctString, X, 1)) < 32 Then
                IsText = 1
                Exit For
            End If
        Next
        If (IsText = 1) Then
            For X = 1 To Len(OctString)
                StrHexTemp = Hex(Asc(Mid(OctString, X, 1)))
                If Len(StrHexTemp) = 1 Then StrHexTemp = "0" + StrHexTemp

                ConvertOctetString = ConvertOctetString & StrHexTemp & " "

            Next

            ConvertOctetString = Left(ConvertOctetString, Len(ConvertOctetString) - 1)
        Else
            ConvertOctetString = OctString
        End If

    End Function

    ''' <summary>
    ''' Reads the bytes as one unsigned number with the most significant first through an &amp;H
    ''' text, so bytes 01 2C give 300.
    ''' </summary>
    Public Function ConvertNumber(ByRef OctString As String) As String

        Dim X As Short
        Dim StrHexTemp As String

        ConvertNumber = "&H"
        For X = 1 To Len(OctString)
            StrHexTemp = Hex(Asc(Mid(OctString, X, 1)))
            If Len(StrHexTemp) = 1 Then StrHexTemp = "0" + StrHexTemp

            ConvertNumber = ConvertNumber + StrHexTemp
        Next

        ConvertNumber = CDbl(ConvertNumber).ToString

    End Function


    ''' <summary>
    ''' Adds a power of two for each 1, counting from the right end, so 101 gives 5 and an empty
    ''' string gives 0.
    ''' </summary>
    Public Function BinaryToDouble(ByVal strData As String) As Double
        Dim Counter As Integer
        While Not (Len(strData)) = 0
            BinaryToDouble = BinaryToDouble + IIf((Right$(strData, 1)) = "1", 2 ^ Counter, 0)
            strData = Left$(strData, Len(strData) - 1)
            Counter = Counter + 1
        End While

    End Function

    ''' <summary>
    ''' The loop bound is inclusive, so it reads lngDataLength + 1 bytes starting at the lower
    ''' bound.
    ''' </summary>
    Public Function ByteToString(ByRef bytData() As Byte, ByVal lngDataLength As Integer) As String
        Dim lngLoop As Integer
        For lngLoop = (LBound(bytData)) To ((LBound(bytData)) + lngDataLength)
            ByteToString = (ByteToString) + Chr(bytData(lngLoop))
        Next

    End Function
    ''' <summary>
    ''' Upper-cases the first character and lower-cases the rest, so hELLO gives Hello.
    ''' </summary>
    Public Function Capitalise(ByVal strData As String) As String
        Capitalise = (UCase(Left$(strData, 1))) + LCase((Right$(strData, (Len(strData)) - 1)))
    End Function

    ''' <summary>
    ''' Builds the binary digits of a positive number, so 6 gives 110; for 0 and below the loop does
    ''' not run.
    ''' </summary>
    Public Function DoubleToBinary(ByVal dblData As Double) As String
        Dim Counter As Integer
        While 2 ^ Counter <= dblData
            DoubleToBinary = (IIf((2 ^ Counter And dblData) > 0, "1", "0") + DoubleToBinary)
            Counter = Counter + 1
        End While

    End Function
    ''' <summary>
    ''' Turns each pair of hex digits into one character, so 4142 gives AB; an odd last digit is
    ''' left out.
    ''' </summary>
    Public Function HexToString(ByVal strData As String) As String
        While (Len(strData)) >= 2
            HexToString = HexToString + Chr("&H" + Left(strData, 2))
            strData = Right$(strData, ((Len(strData)) - 2))
        End While

    End Function
    ''' <summary>
    ''' Returns varDefault when TypeName reports Null for varData, otherwise varData itself.
    ''' </summary>
    Public Function NoNulls(ByVal varData As Object, Optional ByVal varDefault As Object = "") As Object
        NoNulls = IIf((TypeName(varData)) <> "Null", varData, varDefault)
    End Function

    ''' <summary>
    ''' Each character becomes two hex digits of its code, so AB gives 4142.
    ''' </summary>
    Public Function StringToHex(ByVal strData As String) As String
        While Not (Len(strData)) = 0
            StringToHex = ((StringToHex) + Right(New String("0", 2) + (Hex((Asc(Left(strData, 1))))), 2))
            strData = (Right$(strData, (Len(strData)) - 1))
        End While

    End Function

    ''' <summary>
    ''' Binary digits of x without leading zeros, so 6 gives 110 and 0 gives 0.
    ''' </summary>
    Public Function _BIN(ByVal x As Integer) As String
        Dim bin As String = ""

        While True
            If Not x Mod 2 = 0 Then
                bin = "1" & bin
            Else
                bin = "0" & bin
            End If
            x = x \ 2
            If x < 1 Then Exit While
        End While

        Return bin
    End Function


#Region "StorStrukturen"

    ''' <summary>
    ''' Header fields of one job, filled by DRANETRA_Auftrag from the incoming word array.
    ''' </summary>
    Structure Auftrag_Structure
        Public GR As Short
        Public PV As Short
        Public Offset As Short
        Public Anzahl As Short
        ''' <summary>
        ''' 0 and 3 Int16, 1 Bool, 2 Byte, 4 Int32, 5 Single, 6 characters, 7 UInt16, as
        ''' DRANETRA_Auftrag converts them.
        ''' </summary>
        Public VarTyp As Short
        Public AuffrischModus As Short
        Public Datenbereich As Short
        Public Station As Short
        Public VarZeit As Short
        Public ServerName As String
        Public TopicName As String
        Public GlobalName As String
        Public Auftragstyp As Short
    End Structure


    ''' <summary>
    ''' Error bookkeeping of one station: Status and Anzahl are the values of the two
    ''' pseudo-variables, the f fields record the first SNMP job seen, and the GR, PV and active
    ''' fields tell SendErrorChanges where to report.
    ''' </summary>
    Structure FehlerStationType
        ''' <summary>
        ''' Bit value 8 makes DRANETRA_Auftrag skip the station once error status handling is
        ''' active; bit &amp;H10 in a written value is a reset request instead of being stored.
        ''' </summary>
        Public Status As Integer
        Public Anzahl As Integer
        Public fGR As Integer
        Public fPV As Integer
        Public fAnz As Integer
        Public GR_Status As Integer
        Public PV_Status As Integer
        Public Status_active As Boolean
        Public GR_Counter As Integer
        Public PV_counter As Integer
        Public Counter_active As Boolean
        Public Timestamp_LetzterAuftrag As System.DateTime
    End Structure

    ''' <summary>
    ''' SNMP settings of one station from the ini file. Version 3 uses Username and the Auth and
    ''' Priv fields, any other version uses Community, or public when it is empty.
    ''' </summary>
    Structure GETSET_Security_struct
        Public NR As Integer
        Public Name As String
        Public Username As String
        Public AuthMethode As String
        Public AuthPW As String
        Public PrivMethode As String
        Public PrivPW As String
        Public Adresse As String
        ''' <summary>
        ''' Filled from field eight of the ini line, or set to 1 or 3 by Load_Ini from the user
        ''' name.
        ''' </summary>
        Public Version As Integer
        Public Description As String
        Public Community As String

    End Structure

    ''' <summary>
    ''' Link entry of one station.
    ''' </summary>
    Structure VerbindungType
        Public StationName As String
        Public UNIT_ID As Integer
        Public Status As Integer
        Public PW As String
        ''' <summary>
        ''' When above 0, the status reset of dranetra_error_status checks and clears SK_Status of
        ''' this station instead of the job's own.
        ''' </summary>
        Public VerweisAufStation As Integer
        Public NoPing As Boolean
        Public Latenz As Integer
    End Structure


#End Region

End Class
