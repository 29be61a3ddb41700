' Runs one driver channel. Main reads the project path and channel number from the command line,
' loads the process-variable table from VDF.bin and the global-name list from VDF_Globalnamen.txt,
' and then starts a thread on Bearbeiten. LoadVDF fills the two-dimensional VDF array of PV_Struct
' entries by group and point index. It also registers the entries coupled to this channel in
' Globalname_Dict, Zone_Dict and Device_Dict, which are module-level state shared with the rest of
' the driver. StartSM opens five named shared-memory maps whose names end in the channel number,
' and StopSM zeroes the status map before closing whichever maps were opened. Small helpers
' convert bytes, singles and strings.
Imports System.Text
Imports System.Threading
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports Newtonsoft.Json
Imports System.Globalization
Imports System.Security.Authentication

Partial Module Mod_DRANETRA

    ''' <summary>
    ''' Upper bounds for the group and point indices of VDF. VB array bounds are inclusive, so
    ''' VDF(MaxGR, MaxPV) holds indices 0 to 256 in each dimension, while LoadVDF fills points 0 to
    ''' MaxPV - 1.
    ''' </summary>
    Public Const MaxGR As Integer = 256
    Public Const MaxPV As Integer = 256
    Private strDriverName As String = "LITECOM REST/MQTT"

    Public glb_Info As String = ""
    Public StringInfo As String = "INIT"
    Public ShowDebugWindow As Boolean = False
    Private DriverInit As Boolean = False
    Private Debugmeldungen As New Queue(Of String)

    Public strProjektPfad As String = ""
    Public strProjektName As String = ""
    Public strProjektDotNetPfad As String = ""
    Public strKanalNR As String = ""
    ''' <summary>
    ''' One more than the number passed after /NR=. It is appended to the shared-memory names and
    ''' matched against each entry's Kopplung byte.
    ''' </summary>
    Public IntKanalNR As Integer = 0

    Public OfflineMode As Boolean
    Public MaxKanäle As Integer = 255
    Public GlobalName_hashtable As New Hashtable
    Public Aufträge_CallBack As New ArrayList

    Public DebugMode As Integer = 0
    Public glbFehlercode As Integer = 0
    Public Debug_infos As String = ""
    Public resString As String = ""
    Public DRANETRA_DEBUG As String = ""

    Private Dim AnzahlTexte As Integer
    Private MemoryMap_DRANETRA_Job_Read As MemoryMap
    Private MemoryMap_DRANETRA_Job_Write As MemoryMap
    Private MemoryMap_DRANETRA_CB As MemoryMap
    Private MemoryMap_DRANETRA_Status As MemoryMap
    Private MemoryMap_DRANETRA_Init As MemoryMap

    Private bMemoryMap_DRANETRA_Job_Read As Boolean
    Private bMemoryMap_DRANETRA_Job_Write As Boolean
    Private bMemoryMap_DRANETRA_CB As Boolean
    Private bMemoryMap_DRANETRA_Status As Boolean
    Private bMemoryMap_DRANETRA_Init As Boolean

    Public VKKInit(19) As Short

    Private BearbeitungsThread As Threading.Thread
    Public LZ_DRANETRA As Integer
    Public LZ_CALROZO As Integer
    Public LZ_MQTT As Integer
    Public LZ_HTTP As Integer
    Private eventCounter As Short = 0
    Public BeendenFlag As Boolean = False

    Private IP As String = ""
    ''' <summary>
    ''' The defaults are the well-known ports for HTTPS and for MQTT over TLS.
    ''' </summary>
    Private PortREST As Integer = 443
    Private PortMQTT As Integer = 8883
    Private User As String = ""
    Private Token As String = ""
    Private HTTPThreadActive As Boolean = False
    Private beendenFlagHTTP As Boolean = False
    Private HTTP_Activ As Boolean = False
    Private MQTTThreadActive As Boolean = False
    Private beendenFlagMQTT As Boolean = False
    Private MQTT_Activ As Boolean = False

    Public HTTPQ_Count As Integer = 0
    Public MQTTQ_Count As Integer = 0
    Public m_Masterauftragszähler As Integer

    Private AuftragsQ As New LinkedList(Of Auftrag)
    Private AuftragsQLock As New Object
    Private T1_CALROZO As Integer
    Private T2_CALROZO As Integer
    Private sTopicName As String
    Private waitTime As Integer = 500
    Private HTTPThread As Threading.Thread
    Private MQTTThread As Threading.Thread

    ''' <summary>
    ''' Filled by LoadVDF from VDF.bin. The first index is the group (t) and the second is the point
    ''' (p2).
    ''' </summary>
    Public VDF(MaxGR, MaxPV) As PV_Struct
    ''' <summary>
    ''' Keys are the global name without its leading slash, plus a suffix chosen by DatenBereich,
    ''' e.g. lights/l1/intensity. Values are the matching VDF entry.
    ''' </summary>
    Public Globalname_Dict As Dictionary(Of String, PV_Struct) = New Dictionary(Of String, PV_Struct)
    ''' <summary>
    ''' Keyed by the zone id cut out of a name after zones/. A later entry with the same id replaces
    ''' the earlier one.
    ''' </summary>
    Public Zone_Dict As Dictionary(Of String, PV_Struct) = New Dictionary(Of String, PV_Struct)
    ''' <summary>
    ''' Keyed by the device id cut out of a name after /devices/. As with zones, the last matching
    ''' line wins.
    ''' </summary>
    Public Device_Dict As Dictionary(Of String, PV_Struct) = New Dictionary(Of String, PV_Struct)
    Private gsGlobalName As String
    Private gAuftrag As Auftrag_Structure

    ''' <summary>
    ''' Queues a debug text. Once 1024 messages are waiting, further ones are dropped rather than
    ''' letting the queue grow without limit.
    ''' </summary>
    Public Sub DebugMeldung(ByVal Instring As String)
        If Debugmeldungen.Count < 1024 Then
            Debugmeldungen.Enqueue(Instring)
        End If
    End Sub

    ''' <summary>
    ''' Opens the five shared-memory maps for this channel. Each name ends in IntKanalNR, so with
    ''' /NR=3 the read-job map is DRANETRA_JOB_R_4. The result of each OpenMemory call is kept in
    ''' the matching flag, which StopSM checks so it only closes maps that opened. Call this after
    ''' Main has set IntKanalNR, otherwise every name ends in 0.
    ''' </summary>
    Public Sub StartSM()
        'Init Shared Memory

        'JOB READ
        MemoryMap_DRANETRA_Job_Read.strName = "DRANETRA_JOB_R_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Read.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Read = OpenMemory(MemoryMap_DRANETRA_Job_Read)

        MemoryMap_DRANETRA_Job_Write.strName = "DRANETRA_JOB_W_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Job_Write.MemoryLength = 4096
        bMemoryMap_DRANETRA_Job_Write = OpenMemory(MemoryMap_DRANETRA_Job_Write)

        'CB pro Driver Instanz
        MemoryMap_DRANETRA_CB.strName = "DRANETRA_CB_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_CB.MemoryLength = 8192
        bMemoryMap_DRANETRA_CB = OpenMemory(MemoryMap_DRANETRA_CB)

        'Kopplungsstatus
        MemoryMap_DRANETRA_Status.strName = "DRANETRA_STATUS_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Status.MemoryLength = 2048
        bMemoryMap_DRANETRA_Status = OpenMemory(MemoryMap_DRANETRA_Status)

        MemoryMap_DRANETRA_Init.strName = "DRANETRA_INIT_" & IntKanalNR.ToString
        MemoryMap_DRANETRA_Init.MemoryLength = 1024
        bMemoryMap_DRANETRA_Init = OpenMemory(MemoryMap_DRANETRA_Init)

        Dim iBuffer((MemoryMap_DRANETRA_Init.MemoryLength \ 2) - 1) As Short

    End Sub

    ''' <summary>
    ''' Releases the maps opened by StartSM, each guarded by its flag. Flags are reset to False, so
    ''' a second call, or a call after a failed open, closes nothing again.
    ''' </summary>
    Public Sub StopSM()
        'Status Kanal
        If bMemoryMap_DRANETRA_Status Then
            'Status auf NULL
            Static iBuffer(10) As Short
            iBuffer(0) = 0
            iBuffer(1) = 0
            iBuffer(2) = 0
            iBuffer(3) = 0
            iBuffer(4) = 0 'ChargeBackLetzte
            CopyToMemory(MemoryMap_DRANETRA_Status, iBuffer, 0, iBuffer.Length)

            CloseMemory(MemoryMap_DRANETRA_Status)
            bMemoryMap_DRANETRA_Status = False
        End If

        If bMemoryMap_DRANETRA_Job_Read Then
            CloseMemory(MemoryMap_DRANETRA_Job_Read)
            bMemoryMap_DRANETRA_Job_Read = False
        End If

        If bMemoryMap_DRANETRA_Job_Write Then
            CloseMemory(MemoryMap_DRANETRA_Job_Write)
            bMemoryMap_DRANETRA_Job_Write = False
        End If

        If bMemoryMap_DRANETRA_CB Then
            CloseMemory(MemoryMap_DRANETRA_CB)
            bMemoryMap_DRANETRA_CB = False
        End If

        If bMemoryMap_DRANETRA_Init Then
            CloseMemory(MemoryMap_DRANETRA_Init)
            bMemoryMap_DRANETRA_Init = False
        End If

    End Sub

    ''' <summary>
    ''' Strips the program path from the raw command line and splits the rest at /NR=. Example:
    ''' "C:\P\D.exe" C:\Proj /NR=3 leaves " C:\Proj /NR=3" after the .exe cut. The path then becomes
    ''' C:\Proj and the channel 3, so IntKanalNR is 4.
    ''' </summary>
    Public Sub Main()
        Dim Co As String = System.Environment.CommandLine
        Dim I As Integer = 0

        ' Under the debugger host the command line starts with the .vshost.exe path. I + 11 spans
        ' those 11 characters plus one more, such as a closing quote.
        I = InStr(1, Co.ToLower, ".vshost.exe")
        If I > 0 Then
            Dim L As String = Left(Co, I + 11)
            Co = Right(Co, Co.Length - L.Length)
        End If

        ' Left(Co, I + 4) takes .exe and the next character, which is the closing quote or a
        ' space. A leftover leading space is removed by Trim below.
        I = InStr(1, Co.ToLower, ".exe")
        If I > 0 Then
            Dim L As String = Left(Co, I + 4)
            Co = Right(Co, Co.Length - L.Length)
        End If

        ' Without /NR= the project path stays empty, IntKanalNR stays 0, and the files below are
        ' looked up relative to the current directory. A non-numeric value after /NR= makes CInt
        ' throw, and Main does not catch it.
        If InStr(1, Co, "/NR=") > 0 Then 'ProjektName angegeben
            strProjektPfad = Left(Co, InStr(1, Co, "/NR=") - 1).Trim
            strKanalNR = Right(Co, Co.Length - InStr(1, Co, "/NR=") - 3)
            IntKanalNR = CInt(strKanalNR) + 1
        End If

        strProjektDotNetPfad = strProjektPfad

        Dim FilenameB As String = IO.Path.Combine(strProjektDotNetPfad, "VDF.bin")
        Dim Filename_GN As String = IO.Path.Combine(strProjektDotNetPfad, "VDF_Globalnamen.txt")
        LoadVDF(FilenameB, Filename_GN)

        ' The tables are loaded before the thread starts, so Bearbeiten begins with VDF and the
        ' dictionaries already filled.
        BearbeitungsThread = New Threading.Thread(AddressOf Bearbeiten)
        BearbeitungsThread.Start()

    End Sub

    ''' <summary>
    ''' Reads the whole file, splits it into sections at each [ and each section into CRLF lines.
    ''' The first line of a section, with ] removed and lower-cased, is the header matched in the
    ''' Select Case. Returns True when the file exists and reads without error, and False when it is
    ''' missing or any exception occurs.
    ''' </summary>
    Public Function LoadINI(Filename As String) As Boolean
        Try
            Dim strFileContent As String = ""

            If IO.File.Exists(Filename) Then
                Using sr As New StreamReader(Filename)
                    strFileContent = sr.ReadToEnd
                End Using

                If strFileContent.Length > 0 Then
                    ' Splitting at [ drops the bracket, so each part starts with its header line
                    ' still ending in ].
                    Dim parts() As String = strFileContent.Split(New String() {"["}, StringSplitOptions.RemoveEmptyEntries)
                    For t As Integer = 0 To parts.Length - 1
                        ' Only CRLF separates lines here, so a file with bare LF endings gives a
                        ' single line per section.
                        Dim lines() As String = parts(t).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                        If lines.Length > 0 Then
                            Dim Header As String = lines(0).Replace("]", "").ToLower
                            Select Case Header
                                Case ""

                            End Select
                        End If
                    Next
                End If
            Else
                Return False
            End If

            Return True
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Builds VDF from the binary file and then, if present, reads the global names. Returns True
    ''' once the binary file was read, even if the names file is missing. Returns False on an
    ''' exception, with the message prepended to resString as EX98. Because the function then ends
    ''' without a Return, it also returns False when VDF.bin does not exist.
    ''' </summary>
    Public Function LoadVDF(FilenameB As String, Filename_GN As String) As Boolean
        Try
            Dim Size As Integer
            Dim iGR As Short = 8
            Dim t As Short
            Dim p2 As Short
            If IO.File.Exists(FilenameB) Then
                writeDebug("Read VDF: " & FilenameB)
                Dim fs As New FileStream(FilenameB, FileMode.Open, FileAccess.Read)
                Dim ByteArray(2) As Byte

                Size = fs.Length
                ' Each group takes 256 * 15 = 3840 bytes, so a 7680-byte file gives iGR = 2. The
                ' division yields a Double, which is rounded when stored in the Short.
                iGR = Size / (256 * 15) '4K = sectoren*3840 / anzahl module
                ' Declared with upper bound Size, so the array has one spare trailing byte beyond
                ' what Read fills.
                Dim tempByte(Size) As Byte
                fs.Read(tempByte, 0, Size)
                fs.Close()

                For t = 0 To iGR - 1

                    ' 3840 Konstante Versatz Systemblock
                    ' Ablageorganisation innerhalb der Sektors
                    Dim Versatz As Integer = t * 6912 + 3840 'der gesamt Versatz für alle PV
                    ' Group t's block starts at byte t * 3840, e.g. group 1 at 3840. This value
                    ' replaces the one computed on the line above.
                    Versatz = t * 3840 'der gesamt Versatz für alle PV
                    ' Within a block each field is a table of 256 one-byte or two-byte entries.
                    ' Type is at 0, Kopplung at 256, station at 512, Offset pairs at 1024, Anzahl
                    ' at 1536, Modus at 1792, Intervall at 2048, Vorgabe pairs at 2304 and array
                    ' lengths at 3328. For group 1, point 3, the type byte is at 3843 and Kopplung
                    ' at 4099.
                    For p2 = 0 To MaxPV - 1
                        Try
                            VDF(t, p2) = New PV_Struct
                            Dim PV As PV_Struct = VDF(t, p2)

                            PV.PV = p2 '1 Byte p2
                            PV.GR = t '1 Byte t
                            PV.VariablenTyp = tempByte(p2 + Versatz) '1 Byte
                            PV.Kopplung = tempByte(p2 + 256 + Versatz) '1 Byte
                            PV.StationsNR = tempByte(p2 + 512 + Versatz) '1 Byte
                            ' DatenBereich takes its low byte from the one-byte table at 768 and
                            ' its high byte from the odd byte of the pair at 2816 + p2 * 2. For p2
                            ' = 3 in group 0 these are bytes 771 and 2823.
                            PV.DatenBereich = B2I(tempByte(p2 + 768 + Versatz), tempByte(p2 * 2 + 2816 + Versatz + 1)) '2 Byte
                            PV.Offset = B2I(tempByte(p2 * 2 + 1024 + Versatz), tempByte(p2 * 2 + 1024 + Versatz + 1)) '2 Byte
                            ' Type 8 entries are arrays whose stored two-byte count is one less
                            ' than the length. So bytes 4 and 0 give Anzahl 5 and Wert indices 0
                            ' to 4. Other types keep a single Wert element and take Anzahl from
                            ' the one-byte table at 1536.
                            If PV.VariablenTyp = 8 Then
                                PV.Anzahl = B2I(tempByte(p2 * 2 + 3328 + Versatz), tempByte(p2 * 2 + 1 + 3328 + Versatz)) + 1
                                ReDim PV.Wert(PV.Anzahl - 1)
                            Else
                                PV.Anzahl = tempByte(p2 + 1024 + 512 + Versatz) '1 Byte
                                ReDim PV.Wert(0)
                            End If
                            PV.Vorgabe = B2I(tempByte(p2 * 2 + 2304 + Versatz), tempByte(p2 * 2 + 1 + 2304 + Versatz)) '2 Byte
                            PV.Modus = tempByte(p2 + 1792 + Versatz) '1 Byte
                            PV.Intervall = tempByte(p2 + 2048 + Versatz) '1 Byte
                            PV = Nothing

                        Catch ex As Exception
                            ' A failure for one point, such as an index past the end of a short
                            ' file, is logged with EX99.1 and the loop moves on to the next point.
                            resString = "EX99.1: " & ex.ToString & vbCrLf & resString
                        End Try

                    Next
                Next

                ' Names are read only when VDF.bin existed, since each name line refers to an
                ' entry created above.
                If IO.File.Exists(Filename_GN) Then
                    writeDebug("Read Globalname: " & Filename_GN)

                    'Globalnamen für die PV einlesen
                    'Version ist nur aus Kompatibilität
                    Dim sr As StreamReader
                    ' IsUniCode chooses between UTF-16 little-endian and the system default code
                    ' page.
                    If IsUniCode(Filename_GN) Then
                        sr = New StreamReader(Filename_GN, System.Text.Encoding.Unicode)
                    Else
                        sr = New StreamReader(Filename_GN, System.Text.Encoding.Default)
                    End If
                    Dim line As String = " "

                    Try
                    ' Each line has the form group:point:type:text, and only lines with type -1
                    ' and a group below 255 are used. Example: 2:4:-1:/lights/l1 gives t = 2, p2 =
                    ' 4 and the name /lights/l1.
                    Do While sr.EndOfStream = False
                        line = sr.ReadLine()
                        Dim pos1 As Integer
                        Dim MT As Int16
                        If Trim(line) <> "" Then 'Eine Zeile einlesen
                            pos1 = InStr(1, line, ":") 'schauen, ob ein Doppelpunkt in der ersten Spalte steht
                            If pos1 > 0 Then 'wenn ja
                                ' A non-numeric field makes Convert.ToInt16 throw. This Try has
                                ' only Finally, so the exception ends the loop and reaches the
                                ' outer handler: LoadVDF returns False and later lines are not
                                ' read.
                                t = Convert.ToInt16(Left(line, pos1 - 1))
                                line = Right(line, line.Length - pos1)
                                pos1 = InStr(1, line, ":") 'schauen, ob ein Doppelpunkt in der zweiten Spalte steht
                                If pos1 > 0 Then 'wenn ja
                                    p2 = Convert.ToInt16(Left(line, pos1 - 1))
                                    line = Right(line, line.Length - pos1)
                                    pos1 = InStr(1, line, ":") 'schauen, ob ein Doppelpunkt in der dritten Spalte steht
                                    If pos1 > 0 Then 'wenn ja
                                        MT = Convert.ToInt16(Left(line, pos1 - 1))
                                        line = Right(line, line.Length - pos1)
                                        If MT = -1 Then
                                            If t < 255 Then
                                                ' Everything up to and including the first # is
                                                ' dropped, so Raum#/lights/l1 becomes /lights/l1.
                                                pos1 = InStr(1, line, "#") 'schauen, ob eine Raute im Text steht
                                                If pos1 > 0 Then 'wenn ja
                                                    line = Right(line, line.Length - pos1)
                                                End If

                                                ' The name is stored on every matching entry, even
                                                ' one coupled to another channel. Only the
                                                ' registration below is limited to this channel.
                                                VDF(t, p2).GlobalName = line

                                                If line.Length > 0 Then
                                                    ' Kopplung is compared with IntKanalNR, which is the
                                                    ' channel number plus one. With /NR=3, only entries
                                                    ' whose coupling byte is 4 are registered.
                                                    If VDF(t, p2).Kopplung = IntKanalNR Then
                                                        Select Case (line.ToLower) 'Service Punkte
                                                            Case "debugwindow", "debug_window"
                                                                ' The debugwindow service point is not registered as
                                                                ' a data point. It only turns the debug window on
                                                                ' when its Vorgabe is positive.
                                                                If VDF(t, p2).Vorgabe > 0 Then
                                                                    ShowDebugWindow = True
                                                                End If
                                                            Case Else
                                                                'Anlegen der Daten Punkte
                                                                'Check welche Typ

                                                                If VDF(t, p2).Modus = 7 Or VDF(t, p2).Modus = 8 Or VDF(t, p2).Modus = 1 Or VDF(t, p2).Modus = 0 Or VDF(t, p2).Modus = 2 Then 'Sender
                                                                    ' This check uses the name before the leading slash
                                                                    ' is removed and before any suffix is added. The
                                                                    ' per-case checks below guard the keys actually
                                                                    ' stored.
                                                                    If Not (Globalname_Dict.ContainsKey(line)) Then

                                                                        'Entfernen des führenden / bei Globalname falls vorhanden
                                                                        Try
                                                                            If line.IndexOf("/") = 0 Then
                                                                                line = line.Substring(1)
                                                                            End If

                                                                            ' DatenBereich selects the suffix added to the key.
                                                                            ' With DatenBereich 1, /lights/l1 becomes
                                                                            ' lights/l1/intensity. With 0 it becomes two keys,
                                                                            ' lights/l1/activeScene and lights/l1/outOfTune,
                                                                            ' both pointing at the same entry.
                                                                            Select Case VDF(t, p2).DatenBereich
                                                                                Case 0 'Light Function
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/activeScene") Then
                                                                                        Globalname_Dict.Add(line & "/activeScene", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/activeScene")
                                                                                    End If
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/outOfTune") Then
                                                                                        Globalname_Dict.Add(line & "/outOfTune", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/outOfTune")
                                                                                    End If
                                                                                Case 1 'Intensity
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/intensity") Then
                                                                                        Globalname_Dict.Add(line & "/intensity", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/intensity")
                                                                                    End If
                                                                                Case 3 'Temperature
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/temperature") Then
                                                                                        Globalname_Dict.Add(line & "/temperature", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/temperature")
                                                                                    End If
                                                                                Case 5 'colour
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/colour") Then
                                                                                        Globalname_Dict.Add(line & "/colour", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/colour")
                                                                                    End If
                                                                                Case 6 'position
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/position") Then
                                                                                        Globalname_Dict.Add(line & "/position", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/position")
                                                                                    End If
                                                                                Case 10
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/outputState") Then
                                                                                        Globalname_Dict.Add(line & "/outputState", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/outputState")
                                                                                    End If
                                                                                Case 11 'Scene
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/active") Then
                                                                                        Globalname_Dict.Add(line & "/active", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/active")
                                                                                    End If
                                                                                ' The zone id is the text after zones/ up to the
                                                                                ' next slash. For building/zones/Z42/state, IndexOf
                                                                                ' gives 9, Substring(15) is Z42/state, and the
                                                                                ' result is Z42. A name without zones/ leaves
                                                                                ' Zone_Dict unchanged.
                                                                                Case 12 'Gruppe / Zone holen
                                                                                    Dim zoneid As String = ""
                                                                                    Try
                                                                                        Dim ZoneSuchFilter As String = "zones/"
                                                                                        Dim farbtemp As Integer = line.IndexOf(ZoneSuchFilter)
                                                                                        If farbtemp < 0 Then Exit Select
                                                                                        zoneid = line.Substring(farbtemp + 6)
                                                                                        Dim zonetrenner As Integer = zoneid.IndexOf("/")
                                                                                        If zonetrenner > 0 Then
                                                                                            zoneid = zoneid.Remove(zonetrenner)
                                                                                        End If
                                                                                        ' Overwriting an existing key means the last
                                                                                        ' matching line in the file wins.
                                                                                        If Zone_Dict.ContainsKey(zoneid) Then
                                                                                            Zone_Dict(zoneid) = VDF(t, p2)
                                                                                        Else
                                                                                            writeDebug("Zone Add: " & zoneid & " (" & t & "/" & p2 & ")")
                                                                                            Zone_Dict.Add(zoneid, VDF(t, p2))
                                                                                        End If
                                                                                    Catch ex As Exception
                                                                                        writeDebug("Error parsing Globalname: " & ex.ToString)
                                                                                    End Try
                                                                                ' The device id is the text after /devices/ up to
                                                                                ' the next slash. For zones/Z1/devices/D9/info, the
                                                                                ' index is 8, Substring(17) is D9/info, and the
                                                                                ' result is D9. A match at position 0 is ignored, as
                                                                                ' is a name without /devices/.
                                                                                Case 13 'devices holen
                                                                                    Dim deviceid As String = ""
                                                                                    Try
                                                                                        Dim DeviceSuchFilter As String = "/devices/"
                                                                                        Dim zonetemp As Integer = line.IndexOf(DeviceSuchFilter)
                                                                                        If zonetemp > 0 Then
                                                                                            deviceid = line.Substring(zonetemp + 9)
                                                                                            Dim devicetrenner As Integer = deviceid.IndexOf("/")
                                                                                            If devicetrenner > 0 Then
                                                                                                deviceid = deviceid.Remove(devicetrenner)
                                                                                            End If
                                                                                            If Device_Dict.ContainsKey(deviceid) Then
                                                                                                Device_Dict(deviceid) = VDF(t, p2)
                                                                                            Else
                                                                                                writeDebug("Device Add: " & deviceid & " (" & t & "/" & p2 & ")")
                                                                                                Device_Dict.Add(deviceid, VDF(t, p2))
                                                                                            End If
                                                                                        End If
                                                                                    Catch ex As Exception
                                                                                        writeDebug("Error parsing Globalname: " & ex.ToString)
                                                                                    End Try
                                                                                Case 14 'balance
                                                                                    If Not Globalname_Dict.ContainsKey(line & "/balance") Then
                                                                                        Globalname_Dict.Add(line & "/balance", VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line & "/balance")
                                                                                    End If
                                                                                ' DatenBereich 17 registers the name with no suffix.
                                                                                Case 17
                                                                                    If Not Globalname_Dict.ContainsKey(line) Then
                                                                                        Globalname_Dict.Add(line, VDF(t, p2))
                                                                                        writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line)
                                                                                    End If
                                                                                ' Other values add the bare name without a
                                                                                ' ContainsKey check. A duplicate raises
                                                                                ' ArgumentException, which the surrounding Catch
                                                                                ' ignores, so the first entry with that name stays.
                                                                                Case Else
                                                                                    Globalname_Dict.Add(line, VDF(t, p2))
                                                                                    writeDebug("ADD Globalname: (" & t & "/" & p2 & ") " & line)
                                                                            End Select
                                                                        Catch ex As Exception
                                                                            'Uns egal, Key already exists
                                                                        End Try
                                                                    End If


                                                                End If
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' A non-empty line with no colon shows a modal message box, which
                                ' holds the loading thread until it is closed; reading then
                                ' continues with the next line.
                                MsgBox("Unknown Format Text (" & Filename_GN & ")" & vbCrLf & line)
                            End If
                        End If

                    Loop
                    Finally
                    ' Finally closes the reader whether the loop ends normally or by an exception.
                    sr.Close()
                    End Try

                End If
                Return True
            End If
        Catch ex As Exception
            resString = "EX98: " & ex.ToString & vbCrLf & resString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the file has at least two bytes and the second is zero, as in UTF-16
    ''' little-endian text starting with an ASCII character, e.g. bytes 41 00 for A. Shorter or
    ''' missing files give False.
    ''' </summary>
    Public Function IsUniCode(Filename As String) As Boolean
        If IO.File.Exists(Filename) Then
            Dim fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
            If fs.Length >= 2 Then
                Dim BOM(2) As Byte
                fs.Read(BOM, 0, 2)
                fs.Close()
                If BOM(1) = 0 Then 'LE
                    Return True
                End If
            End If
            fs.Close()
            Return False
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Combines two bytes little-endian, with Byte1 low and Byte2 high. 34h and 12h give 1234h =
    ''' 4660, and FFh FFh gives -1 because the result is signed. ToInt16 does not read the third,
    ''' zero byte.
    ''' </summary>
    Public Function B2I(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Short
        Return System.BitConverter.ToInt16(New Byte() {Byte1, Byte2, 0}, 0)
    End Function

    ''' <summary>
    ''' Splits a Single into two 16-bit halves in machine byte order. On a little-endian machine 1.0
    ''' has bytes 00 00 80 3F, giving iVal(0) = 0 and iVal(1) = 16256. The returned array has three
    ''' elements, and the third stays 0.
    ''' </summary>
    Public Function S2I(ByVal value As Single) As Short()
        'Single auf Short Array
        Dim iVal(2) As Short
        Dim aVal() As Byte = BitConverter.GetBytes(value)
        For t As Integer = 0 To (aVal.Length \ 2) - 1
            iVal(t) = BitConverter.ToInt16(aVal, t * 2)
        Next
        Return iVal
    End Function

    ''' <summary>
    ''' XORs each UTF-16 code unit with 129, flipping bits 0 and 7, so applying it twice returns the
    ''' input. For example, A (65) maps to code 192 and back. An empty string returns an empty
    ''' string.
    ''' </summary>
    Public Function XOREncryptDecrypt(s As String) As String
        Dim k As Integer
        k = 129
        Dim sb As System.Text.StringBuilder
        sb = New System.Text.StringBuilder(s)
        Dim new_s As System.Text.StringBuilder
        new_s = New System.Text.StringBuilder(s.Length)
        Dim c As Char
        For i As Integer = 0 To s.Length - 1
            c = sb(i)
            c = ChrW(AscW(c) Xor k)
            new_s.Append(c)
        Next
        Return new_s.ToString()
    End Function

End Module
