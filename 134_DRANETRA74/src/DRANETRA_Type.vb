' Drives a DF1 link on a serial port for a host that calls through the iDRANETRA_Type interface,
' and reports back through the iDRANETRA_Status object held in HostCallBack. The host sets
' HostCallBack, calls DRANETRA_INIT once to open the port, apply an optional INI node setting and
' load the controller's data-file directory, then calls DRANETRA_Auftrag for each read (type 2) or
' write (type 3) job, and finally DRANETRA_Beenden. Each job copies the host array into MyArray
' and turns the numeric area code into an address such as N7:10. It then checks the range against
' the directory and answers with DRANETRA_AuftragFertig or DRANETRA_Fehler. Timer and counter
' elements are read as three-word groups and cached in TCList between jobs.
Imports System
Imports Schnittstellen
Imports System.IO

Public Class DRANETRA_Type
    Implements iDRANETRA_Type

    ''' <summary>
    ''' Returned unchanged by DRANETRA_Version.
    ''' </summary>
    Private Const Version As String = "V1.1.9 AllenBradley DF1"

    ''' <summary>
    ''' Set through HostCallBack; every debug line, error and job reply goes through it, so it must
    ''' be set before DRANETRA_INIT or any job.
    ''' </summary>
    Private m_DRANETRA_Status As iDRANETRA_Status
    ''' <summary>
    ''' Channel number from DRANETRA_INIT, passed as the first argument of every callback.
    ''' </summary>
    Private m_KanalNR As Short
    ''' <summary>
    ''' Enables debug messages; set by bit 0 of iVKKInit(19) in DRANETRA_INIT and overwritten at the
    ''' start of each job.
    ''' </summary>
    Private DebugMode As Boolean
    Private IsRunning As Boolean
    ''' <summary>
    ''' Busy flag for DRANETRA_Auftrag: while it is True a new job returns at once without any
    ''' reply, so each exit path of a job clears it again.
    ''' </summary>
    Private BinNochDran As Boolean
    ''' <summary>
    ''' Working copy of the host job array with indices 0 to 300; indices 13 and 14 carry GR and PV
    ''' back, 25 the element count, and job data starts at index 30.
    ''' </summary>
    Private MyArray(300) As Short
    ''' <summary>
    ''' Job number of the running job, echoed in DRANETRA_AuftragFertig.
    ''' </summary>
    Private m_AuftragNR As Integer


    'Align Datatypes
    Private DatenTypen(256) As Short
    'For TC
    Private TCList As New System.Collections.Hashtable()

    ''' <summary>
    ''' Single DF1 connection used for all jobs; configured in DRANETRA_INIT, with TargetNode
    ''' switched to the job's station before each transfer.
    ''' </summary>
    Private WithEvents DF1Comm1 As New DF1Comm

    ''' <summary>
    ''' Data-file directory read from the controller in DRANETRA_INIT; each job looks up its file
    ''' number here to bound offset and count.
    ''' </summary>
    Private DataFiles() As DF1Comm.DataFileDetails

    ''' <summary>
    ''' Cached block of timer or counter elements: for element k, Stat(k), PRE(k) and ACC(k) hold
    ''' the first, second and third word of its group, and Timestamp is the GetSeconds value at the
    ''' time of the read.
    ''' </summary>
    Public Structure TC
        Dim Timestamp As Int64
        Dim Offset As Integer
        Dim Anzahl As Integer
        Dim Typ As String
        Dim Stat() As Short
        Dim ACC() As Short
        Dim PRE() As Short
    End Structure

    ''' <summary>
    ''' Job parameters taken from iVKKDat in DRANETRA_Auftrag; Datenbereich selects the data file
    ''' and, for timers and counters, the word within each element, Offset and Anzahl count 16-bit
    ''' words, and Auftragstyp 2 reads while 3 writes.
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

    ''' <summary>
    ''' Parameters of the current job; overwritten by each call of DRANETRA_Auftrag.
    ''' </summary>
    Private gAuftrag As Auftrag_Structure


    Public Property HostCallBack() As iDRANETRA_Status Implements iDRANETRA_Type.HostCallBack
        'HostCallBack enthaelt einen Verweis auf das DRANETRA_Status-Objekt, welches fuer die Ausgabe
        'von Debugging- (blau) und Fehler-Meldungen (rot) benoetigt wird. Es kann jedoch auch in diesem
        'OI verwendet werden, um Automationsfunktionen der OI Oberflaeche (nicht Debugging- oder
        'Fehler-Meldungen !) zu aktivieren.
        Get
            HostCallBack = m_DRANETRA_Status
        End Get
        Set(ByVal Value As iDRANETRA_Status)
            m_DRANETRA_Status = Value
        End Set
    End Property

    Public ReadOnly Property DRANETRA_Version() As String Implements iDRANETRA_Type.DRANETRA_Version
        Get
            DRANETRA_Version = Version
        End Get
    End Property

    ''' <summary>
    ''' Closes the serial connection and drops all cached timer and counter blocks, so a later INIT
    ''' starts with an empty cache.
    ''' </summary>
    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_Beenden
        DF1Comm1.CloseComms()
        TCList.Clear()
    End Sub

    ''' <summary>
    ''' Configures the port from iVKKInit and reads a node setting from an INI file beside the
    ''' assembly. It then asks DF1Comm to detect the link and load the directory. The outcome is
    ''' left in iVKKInit(9) instead of being thrown.
    ''' </summary>
    Public Sub DRANETRA_INIT(ByVal KanalNR As Short, ByRef iVKKInit() As Short) Implements iDRANETRA_Type.DRANETRA_INIT
        Try
            Dim Res As Integer
            Dim DiretoryString As String = ""
            m_KanalNR = KanalNR
            ' Bit 0 of iVKKInit(19) turns debug output on; with the bit clear the flag keeps its
            ' earlier value.
            If (iVKKInit(19) And 1) Then DebugMode = True 'Debugging aktiv

            ' Init status in iVKKInit(9), as the runtime reads it: 0 ready, 1000 bad port number,
            ' 1007 no answer at the port, 10001 exception.
            iVKKInit(9) = 0   'Inidaktor für Init, 0 = OK, sonst Fehler
            IsRunning = False
            BinNochDran = False

            If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Initialize the ComPort", 0, MyArray)

            ' Port numbers outside 1 to 99 stop initialization before anything is configured.
            If (iVKKInit(1) < 1 Or iVKKInit(1) > 99) Then
                iVKKInit(9) = 1000
                Exit Sub
            End If

            ' For example, iVKKInit(1) = 3 gives COM3.
            DF1Comm1.ComPort = "COM" & iVKKInit(1).ToString
            ' Timeout grows with iVKKInit(4): a value of 2 gives 10 * 3 = 30 ticks, and 0 still
            ' gives 10.
            DF1Comm1.MaxTicks = 10 * (iVKKInit(4) + 1)
            DF1Comm1.AsyncMode = False
            DF1Comm1.BaudRate = 19200
            DF1Comm1.CheckSum = DF1Comm.CheckSumOptions.Crc
            ' Local node defaults to 0 and can be overridden by a MyNode line in the INI file
            ' below.
            DF1Comm1.MyNode = 0
            DF1Comm1.Parity = IO.Ports.Parity.None
            DF1Comm1.Protocol = "DF1"
            'Neu Version V1.1.9
            DF1Comm1.TargetNode = 1
            'Read the INI file
            'Get the Pathnames
            Dim pfad_dll As String = ""
            Dim pfad_verz As String = ""
            ' Directory of the loaded module, so the INI file is looked up beside the DLL rather
            ' than in the working directory.
            pfad_dll = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName()
            pfad_verz = System.IO.Path.GetDirectoryName(pfad_dll)

            ' Ensures a separator before the file name is appended.
            If Not pfad_verz.EndsWith(IO.Path.DirectorySeparatorChar) Then
                pfad_verz = pfad_verz & IO.Path.DirectorySeparatorChar
            End If
            Dim pfad_ini As String = pfad_verz & "Dranetra_74.INI"
            If System.IO.File.Exists(pfad_ini) Then
                'Check for size
                Dim zInfo As New System.IO.FileInfo(pfad_ini)
                ' An empty INI file is ignored and the defaults above stay in force.
                If zInfo.Length > 0 Then
                    'OK INI file is present
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "INI used:" & pfad_ini, 0, MyArray)
                    Dim input As New System.IO.StreamReader(pfad_ini)
                    Dim InLine As String = "0"
                    Do While Not input.EndOfStream
                        InLine = input.ReadLine()
                        ' Lines shorter than two characters are skipped.
                        If InLine.Length > 1 Then
                            ' Text from the first // onward is dropped; for example, "MyNode=5 //
                            ' local" becomes "MyNode=5".
                            If InStr(1, InLine, "//") > 0 Then
                                InLine = Left(InLine, InStr(1, InLine, "//") - 1).Trim
                            End If

                            ' The key match ignores case, so MYNODE= works too.
                            If InLine.ToLower.StartsWith("mynode=") Then 'Den Wert ermitteln und schreiben
                                Dim ValueString As String = ""
                                ' Takes everything after the first =, trimmed; "MyNode=5" yields
                                ' "5".
                                ValueString = Right(InLine, InLine.Length - InStr(InLine, "=")).Trim
                                If ValueString.Length > 0 Then
                                    Try
                                        ' A value that is not a whole number leaves MyNode
                                        ' unchanged and is skipped without a message.
                                        DF1Comm1.MyNode = Convert.ToInt32(ValueString)
                                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "MyNode Set to " & DF1Comm1.MyNode.ToString, 0, MyArray)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        End If
                    Loop
                    input.Close()
                End If
            End If
            ' The data directory is read only when DetectCommSettings returns 0. Otherwise init
            ' reports status 1007.
            Res = DF1Comm1.DetectCommSettings  'Checks all Parametres
            If Res = 0 Then
                DataFiles = DF1Comm1.GetDataMemory()
                ' Builds a text listing of type, number and element count per data file, and
                ' records each element count by file number in DatenTypen.
                For x As Integer = 0 To DataFiles.Length - 1
                    DiretoryString = DiretoryString & DataFiles(x).FileType.ToString & DataFiles(x).FileNumber.ToString & " , " & DataFiles(x).NumberOfElements.ToString & vbCrLf
                    ' Only file numbers 0 to 255 fit DatenTypen; others are listed but not stored.
                    If DataFiles(x).FileNumber < 256 And DataFiles(x).FileNumber > -1 Then
                        DatenTypen(DataFiles(x).FileNumber) = DataFiles(x).NumberOfElements
                    End If
                Next
                If DebugMode Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Directory=" & DiretoryString, 0, MyArray)

                iVKKInit(9) = 0

            Else
                iVKKInit(9) = 1007
                DF1Comm1.TargetNode = 1
            End If
        Catch ex As Exception
            ' The exception text is kept only in a local; the host sees just the status code.
            Dim Z As String = ""
            Z = ex.ToString
            Z = Z & ""
            iVKKInit(9) = 10001
        End Try
    End Sub
   
    ''' <summary>
    ''' Runs one read or write job: builds the address, clips the range to the directory, then
    ''' handles timers and counters through the TCList cache and all other files with direct ReadAny
    ''' or WriteData calls. Results go back in MyArray through DRANETRA_AuftragFertig; errors go to
    ''' DRANETRA_Fehler with a code.
    ''' </summary>
    Public Sub DRANETRA_Auftrag(ByVal AuftragNR As Short, ByRef iVKKDat() As Short, ByVal sServerName As String, ByVal sTopicName As String, ByVal sGlobalName As String) Implements iDRANETRA_Type.DRANETRA_Auftrag
        ' A job arriving while another is in progress is dropped without a reply.
        If BinNochDran Then
            Exit Sub
        Else
            BinNochDran = True
        End If
        m_AuftragNR = AuftragNR
        ' Station, area, offset and count come from fixed positions 22 to 25 of iVKKDat, GR and PV
        ' from 13 and 14, and the job type from 1.
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.GR = iVKKDat(13)
        gAuftrag.PV = iVKKDat(14)
        gAuftrag.VarTyp = iVKKDat(15)
        gAuftrag.Station = iVKKDat(22)
        gAuftrag.Datenbereich = iVKKDat(23)
        gAuftrag.Offset = iVKKDat(24)
        gAuftrag.Anzahl = iVKKDat(25)
        ' Only the server name is trimmed.
        gAuftrag.ServerName = Trim(sServerName)
        gAuftrag.TopicName = sTopicName
        gAuftrag.GlobalName = sGlobalName
        gAuftrag.Auftragstyp = iVKKDat(1)

        'V 1.1.6
        'Copy Array so DB can be reused
        For I As Integer = 0 To UBound(iVKKDat)
            ' Write jobs take their data from this copy at MyArray(30) onward, and the reply
            ' returns this copy.
            MyArray(I) = iVKKDat(I)
        Next

        ' This flag from iVKKDat(29) replaces the debug setting from DRANETRA_INIT, for this job and
        ' later ones.
        If iVKKDat(29) <> 0 Then DebugMode = True Else DebugMode = False 'FeedBack is used for DebugByte

        'NEU mit Node=0
        If gAuftrag.Station < 1 Then gAuftrag.Station = 1
        ' A station of 0 or below is sent as node 1.
        DF1Comm1.TargetNode = gAuftrag.Station

        '***********************************************************************
        'NEU mit Dir
        Static DiretoriyHadBeenPrinted As Boolean = False
        ' The directory is printed once per object, on the first job that runs with debug on.
        If DebugMode AndAlso DiretoriyHadBeenPrinted = False Then
            DiretoriyHadBeenPrinted = True
            Dim i As Integer
            Dim DiretoryString As String = ""
            For i = 0 To DataFiles.Length - 1
                DiretoryString = DataFiles(i).FileType.ToString & DataFiles(i).FileNumber.ToString & " , " & DataFiles(i).NumberOfElements.ToString
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Directory = " & DiretoryString, 0, MyArray)
            Next
        End If
        Dim j As Integer
        '********************************************************************************************

        Dim DatenBereichtNummerung As Integer = gAuftrag.Datenbereich
        Dim RaumZeiger As String = ""
        ' Codes 0 to 8 map to fixed default files; higher codes fall in ranges of 1024 where the
        ' distance from the base is the file number. For timer and counter ranges the range also
        ' picks the word: 4100 gives T4 with PRE, 5124 gives T4 with ACC, 6148 gives T4 with Stat,
        ' and 7173 gives C5 with PRE.
        Select Case gAuftrag.Datenbereich
            Case 0
                RaumZeiger = "O0"
            Case 1
                RaumZeiger = "I1"
            Case 2
                RaumZeiger = "S2"
            Case 3
                RaumZeiger = "B3"
            Case 4
                RaumZeiger = "T4"
            Case 5
                RaumZeiger = "C5"
            Case 6
                RaumZeiger = "R6"
            Case 7
                RaumZeiger = "N7"
            Case 8
                RaumZeiger = "F8"
            Case 1024 To 2047
                ' 1024 to 2047 gives B0 to B1023.
                DatenBereichtNummerung = gAuftrag.Datenbereich - 1024
                RaumZeiger = "B" & DatenBereichtNummerung.ToString
            Case 2048 To 3072
                ' 2048 to 3072 gives N0 to N1024.
                DatenBereichtNummerung = gAuftrag.Datenbereich - 2048
                RaumZeiger = "N" & DatenBereichtNummerung.ToString
            Case 3073 To 4096
                ' 3073 to 4096 gives F1 to F1024, because the base here is 3072.
                DatenBereichtNummerung = gAuftrag.Datenbereich - 3072
                RaumZeiger = "F" & DatenBereichtNummerung.ToString
            Case 4097 To 5120
                DatenBereichtNummerung = gAuftrag.Datenbereich - 4096
                RaumZeiger = "T" & DatenBereichtNummerung.ToString
            Case 5121 To 6144
                DatenBereichtNummerung = gAuftrag.Datenbereich - 5120
                RaumZeiger = "T" & DatenBereichtNummerung.ToString
            Case 6145 To 7168
                DatenBereichtNummerung = gAuftrag.Datenbereich - 6144
                RaumZeiger = "T" & DatenBereichtNummerung.ToString
            Case 7169 To 8192
                DatenBereichtNummerung = gAuftrag.Datenbereich - 7168
                RaumZeiger = "C" & DatenBereichtNummerung.ToString
            Case 8193 To 9216
                DatenBereichtNummerung = gAuftrag.Datenbereich - 8192
                RaumZeiger = "C" & DatenBereichtNummerung.ToString
            Case 9217 To 10240
                DatenBereichtNummerung = gAuftrag.Datenbereich - 9216
                RaumZeiger = "C" & DatenBereichtNummerung.ToString
            Case Else
                ' Any other code ends the job with no reply to the host; the message is shown only
                ' in debug mode.
                If DebugMode Then
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Unknow Type " & gAuftrag.Datenbereich.ToString, 10020, MyArray)
                End If
                BinNochDran = False
                Exit Sub
        End Select
        ' Appends the word offset; for example, Datenbereich 7 with Offset 10 gives N7:10.
        RaumZeiger = RaumZeiger & ":" & gAuftrag.Offset.ToString

        If DebugMode Then
            If gAuftrag.Auftragstyp = 2 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Read (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") -> " & RaumZeiger & " " & gAuftrag.Anzahl.ToString, True, MyArray)
            If gAuftrag.Auftragstyp = 3 Then m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Write (" & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & ") -> " & RaumZeiger & " " & gAuftrag.Anzahl.ToString, True, MyArray)
        End If

        Dim ElementCount As Integer
        ElementCount = 0
        'Find Datafile
        For j = 0 To DataFiles.Length - 1
            If DataFiles(j).FileNumber = DatenBereichtNummerung Then
                ElementCount = DataFiles(j).NumberOfElements
                ' Float files are sized in 16-bit words, two per element, so an F8 with 10
                ' elements allows 20 words.
                If gAuftrag.Datenbereich = 8 Or (gAuftrag.Datenbereich >= 3073 And gAuftrag.Datenbereich <= 4096) Then ElementCount = ElementCount * 2
                Exit For
            End If
        Next


        ' Range check, e.g. N7 with 100 elements: Offset 95 and Anzahl 10 is trimmed to 5 words.
        ' Offset 100, or an unknown file, cannot be trimmed and ends the job with count 0 and code
        ' 10060. The first message is sent even without debug mode.
        If gAuftrag.Offset + gAuftrag.Anzahl > ElementCount Or ElementCount = 0 Then
            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Offset/Count " & gAuftrag.Offset.ToString & "/" & gAuftrag.Anzahl.ToString & " ->" & ElementCount.ToString, True, MyArray)
            Dim Adjusted As Boolean = False
            If ElementCount > 0 AndAlso gAuftrag.Offset < ElementCount Then
                gAuftrag.Anzahl = ElementCount - gAuftrag.Offset
                If gAuftrag.Anzahl > 0 Then
                    Adjusted = True
                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " adjusted to " & gAuftrag.Anzahl.ToString, True, MyArray)
                End If
            End If
            If Not Adjusted Then
                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, " Error Offset/Count too long:" & gAuftrag.Anzahl.ToString, 10060, MyArray)
                ' The failed job is still completed towards the host, with count 0, so the host is
                ' not left waiting.
                MyArray(25) = 0
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV
                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                BinNochDran = False
                Exit Sub

            End If

        End If

        ' The first letter of the address picks the path: T and C go through the three-word cache,
        ' all others are transferred directly.
        Select Case Left(RaumZeiger, 1)
            Case "T", "C"
                Dim Aktualisieren As Boolean = False
                Dim ixTC As TC
                ' Cached T/C blocks are keyed by the station and the full address including the
                ' offset, e.g. "1|T4:0". An entry is reused until GetSeconds passes its timestamp plus VarZeit.
                ' VarZeit is not filled from iVKKDat, so at 0 an entry lasts only within the same
                ' counted second.
                Dim TCKey As String = gAuftrag.Station.ToString & "|" & RaumZeiger
                ' An entry is refreshed when it has expired or holds fewer elements than this job
                ' asks for; a larger cached block also serves a smaller request at the same key.
                If TCList.Contains(TCKey) Then
                    ixTC = CType(TCList.Item(TCKey), TC)
                    If GetSeconds() > (ixTC.Timestamp + gAuftrag.VarZeit) OrElse ixTC.Anzahl < gAuftrag.Anzahl Then
                        TCList.Remove(TCKey)
                        Aktualisieren = True
                    End If
                Else
                    Aktualisieren = True
                End If

                Try
                If Aktualisieren Then

                    m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "R Buffer for:" & RaumZeiger, 0, MyArray)
                    ' Reads Anzahl elements as 3 * Anzahl words; for Anzahl 2 the words come back
                    ' as Stat, PRE, ACC of the first element, then of the second.
                    Dim StatWordG(gAuftrag.Anzahl * 3 - 1) As String
                    StatWordG = DF1Comm1.ReadAny(RaumZeiger, gAuftrag.Anzahl * 3)

                    ReDim ixTC.Stat(gAuftrag.Anzahl - 1)
                    ReDim ixTC.PRE(gAuftrag.Anzahl - 1)
                    ReDim ixTC.ACC(gAuftrag.Anzahl - 1)
                    Dim I As Integer = 0
                    ' Walks the words three at a time, filling one element per step.
                    For i1 As Integer = 0 To StatWordG.Length - 1 Step 3
                        ixTC.Stat(I) = Convert.ToInt16(StatWordG(i1))
                        ixTC.PRE(I) = Convert.ToInt16(StatWordG(i1 + 1))
                        ixTC.ACC(I) = Convert.ToInt16(StatWordG(i1 + 2))
                        I = I + 1
                    Next
                    ixTC.Anzahl = gAuftrag.Anzahl
                    ixTC.Offset = gAuftrag.Offset
                    ixTC.Timestamp = GetSeconds()
                    ' The new block takes the place of any entry removed above under the same key.
                    TCList.Add(TCKey, ixTC)
                End If
                ' For reads, the range of Datenbereich selects which of the three words each
                ' element returns into MyArray from index 30. Datenbereich 4 and 5 reach this path
                ' but match no case, so their MyArray data keeps the values copied from iVKKDat.
                Select Case gAuftrag.Auftragstyp
                    Case 2
                        For i As Integer = 0 To gAuftrag.Anzahl - 1
                            Select Case gAuftrag.Datenbereich
                                Case 4097 To 5120
                                    MyArray(30 + i) = ixTC.PRE(i)
                                Case 5121 To 6144
                                    MyArray(30 + i) = ixTC.ACC(i)
                                Case 6145 To 7168
                                    MyArray(30 + i) = ixTC.Stat(i)
                                Case 7169 To 8192
                                    MyArray(30 + i) = ixTC.PRE(i)
                                Case 8193 To 9216 'Istwert, die von der Station laufend aktualisiert wird
                                    MyArray(30 + i) = ixTC.ACC(i)
                                Case 9217 To 10240   '	Status – Word;
                                    MyArray(30 + i) = ixTC.Stat(i)
                            End Select
                        Next
                    ' Writes element by element: each element's three words are read fresh, the
                    ' one word chosen by Datenbereich is replaced with the host value, and all
                    ' three are written back, so the other two words keep the station's values.
                    Case 3
                        Dim sender As String = RaumZeiger
                        Dim Pos As Integer = InStr(sender, ":")
                        If Pos > 0 Then sender = Left(sender, Pos - 1)
                        For i As Integer = 0 To gAuftrag.Anzahl - 1
                            ' Address of element i; for example, sender T4 with Offset 2 and i = 1
                            ' gives T4:3.
                            RaumZeiger = (sender & ":" & (gAuftrag.Offset + i).ToString)  'Re-Set Zeiger
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W Buffer for:" & RaumZeiger, 0, MyArray)
                            Dim StatWordG(2) As String
                            StatWordG = DF1Comm1.ReadAny(RaumZeiger, 3)
                            Dim StatWordStringNeu As String = ""
                            For I1 As Integer = 0 To StatWordG.Length - 1
                                StatWordStringNeu = StatWordStringNeu & StatWordG(I1) & " ; "
                            Next
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "BufferData= " & StatWordStringNeu, 0, MyArray)
                            Dim StatWordNeu() As Integer
                            ReDim StatWordNeu(2)
                            For Pos = 0 To StatWordG.Length - 1
                                StatWordNeu(Pos) = Convert.ToInt16(StatWordG(Pos))
                            Next
                            Select Case gAuftrag.Datenbereich
                                Case 4097 To 5120
                                    StatWordNeu(1) = MyArray(30 + i)
                                Case 5121 To 6144
                                    StatWordNeu(2) = MyArray(30 + i)
                                Case 6145 To 7168
                                    StatWordNeu(0) = MyArray(30 + i)
                                Case 7169 To 8192
                                    StatWordNeu(1) = MyArray(30 + i)
                                Case 8193 To 9216 'Istwert, die von der Station laufend aktualisiert wird
                                    StatWordNeu(2) = MyArray(30 + i)
                                Case 9217 To 10240   '	Status –Word;
                                    StatWordNeu(0) = MyArray(30 + i)
                            End Select
                            StatWordStringNeu = StatWordNeu(0).ToString & " ; " & StatWordNeu(1).ToString & " ; " & StatWordNeu(2).ToString
                            m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "W Buffer 3" & StatWordStringNeu, 0, MyArray)
                            DF1Comm1.WriteData(RaumZeiger, 3, StatWordNeu)
                        Next

                End Select

                ' The reply reports the job's count, GR and PV in the same slots as the error
                ' reply above.
                MyArray(25) = gAuftrag.Anzahl
                MyArray(13) = gAuftrag.GR
                MyArray(14) = gAuftrag.PV


                m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                BinNochDran = False
                Catch ex As Exception
                    If gAuftrag.Auftragstyp = 3 Then
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing:" & ex.ToString, 10180, MyArray)
                    Else
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error reading:" & ex.ToString, 10080, MyArray)
                    End If
                    BinNochDran = False
                End Try

            Case Else
                '***************************************************************************

                If gAuftrag.Auftragstyp = 2 Then 'Lesen
                    Try

                        Dim data(gAuftrag.Anzahl - 1) As String
                        Select Case gAuftrag.Datenbereich
                            ' Float reads: Offset and Anzahl count 16-bit words, so the element
                            ' index and count are halved. For example, Offset 4 and Anzahl 6 read
                            ' F8:2 as three floats.
                            Case 8, 3073 To 4096 'Float
                                'Re-Aling the start to 0 or even value
                                Dim sender As String = RaumZeiger
                                Dim Pos As Integer = InStr(sender, ":")
                                If Pos > 0 Then sender = Left(sender, Pos - 1)
                                RaumZeiger = (sender & ":" & (gAuftrag.Offset / 2).ToString) 'Re-Set Zeiger
                                data = DF1Comm1.ReadAny(RaumZeiger, gAuftrag.Anzahl / 2)
                                Dim dataString As String = ""
                                For i As Integer = 0 To data.Length - 1
                                    dataString = dataString & data(i) & ";"
                                Next
                                m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Float=" & dataString, 0, MyArray)
                                Dim I1 As Integer = 0
                                ' Each Single is split into two Shorts from its four bytes, bytes
                                ' 0-1 then 2-3 in BitConverter's order, so three floats fill
                                ' MyArray(30) to MyArray(35).
                                For i As Integer = 0 To data.Length - 1
                                    Dim ix As Single = Convert.ToSingle(data(i))
                                    Dim iy() As Byte
                                    ReDim iy(3)
                                    iy = BitConverter.GetBytes(ix)
                                    MyArray(30 + I1) = BitConverter.ToInt16(iy, 0)
                                    I1 = I1 + 1
                                    MyArray(30 + I1) = BitConverter.ToInt16(iy, 2)
                                    I1 = I1 + 1
                                Next

                            Case Else
                                ' Other files return one value per word, converted to Short; a
                                ' value outside the Short range raises an exception and ends in
                                ' the catch with code 10080.
                                data = DF1Comm1.ReadAny(RaumZeiger, gAuftrag.Anzahl)
                                For i As Integer = 0 To data.Length - 1
                                    MyArray(30 + i) = Convert.ToInt16(data(i))
                                Next

                        End Select

                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        BinNochDran = False
                    Catch ex As Exception
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "PV " & gAuftrag.GR.ToString & "/" & gAuftrag.PV.ToString & " Error reading:" & ex.ToString, 10080, MyArray)
                        BinNochDran = False
                        Exit Sub
                    End Try
                End If
                '******************************************************************
                ' Write 
                '******************************************************************
                If gAuftrag.Auftragstyp = 3 Then
                    Try
                        ' Addresses containing ST are completed without sending anything.
                        If RaumZeiger.IndexOf("ST") >= 0 Then 'Strings don not make sense to be written
                            'New Version V1.1.4
                            'Special Code for DF1
                        ElseIf RaumZeiger.IndexOf("F") >= 0 Then
                            ' Any address containing F is written as floats: each pair MyArray(30
                            ' + i), MyArray(31 + i) is joined into one Single, the reverse of the
                            ' float read.
                            Dim sender As String = RaumZeiger
                            Dim Pos As Integer = InStr(sender, ":")
                            If Pos > 0 Then sender = Left(sender, Pos - 1)
                            For i As Integer = 0 To gAuftrag.Anzahl - 1 Step 2
                                ' For example, Offset 0 and Anzahl 4 write F8:0 from MyArray(30)
                                ' and (31), then F8:1 from MyArray(32) and (33).
                                RaumZeiger = (sender & ":" & ((gAuftrag.Offset + i) / 2).ToString) 'Re-Set Zeiger
                                Dim z1() As Byte = BitConverter.GetBytes(MyArray(30 + i))
                                Dim z2() As Byte = BitConverter.GetBytes(MyArray(31 + i))
                                Dim z3(3) As Byte
                                z1.CopyTo(z3, 0)
                                z2.CopyTo(z3, 2)
                                Dim Z4 As Single = BitConverter.ToSingle(z3, 0)
                                DF1Comm1.WriteData(RaumZeiger, CType(Z4, Single))
                            Next
                        Else

                            ' A single word uses the one-value WriteData; larger counts send
                            ' MyArray(30) onward as an Integer array in one call.
                            If gAuftrag.Anzahl = 1 Then
                                DF1Comm1.WriteData(RaumZeiger, CType(MyArray(30), Integer))
                            Else
                                Dim data(gAuftrag.Anzahl - 1) As Integer
                                For i As Integer = 0 To gAuftrag.Anzahl - 1
                                    data(i) = MyArray(30 + i)
                                Next
                                DF1Comm1.WriteData(RaumZeiger, CType(gAuftrag.Anzahl, Integer), data)
                            End If
                        End If
                        MyArray(25) = gAuftrag.Anzahl
                        MyArray(13) = gAuftrag.GR
                        MyArray(14) = gAuftrag.PV
                        m_DRANETRA_Status.DRANETRA_AuftragFertig(m_KanalNR, m_AuftragNR, MyArray)
                        BinNochDran = False
                    Catch ex As Exception
                        ' On failure no AuftragFertig is sent; only the error with code 10180
                        ' reaches the host.
                        m_DRANETRA_Status.DRANETRA_Fehler(m_KanalNR, "Error writing:" & ex.ToString, 10180, MyArray)
                        BinNochDran = False
                        Exit Sub
                    End Try

                End If
                If DebugMode Then
                End If
                ' Job types other than 2 and 3 end here with no reply.
                BinNochDran = False
        End Select

    End Sub
    ''' <summary>
    ''' Builds a seconds count from the current date and time; within this code it only ages cached
    ''' timer and counter blocks.
    ''' </summary>
    Private Function GetSeconds() As Int64
        Try
            'Calculate in Seconds
            Dim ZeitJahr As Int64
            Dim ZeitTag As Int64
            Dim ZeitMonat As Int64
            Dim ZeitStunde As Int64
            Dim ZeitMinute As Int64
            Dim ZeitSekunde As Int64


            ZeitJahr = System.DateTime.Now.Year
            ZeitTag = System.DateTime.Now.Day
            ZeitMonat = System.DateTime.Now.Month
            ZeitStunde = System.DateTime.Now.Hour
            ZeitMinute = System.DateTime.Now.Minute
            ZeitSekunde = System.DateTime.Now.Second

            Dim ZeitGesamt As Int64 = 0
            ' Each year is counted from 2000 onward, so the year 2000 + n counts as n.
            If ZeitJahr > 2000 Then ZeitJahr = ZeitJahr - 2000
            ' Each year adds a fixed constant, each month 31 days of seconds and each day a full
            ' day, so the count rises as time goes on.
            ZeitGesamt = ZeitJahr * 980294400
            ZeitGesamt = ZeitGesamt + ZeitMonat * 31 * 24 * 60 * 60
            ZeitGesamt = ZeitGesamt + ZeitTag * 24 * 60 * 60
            ' For example, 10:15:30 adds 36000 + 900 + 30 = 36930.
            ZeitGesamt = ZeitGesamt + ZeitStunde * 60 * 60
            ZeitGesamt = ZeitGesamt + ZeitMinute * 60
            ZeitGesamt = ZeitGesamt + ZeitSekunde

            Return ZeitGesamt
        Catch ex As Exception
            ' On an exception the function returns its default of 0.
            Dim Z As String = ""
            Z = ex.ToString
            Z = Z & ""

        End Try
    End Function

End Class
